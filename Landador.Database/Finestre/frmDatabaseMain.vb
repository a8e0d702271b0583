Imports Landador.Database.Driver
Imports Landador.Data.Layer
Imports Landador.Extensions
Imports T = Landador.Risorse.TestiDatabase

Namespace Finestre

    ''' <summary>
    ''' Adds, edits and deletes database connections, their tables (frmDispositivi) and the columns
    ''' of each table. OK closes with DialogResult.OK (the program then opens the mapping form).
    ''' While the driver runs only names, descriptions and the enabled flag can change.
    ''' </summary>
    Public Class frmDatabaseMain
        Inherits Form
        Implements IDatabaseMainForm

        ''' <summary>
        ''' AfterSelect drives the editors through toFrm. HideSelection is off so the selected node
        ''' stays marked while focus is in the editor groups.
        ''' </summary>
        Friend WithEvents TV As New TreeView
        Private ReadOnly VSplitter As New Splitter
        Private ReadOnly pnlButtons As New FlowLayoutPanel
        Private WithEvents btnNuovaConnessione As New Button
        Private WithEvents btnNuovaTabella As New Button
        Private WithEvents btnProprietaTabella As New Button
        Private WithEvents btnElimina As New Button
        Private ReadOnly pnlBottom As New FlowLayoutPanel
        Private WithEvents btnOK As New Button
        Private WithEvents btnChiudi As New Button
        Private WithEvents btnHelp As New Button
        ' Connection
        Friend ReadOnly grpConnessione As New GroupBox
        ''' <summary>
        ''' The pattern set in the constructor is checked by IsValid in btnApplica_Click before any
        ''' uniqueness check.
        ''' </summary>
        Friend WithEvents txtNome As New Controlli.RegExTextBox2
        Friend ReadOnly chkAbilitata As New CheckBox
        Friend ReadOnly cmbTipo As New ComboBox
        Friend ReadOnly txtStringa As New TextBox
        ''' <summary>
        ''' The range is 1 to 3600. toFrm clamps the stored WatchTime into this range, so an
        ''' out-of-range value is saved clamped on the next Apply.
        ''' </summary>
        Friend ReadOnly nudWatchTime As New NumericUpDown
        Friend ReadOnly txtDescrizione As New TextBox
        Friend WithEvents btnApplica As New Button
        ' Columns of a table
        Friend ReadOnly grpColonne As New GroupBox
        Friend WithEvents lvColonne As New ListView
        ''' <summary>
        ''' Its pattern accepts 1 to 32 word characters, so a name like "Temp_1" passes and a name
        ''' with a space or a dot fails.
        ''' </summary>
        Friend WithEvents txtColonna As New Controlli.RegExTextBox2
        Friend ReadOnly cmbTipoDati As New ComboBox
        Friend ReadOnly nudLunghezza As New NumericUpDown
        Friend WithEvents btnAggiungi As New Button
        Friend WithEvents btnModifica As New Button
        Friend WithEvents btnEliminaColonna As New Button
        ''' <summary>
        ''' This shows validation messages next to txtNome or txtColonna. It is cleared on each tree
        ''' selection and before each validation, so an old message never stays on a different node.
        ''' </summary>
        Private ReadOnly mEP As New ErrorProvider

        Private ReadOnly Property LandadorApplication As IDatabaseApplication
            Get
                Return modMain.LandadorApplication
            End Get
        End Property

        ''' <summary>
        ''' The project is read through the application on every access, so the form always works on
        ''' the project the application currently holds.
        ''' </summary>
        Private ReadOnly Property Project As DatabaseProject
            Get
                Return LandadorApplication.Project
            End Get
        End Property

        Public Sub New()
            ' Tag holds the help topic path that btnHelp_Click passes to the help viewer.
            Text = T.TitoloDatabase
            Tag = "Database\Database.htm"
            ClientSize = New Size(760, 460)
            StartPosition = FormStartPosition.CenterParent
            ShowInTaskbar = False
            MinimizeBox = False

            TV.Dock = DockStyle.Left
            TV.Width = 220
            TV.HideSelection = False
            TV.ImageList = New Controlli.IconImageList().ImageList
            VSplitter.Dock = DockStyle.Left

            pnlButtons.Dock = DockStyle.Top
            pnlButtons.AutoSize = True
            addButton(pnlButtons, btnNuovaConnessione, T.NuovaConnessione)
            addButton(pnlButtons, btnNuovaTabella, T.NuovaTabella)
            addButton(pnlButtons, btnProprietaTabella, T.ProprietaTabella)
            addButton(pnlButtons, btnElimina, T.Elimina)

            pnlBottom.Dock = DockStyle.Bottom
            pnlBottom.AutoSize = True
            pnlBottom.FlowDirection = FlowDirection.RightToLeft
            addButton(pnlBottom, btnHelp, "?")
            addButton(pnlBottom, btnChiudi, T.Chiudi)
            ' pnlBottom flows right to left, so the first button added sits at the right edge. The
            ' order ends up as OK, Close and then "?" from left to right.
            addButton(pnlBottom, btnOK, "OK")
            ' This makes the OK button close the dialog with DialogResult.OK without a click
            ' handler. Nothing is saved here because every edit is applied to the project as it
            ' happens.
            btnOK.DialogResult = DialogResult.OK
            AcceptButton = btnOK
            CancelButton = btnChiudi

            ' Connection fields
            grpConnessione.Text = T.Connessione
            grpConnessione.Dock = DockStyle.Fill
            txtNome.RegExType = RegularExpressions.RegExp.Patterns.NomeConnessione
            txtNome.RegExMsgType = RegularExpressions.RegExp.Patterns.NomeConnessione
            chkAbilitata.Text = T.Abilitata
            cmbTipo.DropDownStyle = ComboBoxStyle.DropDownList
            ' The items are boxed DatabaseTypes values, so SelectedItem can be assigned from and
            ' converted back to TipoConnessione directly.
            cmbTipo.DataSource = [Enum].GetValues(GetType(DatabaseTypes))
            nudWatchTime.Minimum = 1
            nudWatchTime.Maximum = 3600
            btnApplica.Text = T.Applica
            addRow(grpConnessione, 0, Risorse.TestiComuni.Nome, txtNome)
            addRow(grpConnessione, 1, String.Empty, chkAbilitata)
            addRow(grpConnessione, 2, T.TipoDatabase, cmbTipo)
            addRow(grpConnessione, 3, T.StringaConnessione, txtStringa)
            addRow(grpConnessione, 4, T.WatchTime, nudWatchTime)
            addRow(grpConnessione, 5, Risorse.TestiComuni.Descrizione, txtDescrizione)
            addRow(grpConnessione, 6, String.Empty, btnApplica)

            ' Column editor
            grpColonne.Text = T.Colonne
            ' The anchors below are laid out for this size; Dock then stretches it.
            grpColonne.Size = New Size(520, 340)
            grpColonne.Dock = DockStyle.Fill
            With lvColonne
                .View = View.Details
                .FullRowSelect = True
                .HideSelection = False
                .MultiSelect = False
                ' These bounds fit the 520x340 group size set above. The four-side anchor then
                ' lets the list grow when Dock stretches the group.
                .SetBounds(10, 20, 500, 240)
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
                .Columns.Add(Risorse.TestiComuni.Nome, 200)
                .Columns.Add(Risorse.TestiComuni.TipoDato, 160)
                .Columns.Add(T.Lunghezza, 80)
            End With
            grpColonne.Controls.Add(lvColonne)
            txtColonna.Pattern = "^(\w{1,32})$"
            cmbTipoDati.DropDownStyle = ComboBoxStyle.DropDownList
            ' GetValues returns one entry per enum name, so two names with the same value would
            ' appear twice. Distinct keeps each value once.
            cmbTipoDati.DataSource = [Enum].GetValues(GetType(DBTipoDato)).Cast(Of DBTipoDato)().Distinct().ToList()
            nudLunghezza.Minimum = 1
            nudLunghezza.Maximum = 4000
            nudLunghezza.Value = 50
            btnAggiungi.Text = T.Aggiungi
            btnModifica.Text = T.Modifica
            btnEliminaColonna.Text = T.Elimina
            ' The editors go 10 pixels below the list's bottom edge (20 + 240 = 260), with the
            ' buttons one 30-pixel row lower.
            Dim y As Integer = 270
            For Each c As Control In New Control() {txtColonna, cmbTipoDati, nudLunghezza, btnAggiungi, btnModifica, btnEliminaColonna}
                ' Anchoring bottom-left keeps the editors just below the list as the group grows,
                ' since only the list stretches.
                c.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
                grpColonne.Controls.Add(c)
            Next
            txtColonna.SetBounds(10, y, 150, 22)
            cmbTipoDati.SetBounds(165, y, 130, 22)
            nudLunghezza.SetBounds(300, y, 60, 22)
            btnAggiungi.SetBounds(10, y + 30, 100, 25)
            btnModifica.SetBounds(115, y + 30, 100, 25)
            btnEliminaColonna.SetBounds(220, y + 30, 100, 25)

            ' Controls added later dock first. So pnlBottom and pnlButtons take the bottom and top
            ' edges, TV and then the splitter take the left, and both groups fill the rest. toFrm
            ' shows only one of the two groups at a time.
            Controls.Add(grpColonne)
            Controls.Add(grpConnessione)
            Controls.Add(VSplitter)
            Controls.Add(TV)
            Controls.Add(pnlButtons)
            Controls.Add(pnlBottom)
        End Sub

        Private Shared Sub addButton(ByVal panel As Control, ByVal b As Button, ByVal text As String)
            b.Text = text
            b.AutoSize = True
            panel.Controls.Add(b)
        End Sub

        Private Shared Sub addRow(ByVal grp As Control, ByVal row As Integer, ByVal label As String, ByVal c As Control)
            ' Each row is 30 pixels below the one before it. For example, row 3 gives y = 22 + 90
            ' = 112, and its label sits at 115 to line up with the control's text.
            Dim y As Integer = 22 + row * 30
            If label.Length > 0 Then
                grp.Controls.Add(New Label With {.Text = label, .AutoSize = True, .Location = New Point(10, y + 3)})
            End If
            ' All controls start at x = 170. Buttons and check boxes are 120 wide and the other
            ' controls 320.
            c.SetBounds(170, y, If(TypeOf c Is Button OrElse TypeOf c Is CheckBox, 120, 320), 22)
            grp.Controls.Add(c)
        End Sub

        Public Property Impostazioni As ImpostazioniFinestraDatabase
            Get
                ' RestoreBounds is used when the form is maximized or minimized, so the saved size
                ' is always the normal-window size.
                Dim b As Rectangle = If(WindowState = FormWindowState.Normal, Bounds, RestoreBounds)
                Return New ImpostazioniFinestraDatabase With {.Left = b.Left, .Top = b.Top, .Width = b.Width,
                    .Height = b.Height, .State = WindowState, .SplitPosition = VSplitter.SplitPosition}
            End Get
            Set(ByVal value As ImpostazioniFinestraDatabase)
                ' A missing setting or a zero width counts as never saved, and the default centred
                ' layout is kept. A saved minimized state reopens as Normal.
                If value Is Nothing OrElse value.Width <= 0 Then Return
                StartPosition = FormStartPosition.Manual
                SetBounds(value.Left, value.Top, value.Width, value.Height)
                WindowState = If(value.State = FormWindowState.Minimized, FormWindowState.Normal, value.State)
                If value.SplitPosition > 0 Then VSplitter.SplitPosition = value.SplitPosition
            End Set
        End Property

        Private Sub form_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            Icon = LandadorApplication.Icon
            ' The form takes the owner's background only when the owner uses a custom color.
            If Owner IsNot Nothing AndAlso Owner.BackColor <> SystemColors.Control Then BackColor = Owner.BackColor
            ' While the driver runs, the structural edits are disabled: new or deleted connections
            ' and tables, database type, connection string and all column editors. btnApplica
            ' stays enabled for the remaining fields.
            Dim running As Boolean = LandadorApplication.DriverAvviato
            For Each c As Control In New Control() {btnNuovaConnessione, btnNuovaTabella, btnElimina, cmbTipo, txtStringa,
                    txtColonna, cmbTipoDati, nudLunghezza, btnAggiungi, btnModifica, btnEliminaColonna}
                c.Enabled = Not running
            Next
            ' The tree is built once the form is loaded; AggiornaGrids also runs when the
            ' IDatabaseMainForm interface asks for it.
            AggiornaGrids(True)
        End Sub

        ''' <summary>Refreshes the editors of the selected node; updateTree rebuilds the tree first.</summary>
        Public Sub AggiornaGrids(ByVal updateTree As Boolean) Implements IDatabaseMainForm.AggiornaGrids
            If updateTree Then
                ' The tree's nodes are rebuilt, so the selection is remembered as the connection
                ' or table object and matched by reference in the new nodes.
                Dim selected As Object = selectedItem()
                TV.BeginUpdate()
                TV.Nodes.Clear()
                For Each conn As Connessione In Project.Connessioni
                    Dim nc As New NodoConnessione(conn)
                    For Each disp As Dispositivo In conn.Dispositivi
                        Dim nd As New NodoDispositivo(Me, disp)
                        nc.Nodes.Add(nd)
                        If disp Is selected Then TV.SelectedNode = nd
                    Next
                    TV.Nodes.Add(nc)
                    If conn Is selected Then TV.SelectedNode = nc
                Next
                TV.EndUpdate()
                TV.ExpandAll()
                ' When the old selection no longer exists, for example after a delete, the first
                ' connection is selected.
                If TV.SelectedNode Is Nothing AndAlso TV.Nodes.Count > 0 Then TV.SelectedNode = TV.Nodes(0)
            End If
            ' toFrm runs even when the tree is kept, so the editors reflect changes made to the
            ' selected object elsewhere.
            toFrm()
        End Sub

        Private Function selectedItem() As Object
            If TypeOf TV.SelectedNode Is NodoConnessione Then Return DirectCast(TV.SelectedNode, NodoConnessione).Connessione
            If TypeOf TV.SelectedNode Is NodoDispositivo Then Return DirectCast(TV.SelectedNode, NodoDispositivo).Dispositivo
            Return Nothing
        End Function

        Private ReadOnly Property nodoConnessione As NodoConnessione
            Get
                ' For a table node this gives the connection node above it, so the
                ' connection-level buttons keep working while a table is selected.
                If TypeOf TV.SelectedNode Is NodoDispositivo Then Return DirectCast(TV.SelectedNode.Parent, NodoConnessione)
                Return TryCast(TV.SelectedNode, NodoConnessione)
            End Get
        End Property

        Private ReadOnly Property nodoDispositivo As NodoDispositivo
            Get
                Return TryCast(TV.SelectedNode, NodoDispositivo)
            End Get
        End Property

        Private Sub toFrm()
            Dim nc As NodoConnessione = nodoConnessione
            Dim nd As NodoDispositivo = nodoDispositivo
            ' Both groups fill the same area. A table selection shows the columns group; otherwise
            ' the connection group shows, disabled when nothing is selected.
            grpConnessione.Visible = nd Is Nothing
            grpColonne.Visible = nd IsNot Nothing
            grpConnessione.Enabled = nc IsNot Nothing
            ' These two buttons are re-evaluated on every selection change, so the driver check
            ' made in form_Load is repeated here.
            btnNuovaTabella.Enabled = nc IsNot Nothing AndAlso Not LandadorApplication.DriverAvviato
            btnProprietaTabella.Enabled = nd IsNot Nothing
            btnElimina.Enabled = nc IsNot Nothing AndAlso Not LandadorApplication.DriverAvviato
            If nd IsNot Nothing Then
                Text = T.TitoloDatabase & " - " & nc.Connessione.Name & "." & nd.Dispositivo.Name
                updateColonne()
            ElseIf nc IsNot Nothing Then
                Text = T.TitoloDatabase & " - " & nc.Connessione.Name
                With nc.Connessione
                    txtNome.Text = .Name
                    chkAbilitata.Checked = .Enabled
                    cmbTipo.SelectedItem = .TipoConnessione
                    txtStringa.Text = .StringaConnessione
                    ' A stored WatchTime outside 1 to 3600 is clamped for display, because setting
                    ' Value out of range would throw.
                    nudWatchTime.Value = Math.Max(nudWatchTime.Minimum, Math.Min(nudWatchTime.Maximum, .WatchTime))
                    txtDescrizione.Text = .Description
                End With
            Else
                Text = T.TitoloDatabase
            End If
        End Sub

        Private Sub TV_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TV.AfterSelect
            ' This drops any error left from the previously selected node.
            mEP.Clear()
            toFrm()
        End Sub

        Private Sub TV_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles TV.NodeMouseDoubleClick
            ' Double-clicking a table opens the same properties dialog as the table button.
            If TypeOf e.Node Is NodoDispositivo Then btnProprietaTabella.PerformClick()
        End Sub

#Region " Connections "

        ''' <summary>A new connection gets a free name ("Database", "Database_1"...) and SQLite.</summary>
        Private Sub btnNuovaConnessione_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNuovaConnessione.Click
            Dim name As String = "Database"
            Dim i As Integer = 0
            While Project.IsPresent(name)
                i += 1
                ' For example, if "Database" and "Database_1" exist, the loop stops at i = 2 and
                ' the new name is "Database_2".
                name = "Database_" & i
            End While
            Dim conn As New Connessione With {.Name = name, .TipoConnessione = DatabaseTypes.SQLite,
                .StringaConnessione = "Data Source=" & name & ".db"}
            Project.Connessioni.Add(conn)
            LandadorApplication.Modificato = True
            AggiornaGrids(True)
            ' This relies on the new connection appearing as the last top-level node after the
            ' rebuild.
            TV.SelectedNode = TV.Nodes(TV.Nodes.Count - 1)
        End Sub

        Private Sub btnApplica_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnApplica.Click
            Dim nc As NodoConnessione = nodoConnessione
            If nc Is Nothing Then Return
            Dim conn As Connessione = nc.Connessione
            mEP.Clear()
            ' The name pattern is checked first, then uniqueness. Keeping the connection's own
            ' name skips the uniqueness check.
            If Not txtNome.IsValid Then
                mEP.SetError(txtNome, txtNome.GetErrorMessage())
                Return
            End If
            If txtNome.Text <> conn.Name AndAlso Project.IsPresent(txtNome.Text) Then
                mEP.SetError(txtNome, T.NomeEsistente)
                Return
            End If
            With conn
                .Name = txtNome.Text
                .Enabled = chkAbilitata.Checked
                .Description = txtDescrizione.Text
                .WatchTime = CInt(nudWatchTime.Value)
                ' The database type and connection string are applied only while the driver is
                ' stopped, matching the controls that form_Load disables.
                If Not LandadorApplication.DriverAvviato Then
                    .TipoConnessione = CType(cmbTipo.SelectedItem, DatabaseTypes)
                    .StringaConnessione = txtStringa.Text
                End If
            End With
            ' Only the connection node is renamed. Its table nodes keep their text, and trigger
            ' names ("connection.table.column") now use the new name.
            nc.UpdateName()
            LandadorApplication.Modificato = True
            toFrm()
        End Sub

        Private Sub btnElimina_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnElimina.Click
            Dim nd As NodoDispositivo = nodoDispositivo
            Dim nc As NodoConnessione = nodoConnessione
            If nc Is Nothing Then Return
            ' The confirmation names the table when one is selected, otherwise the connection.
            Dim name As String = If(nd Is Nothing, nc.Connessione.Name, nd.Dispositivo.Name)
            If MessageBox.Show(Me, T.ConfermaElimina.FormatWith(name), Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
            If nd Is Nothing Then
                Project.Connessioni.Remove(nc.Connessione)
            Else
                nc.Connessione.Dispositivi.Remove(nd.Dispositivo)
                ' Selecting the parent first makes the rebuild reselect this connection rather
                ' than fall back to the first node, because the removed table no longer matches.
                TV.SelectedNode = nc
            End If
            LandadorApplication.Modificato = True
            AggiornaGrids(True)
        End Sub

#End Region

#Region " Tables "

        Private Sub btnNuovaTabella_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNuovaTabella.Click
            Dim nc As NodoConnessione = nodoConnessione
            If nc Is Nothing Then Return
            ' The dialog gets the connection node to add the table under. Afterwards only toFrm
            ' runs and the tree is not rebuilt here.
            Using f As New frmDispositivi(nc)
                f.ShowDialog(Me)
            End Using
            toFrm()
        End Sub

        Private Sub btnProprietaTabella_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnProprietaTabella.Click
            Dim nd As NodoDispositivo = nodoDispositivo
            If nd Is Nothing Then Return
            ' Passing the table node as well opens the dialog on the existing table instead of a
            ' new one.
            Using f As New frmDispositivi(nd.NodoConnessione, nd)
                f.ShowDialog(Me)
            End Using
            toFrm()
        End Sub

#End Region

#Region " Columns "

        Private Sub updateColonne()
            Dim disp As Dispositivo = nodoDispositivo.Dispositivo
            ' The selected row index is kept so that the same position is reselected after the
            ' list is refilled.
            Dim index As Integer = If(lvColonne.SelectedIndices.Count > 0, lvColonne.SelectedIndices(0), -1)
            lvColonne.BeginUpdate()
            lvColonne.Items.Clear()
            For Each v As Variabile In disp.Variabili
                lvColonne.Items.Add(New ListViewItem(New String() {v.Name, v.TipoDati.ToString(), v.Length.ToString()}))
            Next
            lvColonne.EndUpdate()
            ' After a delete the old index may point past the end of the list; then nothing is
            ' selected.
            If index >= 0 AndAlso index < lvColonne.Items.Count Then lvColonne.Items(index).Selected = True
        End Sub

        ''' <summary>Column 0 of a sampled table is its Timestamp: it can't be changed or deleted.</summary>
        Private Function selectedColonna() As Variabile
            Dim disp As Dispositivo = nodoDispositivo.Dispositivo
            If lvColonne.SelectedIndices.Count = 0 Then Return Nothing
            Dim index As Integer = lvColonne.SelectedIndices(0)
            ' In a sampled table, row 0 gives Nothing, so Modifica and Elimina ignore it. In a
            ' bidirectional table every row, including 0, can be edited.
            If index = 0 AndAlso Not disp.BidirectionalUpdate Then Return Nothing
            Return disp.Variabili(index)
        End Function

        Private Sub lvColonne_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvColonne.SelectedIndexChanged
            If lvColonne.SelectedIndices.Count = 0 Then Return
            ' The editors are filled even for a protected row 0, so its values can be copied into
            ' a new column.
            Dim v As Variabile = nodoDispositivo.Dispositivo.Variabili(lvColonne.SelectedIndices(0))
            txtColonna.Text = v.Name
            cmbTipoDati.SelectedItem = v.TipoDati
            ' The stored length is clamped to 1 to 4000 for display, since an out-of-range Value
            ' would throw.
            nudLunghezza.Value = Math.Max(nudLunghezza.Minimum, Math.Min(nudLunghezza.Maximum, v.Length))
        End Sub

        ''' <summary>The column name must be a word, and free in the table unless it is var's own.</summary>
        Private Function colonnaOK(ByVal var As Variabile) As Boolean
            mEP.Clear()
            If Not txtColonna.IsValid Then
                mEP.SetError(txtColonna, txtColonna.GetErrorMessage())
                Return False
            End If
            Dim other As Variabile = nodoDispositivo.Dispositivo.Variabili.GetFromName(txtColonna.Text)
            ' Passing the edited column as var lets it keep its own name. btnAggiungi passes
            ' Nothing, so any column with the same name blocks the add.
            If other IsNot Nothing AndAlso other IsNot var Then
                mEP.SetError(txtColonna, T.NomeEsistente)
                Return False
            End If
            Return True
        End Function

        Private Sub btnAggiungi_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAggiungi.Click
            If Not colonnaOK(Nothing) Then Return
            ' Variabili.Add also sets the column's Dispositivo. The column is appended, so the
            ' last list row is the one selected next.
            nodoDispositivo.Dispositivo.Variabili.Add(New Variabile With {.Name = txtColonna.Text,
                .TipoDati = CType(cmbTipoDati.SelectedItem, DBTipoDato), .Length = CInt(nudLunghezza.Value)})
            LandadorApplication.Modificato = True
            updateColonne()
            lvColonne.Items(lvColonne.Items.Count - 1).Selected = True
        End Sub

        Private Sub btnModifica_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnModifica.Click
            Dim v As Variabile = selectedColonna()
            If v Is Nothing OrElse Not colonnaOK(v) Then Return
            ' A trigger is stored elsewhere as "connection.table.column" text, so renaming a
            ' column changes what GetTrigger finds for that text.
            v.Name = txtColonna.Text
            v.TipoDati = CType(cmbTipoDati.SelectedItem, DBTipoDato)
            v.Length = CInt(nudLunghezza.Value)
            LandadorApplication.Modificato = True
            updateColonne()
        End Sub

        Private Sub btnEliminaColonna_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEliminaColonna.Click
            Dim v As Variabile = selectedColonna()
            If v Is Nothing Then Return
            ' Variabili.Remove also unlinks the column's mapping and drops it from the project's
            ' DictionaryVars.
            nodoDispositivo.Dispositivo.Variabili.Remove(v)
            LandadorApplication.Modificato = True
            updateColonne()
        End Sub

#End Region

        Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
            ' The help topic is the path stored in Tag by the constructor.
            LandadorApplication.HTMLHelp.VisualizzaTopic(Tag.ToString(), Nothing)
        End Sub

    End Class

End Namespace
