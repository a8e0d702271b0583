' Links the tree view on the left with three FlexGrids for connections, devices and variables, and
' keeps a status bar and the window title current. Selecting a tree node makes AggiornaGrids
' rebind the binding sources: a connection node shows its devices and the variables of all of
' them, and a device node shows only that device's variables. Clicks in the device and connection
' grids select the matching tree node, which leads back into AggiornaGrids through AfterSelect,
' and double-clicks open the property dialogs. The DriverAvviato flag decides which columns are
' editable and highlighted, and whether the NuovoValore column, whose unbound writes go to the
' variable, is shown. A one-second timer and the throttled VariablesUpdate refresh live data, and
' SetText moves title updates onto the UI thread.
Imports Landador.Driver
Imports Landador.Extensions
Imports Landador.Configurazione
Imports C1.Win.FlexGrid
Imports Landador.Risorse

Namespace Finestre
Partial Friend Class frmMain
    Inherits Form
    Implements ILandadorFormMain

#Region "Treeview"

    ''' <summary>
    ''' Rebinds the grids to the newly selected node before calling aggiornaMenuEdit, so the menu
    ''' code sees grids that already match the selection.
    ''' </summary>
    Private Sub tv_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TV.AfterSelect
        AggiornaGrids()
        aggiornaMenuEdit()
    End Sub

    ''' <summary>
    ''' A double-click also raises BeforeExpand or BeforeCollapse, which tv_BeforeCollapse cancels
    ''' using mClicks, so the node opens its properties without toggling.
    ''' </summary>
    Private Sub TV_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TV.DoubleClick
        TV_Proprietà()
    End Sub

    Private Sub tv_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TV.MouseDown
        Dim p As Point
        Dim n As TreeNode
        ' Stores the click count of this press for tv_BeforeCollapse, which checks for a value of
        ' 2 and then resets it.
        mClicks = e.Clicks
        ' A volte il focus è su uno dei controlli (textbox o combo)
        Me.ActiveControl = TV
        ' Focus has already moved to the tree, but an empty tree has no node to select.
        If TV.Nodes.Count = 0 Then Exit Sub
        ' Se ho cliccato con il tasto destro
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ' Only a right-click moves the selection here, so right-clicking a node selects it and
            ' raises AfterSelect. Clicking empty space leaves the current selection as it is.
            p.X = e.X
            p.Y = e.Y
            n = TV.GetNodeAt(p)
            If Not n Is Nothing Then
                TV.SelectedNode = n
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles both collapse and expand. mClicks is reset to 0 after one cancellation, so only the
    ''' toggle caused by this double-click is blocked and a later single-click toggle still works.
    ''' </summary>
    Private Sub tv_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TV.BeforeCollapse, TV.BeforeExpand
        ' SE HO FATTO UN DOUBLECLICK NON DEVE ESPANDERSI NEMMNO!
        If mClicks = 2 Then
            mClicks = 0
            e.Cancel = True
        End If
    End Sub

#End Region

#Region "Grids"

    ''' <summary>
    ''' Saves the current variable row, resets the connection bindings and sets column editing and
    ''' colours from the driver state. It then rebinds the device and variable sources to the
    ''' selected node and reselects the saved row.
    ''' </summary>
    Public Sub AggiornaGrids()
        Dim RigaPrima As Integer

        Dim d As Dispositivo
        Dim c As Connessione
        Dim BackColorNormal As Color
        Dim BackColorUnused As Color
        ' Saved before any DataSource change, because rebinding moves the current row. It is
        ' handed to gridSelection at the end.
        RigaPrima = grdVariabili.Row
        BackColorNormal = Color.LemonChiffon
        ' Locked columns borrow the current background of the Name column, and LemonChiffon marks
        ' the columns the user is meant to edit in the current state.
        BackColorUnused = grdVariabili.Cols(grdVariabiliCols.Name).Style.BackColor
        Try

            ' Resetto i dataSource
            bsConnessione.ResetBindings(False)
            ' Connections and devices can be edited only while the driver is stopped.
            grdConnessioni.AllowEditing = Not mLandadorApplication.DriverAvviato
            grdDisp.AllowEditing = Not mLandadorApplication.DriverAvviato
            ' While the driver runs, the configuration columns are greyed and locked and
            ' NuovoValore gets the highlight, because it is the only column that writes to live
            ' variables. When the driver is stopped, these roles are reversed.
            If mLandadorApplication.DriverAvviato Then
                ' GRID CONNESSIONE
                grdConnessioni.Cols(2).Style.BackColor = BackColorUnused
                grdConnessioni.Cols(9).Style.BackColor = BackColorUnused
                ' GRID DISPOSITIVO
                grdDisp.Cols(2).Style.BackColor = BackColorUnused
                grdDisp.Cols(6).Style.BackColor = BackColorUnused
                ' GRID VARIABILE
                grdVariabili.Cols(grdVariabiliCols.Attivo).Style.BackColor = BackColorUnused
                grdVariabili.Cols(grdVariabiliCols.Attivo).AllowEditing = False
                grdVariabili.Cols(grdVariabiliCols.Description).Style.BackColor = BackColorUnused
                grdVariabili.Cols(grdVariabiliCols.Description).AllowEditing = False
                grdVariabili.Cols(grdVariabiliCols.NuovoValore).Style.BackColor = BackColorNormal
            Else
                ' GRID CONNESSIONE
                grdConnessioni.Cols(2).Style.BackColor = BackColorNormal
                grdConnessioni.Cols(9).Style.BackColor = BackColorNormal
                ' GRID DISPOSITIVO
                grdDisp.Cols(2).Style.BackColor = BackColorNormal
                grdDisp.Cols(6).Style.BackColor = BackColorNormal
                ' GRID VARIABILE

                grdVariabili.Cols(grdVariabiliCols.Attivo).Style.BackColor = BackColorNormal
                grdVariabili.Cols(grdVariabiliCols.Attivo).AllowEditing = True
                grdVariabili.Cols(grdVariabiliCols.Description).Style.BackColor = BackColorNormal
                grdVariabili.Cols(grdVariabiliCols.Description).AllowEditing = True
                grdVariabili.Cols(grdVariabiliCols.NuovoValore).Style.BackColor = BackColorUnused
            End If
            ' Hidden in both driver states. init hides it as well.
            grdVariabili.Cols(grdVariabiliCols.Sottoscritta).Visible = False

            ' NuovoValore appears only while the driver runs. grdVariabili_SetUnboundValue ignores
            ' writes when the driver is stopped.
            grdVariabili.Cols(grdVariabiliCols.NuovoValore).Visible = mLandadorApplication.DriverAvviato

            ' The parent of a device node is cast to NodoConnessione. The Dispositivo column is
            ' hidden because every row belongs to the same device.
            If IsNodoDispositivo(TV.SelectedNode) Then
                c = CType(TV.SelectedNode.Parent, NodoConnessione).Connessione
                d = CType(TV.SelectedNode, NodoDispositivo).Dispositivo
                grdVariabili.Cols(grdVariabiliCols.Dispositivo).Visible = False
                bsDispositivo.DataSource = c.Dispositivi
                ' Clearing first makes the next assignment a real change even when the same list
                ' is already bound, so the grid reloads it.
                If bsVariabile.DataSource Is d.Variabili Then bsVariabile.DataSource = Nothing
                bsVariabile.DataSource = d.Variabili
            ElseIf IsNodoConnessione(TV.SelectedNode) Then
                ' A connection node shows variables from several devices, so the Dispositivo
                ' column is shown and filled by grdVariabili_GetUnboundValue.
                grdVariabili.Cols(grdVariabiliCols.Dispositivo).Visible = True
                ' Unbinds before mVariabili is cleared and refilled, so the grid is not bound to
                ' the list while it changes. Reassigning the same object afterwards still counts
                ' as a change.
                bsVariabile.DataSource = Nothing
                c = CType(TV.SelectedNode, NodoConnessione).Connessione
                If bsDispositivo.DataSource Is c.Dispositivi Then bsDispositivo.DataSource = Nothing
                bsDispositivo.DataSource = c.Dispositivi
                ' mVariabili is one shared list reused on every call, and clearing it stops
                ' earlier variables from piling up. With two devices of 3 and 4 variables it holds
                ' 7 items, in device order.
                mVariabili.Clear()
                For Each d In c.Dispositivi
                    mVariabili.AddRange(d.Variabili)
                Next
                bsVariabile.DataSource = mVariabili
            Else
                ' NON DOVREBBE MAI PASSARE DI QUI
                bsVariabile.DataSource = Nothing
                bsDispositivo.DataSource = Nothing
            End If
            ' gridSelection clamps the saved row to the new row count.
            If grdVariabili.Visible Then gridSelection(RigaPrima)
        Catch ex As Exception
            ' Any failure is logged and not rethrown, so the tree and timer handlers that call
            ' this method keep running.
            mLandadorApplication.Logger.WriteException(ex.ToString, True)
        End Try

    End Sub

    ''' <summary>
    ''' Selects a single row.
    ''' </summary>
    Private Sub gridSelection(ByVal topRow As Integer)
        gridSelection(topRow, topRow)
    End Sub

    ''' <summary>
    ''' Works on the variable grid if it is visible, otherwise on the device grid, and otherwise
    ''' does nothing. Rows are clamped to the last row: with 5 rows, topRow 8 becomes 4. The order
    ''' check runs before clamping, topRow values of 0 and 1 are ignored, and a grid with only fixed
    ''' rows is left alone.
    ''' </summary>
    Private Sub gridSelection(ByVal topRow As Integer, ByVal bottomRow As Integer)
        Dim grd As C1.Win.FlexGrid.C1FlexGrid
        If grdVariabili.Visible Then
            grd = grdVariabili
        Else
            If grdDisp.Visible Then
                grd = grdDisp
            Else
                Exit Sub
            End If
        End If

        With grd.Rows
            If topRow <= bottomRow Then
                If topRow > 1 Then
                    If .Count <> .Fixed Then
                        If topRow > .Count - 1 Then topRow = .Count - 1
                        If bottomRow > .Count - 1 Then bottomRow = .Count - 1
                        grd.Row = topRow
                        grd.RowSel = bottomRow
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' On a right-click, a data row inside the current selection keeps the selection, so several
    ''' selected rows stay selected. Only a row outside it moves the cursor there.
    ''' </summary>
    Private Sub grd_MouseDown(ByVal sender As Object, e As MouseEventArgs) Handles grdVariabili.MouseDown, grdDisp.MouseDown, grdConnessioni.MouseDown
        Dim grd As C1FlexGrid
        grd = CType(sender, C1FlexGrid)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            With grd

                .Focus()
                Dim ht As HitTestInfo = .HitTest(e.X, e.Y)

                If ht.Row >= .Rows.Fixed Then
                    ' se c'è almeno una riga selezionata e se la riga su cui sono non fa parte della selezione
                    ' allora metto il focus su quella riga
                    If Not .Selection.ContainsRow(ht.Row) Then
                        .Col = ht.Column
                        .Row = ht.Row
                    End If
                End If
            End With
        End If

        ' For any button, the current row of the device or connection grid selects the matching
        ' tree node, which raises AfterSelect and rebinds the grids. Clicks in the variable grid
        ' do not change the tree.
        If Not grd Is Nothing AndAlso grd.Row > -1 Then
            If grd Is grdDisp Then
                TV.SelectedNode = GetNodoDispositivo(getDispFromGrid(grdDisp.Row))
            End If

            If grd Is grdConnessioni Then
                TV.SelectedNode = GetNodoConnessione(getConnFromGrid(grdConnessioni.Row))
            End If
        End If
    End Sub


    ''' <summary>
    ''' Cancelling on a cell stops the grid from starting an edit, so the double-click only opens
    ''' the dialog for that row's object.
    ''' </summary>
    Private Sub grd_BeforeDoubleClick(ByVal sender As Object, ByVal e As BeforeMouseDownEventArgs) Handles grdVariabili.BeforeDoubleClick, grdDisp.BeforeDoubleClick, grdConnessioni.BeforeDoubleClick
        ' Visto che utilizzo il doubleclick sull'item :)
        ' Non deve anche entrare in edit mode....
        Dim grd As C1FlexGrid = CType(sender, C1FlexGrid)
        Dim ht As HitTestInfo = grd.HitTest(e.X, e.Y)

        ' Double-clicks outside cells, such as on headers, keep the grid's default behaviour.
        If ht.Type = HitTestTypeEnum.Cell Then
            e.Cancel = True
            If grd Is grdVariabili Then
                varPropertyFromRow(ht.Row)
                Exit Sub
            End If

            If grd Is grdConnessioni Then
                connPropertyFromRow(ht.Row)
                Exit Sub
            End If

            ' Only the device grid reaches this line, because the other two grids exit above.
            dispPropertyFromRow(ht.Row)
        End If
    End Sub

    ''' <summary>
    ''' Flags the project as modified, which SetText shows as a trailing "*".
    ''' </summary>
    Private Sub grd_AfterEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles grdVariabili.AfterEdit, grdDisp.AfterEdit, grdConnessioni.AfterEdit
        mLandadorApplication.Modificato = True
    End Sub

    ''' <summary>
    ''' Draws the sort glyph for the column and order the grid reports.
    ''' </summary>
    Private Sub grdVariabili_AfterSort(ByVal sender As Object, ByVal e As SortColEventArgs) Handles grdVariabili.AfterSort
        grdVariabili.ShowSortAt(e.Order, e.Col)
    End Sub

    ''' <summary>
    ''' Replaces the grid's own sorting. The shared ComparaVariabile.Default is set up for the
    ''' clicked column, the bound list is sorted with it and the grid is refreshed. Columns with no
    ''' comparison type cancel the sort.
    ''' </summary>
    Private Sub grdVariabili_BeforeSort(ByVal sender As Object, ByVal e As SortColEventArgs) Handles grdVariabili.BeforeSort
        Dim cv As ComparaVariabile
        ' Remembered so that gridShowSort can redraw the glyph after later refreshes.
        mSortingCol = e.Col

        cv = ComparaVariabile.Default

        Select Case CType(e.Col, grdVariabiliCols)
            Case grdVariabiliCols.Name
                cv.OrdinaPer(ComparaVariabile.TipoComparazione.Name)
            Case grdVariabiliCols.Indirizzo
                cv.OrdinaPer(ComparaVariabile.TipoComparazione.Indirizzo)
            Case grdVariabiliCols.TipoDati
                cv.OrdinaPer(ComparaVariabile.TipoComparazione.TipoDati)
            Case grdVariabiliCols.Attivo
                cv.OrdinaPer(ComparaVariabile.TipoComparazione.Attiva)
            Case grdVariabiliCols.Sottoscritta
                cv.OrdinaPer(ComparaVariabile.TipoComparazione.Sottoscritta)
            Case grdVariabiliCols.Description
                cv.OrdinaPer(ComparaVariabile.TipoComparazione.Description)
            Case grdVariabiliCols.Status
                cv.OrdinaPer(ComparaVariabile.TipoComparazione.Status)
            Case grdVariabiliCols.LastReadTime
                cv.OrdinaPer(ComparaVariabile.TipoComparazione.LastReadTime)
            Case Else
                e.Cancel = True
                Exit Sub
        End Select
        ' Only drops the local reference. The Sort call below uses the same shared Default
        ' instance that OrdinaPer just set up.
        cv = Nothing

        ' Sorts the bound list itself in place, so for a device node the device's own variable
        ' list is reordered. For a connection node the sorted mVariabili is rebuilt by the next
        ' AggiornaGrids.
        CType(bsVariabile.DataSource, List(Of Variabile)).Sort(ComparaVariabile.Default)
        grdVariabili.Refresh()
    End Sub

    ''' <summary>
    ''' Redraws the glyph after a ResetBindings. A value of 0 means no sort column is marked.
    ''' </summary>
    Private Sub gridShowSort()
        If mSortingCol > 0 Then
            If ComparaVariabile.Default.IsAscending Then
                grdVariabili.ShowSortAt(SortFlags.Ascending, mSortingCol)
            Else
                grdVariabili.ShowSortAt(SortFlags.Descending, mSortingCol)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing for header rows, and otherwise the Variabile bound to that grid row.
    ''' </summary>
    Private Function getVarFromGrid(ByVal row As Int32) As Variabile
        If row < grdVariabili.Rows.Fixed Then
            getVarFromGrid = Nothing
        Else

            getVarFromGrid = CType(grdVariabili.Rows(row).DataSource, Variabile)
        End If

    End Function

    ''' <summary>
    ''' Casts the object bound to the row and does not check for fixed rows.
    ''' </summary>
    Private Function getDispFromGrid(ByVal row As Int32) As Dispositivo
        Return CType(grdDisp.Rows(row).DataSource, Dispositivo)
    End Function

    Private Function getConnFromGrid(ByVal row As Int32) As Connessione
        Return CType(grdConnessioni.Rows(row).DataSource, Connessione)
    End Function

    ''' <summary>
    ''' Runs when the user enters a value in an unbound column. When the driver is stopped the value
    ''' is dropped. Otherwise the write is logged on the variable's connection and then sent with
    ''' WriteValue.
    ''' </summary>
    Private Sub grdVariabili_SetUnboundValue(sender As Object, e As UnboundValueEventArgs) Handles grdVariabili.SetUnboundValue
        If Not mLandadorApplication.DriverAvviato Then Exit Sub
        Dim v As Variabile
        v = getVarFromGrid(e.Row)
        mLandadorApplication.Logger.WriteTrace(v.Dispositivo.Connessione.testoLog(v.Dispositivo, TestiCommon.ScritturaVariabile.FormatWith(v.Name, CStr(e.Value))), True)
        v.WriteValue(e.Value)

    End Sub

    ''' <summary>
    ''' Fills the Dispositivo column only while it is visible, which is only for a connection node.
    ''' A variable without a device shows a placeholder string.
    ''' </summary>
    Private Sub grdVariabili_GetUnboundValue(sender As Object, e As UnboundValueEventArgs) Handles grdVariabili.GetUnboundValue
        If Not grdVariabili.Cols(grdVariabiliCols.Dispositivo).Visible Then Exit Sub
        If e.Col = grdVariabiliCols.Dispositivo Then
            Dim v As Variabile
            v = getVarFromGrid(e.Row)
            If v.Dispositivo Is Nothing Then
                e.Value = "??????"
            Else
                e.Value = v.Dispositivo.Name
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clearing the flag lets VariablesUpdate refresh again once the drag ends.
    ''' </summary>
    Private Sub grdVariabili_AfterResizeColumn(sender As Object, e As RowColEventArgs) Handles grdVariabili.AfterResizeColumn
        mIsColumnResizing = False
    End Sub

    ''' <summary>
    ''' Pauses VariablesUpdate while a column is dragged, so refreshes do not disturb the resize.
    ''' </summary>
    Private Sub grdVariabili_BeforeResizeColumn(sender As Object, e As RowColEventArgs) Handles grdVariabili.BeforeResizeColumn
        mIsColumnResizing = True
    End Sub


    ''' <summary>
    ''' Refreshes only when the given device node or its parent connection is selected, because only
    ''' then are its variables on screen. The static av keeps the time of the last refresh across
    ''' calls, so refreshes are at least 200 ms apart. Calls at 0, 150 and 250 ms refresh at 0 and
    ''' 250 ms, and the 150 ms change shows up in the 250 ms refresh. The first call always
    ''' refreshes because av starts at its default value.
    ''' </summary>
    Public Sub VariablesUpdate(ByVal nodoDispositivo As NodoDispositivo)
        Static av As System.DateTime
        Dim n As TreeNode
        Dim adesso As Date

        If mIsColumnResizing Then Exit Sub
        n = TV.SelectedNode
        If n Is nodoDispositivo OrElse n Is nodoDispositivo.Parent Then
            adesso = Now
            If (adesso - av).TotalMilliseconds > 200 Then
                bsVariabile.ResetBindings(False)
                gridShowSort()
                av = adesso
            End If

        End If
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Opens the variable dialog modally, for the row's variable and its device node, then reloads
    ''' the grid. The variable's Index plus one is reselected: Index 3 selects row 4, and -1 skips
    ''' it. Index 0 gives row 1, which gridSelection ignores.
    ''' </summary>
    Private Sub varPropertyFromRow(ByVal row As Int32)
        Dim v As Variabile
        v = getVarFromGrid(row)
        Dim f As frmVariabili
        Dim NodoDev As NodoDispositivo
        NodoDev = GetNodoDispositivo(v.Dispositivo)
        f = New frmVariabili(mLandadorApplication, NodoDev, v)
        f.ShowDialog(Me)
        bsVariabile.ResetBindings(False)
        If f.Variabile.Index <> -1 Then gridSelection(f.Variabile.Index + 1)
    End Sub

    ''' <summary>
    ''' Passes the device's connection node and device node to showFormDispositivo, then reloads the
    ''' device grid to show any changes.
    ''' </summary>
    Private Sub dispPropertyFromRow(ByVal row As Int32)
        Dim d As Dispositivo
        d = getDispFromGrid(row)
        showFormDispositivo(GetNodoConnessione(d.Connessione), GetNodoDispositivo(d))
        bsDispositivo.ResetBindings(False)

    End Sub

    ''' <summary>
    ''' The connection dialog is modal, so the connection grid reloads only after it closes.
    ''' </summary>
    Private Sub connPropertyFromRow(ByVal row As Int32)
        Dim f As frmConnessioni

        Dim c As Connessione
        c = getConnFromGrid(row)
        f = New frmConnessioni(mLandadorApplication, GetNodoConnessione(c))
        f.ShowDialog(Me)
        bsConnessione.ResetBindings(False)
    End Sub

#End Region

#Region "Timer"

    ''' <summary>
    ''' Uses the configured time and date formats when settings exist, and otherwise the system long
    ''' time and short date.
    ''' </summary>
    Private Sub updateDataOra()
        If Not mLandadorApplication.Setting Is Nothing Then
            With mLandadorApplication.Setting.DateTimeFormat
                slOra.Text = Now.ToString(.Time)
                slData.Text = Now.ToString(.Date)
            End With
        Else
            slOra.Text = Now.ToLongTimeString
            slData.Text = Now.ToShortDateString
        End If

    End Sub

    ''' <summary>
    ''' Runs once per second to update the clock, the simulation label, the info panel, the byte
    ''' counts and the variable tags.
    ''' </summary>
    Private Sub Timer1Secondo_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1Secondo.Tick
        Dim c As Connessione
        Dim s As String = String.Empty

        updateDataOra()
        ' Switching the label between its text and empty on each tick makes it blink with a
        ' two-second period while simulation is checked.
        If msStrumentiSimulation.Checked Then
            If String.IsNullOrEmpty(slSimulation.Text) Then
                slSimulation.Text = "Simulation Mode"
            Else
                slSimulation.Text = String.Empty
            End If
        Else
            slSimulation.Text = String.Empty
        End If
        pnlInfo.Visible = mLandadorApplication.DriverAvviato
        For Each c In mLandadorApplication.Progetto.Connessioni
            ' Builds one "name: bytes" line per connection, each ending in CrLf.
            s = s & c.Name & ": " & c.ByteLetti & ControlChars.CrLf
        Next
        ' With no connections s is empty, and the Substring below would get a length of -2.
        If mLandadorApplication.Progetto.Connessioni.Count = 0 Then
            lblByteLetti.Text = String.Empty
        Else
            ' Drops the final CrLf, for example "A: 10␍␊B: 20␍␊" becomes "A: 10␍␊B: 20".
            lblByteLetti.Text = s.Substring(0, s.Length - 2)
        End If
        ' More than 7 connections turn on a vertical scrollbar.
        If mLandadorApplication.Progetto.Connessioni.Count > 7 Then
            lblByteLetti.ScrollBars = ScrollBars.Vertical
        Else
            lblByteLetti.ScrollBars = ScrollBars.None
        End If

        ' Called on every tick, after the labels are updated.
        mLandadorApplication.UpdateVariableTags()
    End Sub

#End Region

    ''' <summary>
    ''' Moves the splitter to keep the right pane at least MinExtra wide and the tree at least
    ''' MinSize wide. The tree check runs second, so it wins when both limits cannot be met.
    ''' </summary>
    Private Sub frm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If Me.TabControl.Width < Splitter.MinExtra Then
            Splitter.SplitPosition = Me.Width - Splitter.MinExtra
        End If
        If Me.TV.Width < Splitter.MinSize Then
            Splitter.SplitPosition = Splitter.MinSize
        End If
    End Sub

#Region "SetText"

    ' Utilizzato dal thread del Driver

    Public Sub SetText() Implements ILandadorFormMain.SetText
        ' On a thread other than the UI thread, BeginInvoke queues this same method on the UI
        ' thread and returns at once. On the UI thread it builds " description - name" and appends
        ' "*" when the project is modified. A file still called NO_NAME shows the localized
        ' untitled text.
        Dim nome, modificato As String
        Dim d As SetTextDel
        If Me.InvokeRequired Then
            d = New SetTextDel(AddressOf SetText)
            Me.BeginInvoke(d)
        Else
            If mNomeFile = NO_NAME Then
                nome = TestiCommon.SenzaNome
            Else
                nome = mNomeFile
            End If
            modificato = String.Empty
            If mLandadorApplication.Modificato Then
                modificato = "*"
            End If

            Me.Text = " {0} - {1}{2}".FormatWith(App.Descrizione, nome, modificato)

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Copies the edit and add menu items into the context menu items. update False also copies
    ''' their images and attaches the menu's Click handlers, so both menus run the same code. update
    ''' True only copies the texts again.
    ''' </summary>
    Private Sub loadMenuIcons(Optional ByVal update As Boolean = False)
        tsSep2.Visible = True
        tsModbusSlave.Visible = True
        tsMapping.Visible = True
        msAddSep1.Visible = True
        msAddModbusSlave.Visible = True
        msAddMapping.Visible = True
        ' The tree's default node image is the disconnected state, taken from the shared image
        ' list.
        TV.ImageKey = "Disconnesso"
        TV.ImageList = Me.MyImageList1.ImageList


        If update Then
            With Me
                .cmElimina.Text = .msEditElimina.Text
                .cmProprietà.Text = .msEditProprietà.Text
                .cmConnessione.Text = .msAddConnessione.Text
                .cmDispositivo.Text = .msAddDispositivo.Text
                .cmVariabile.Text = .msAddVariabile.Text
                .cmTaglia.Text = .msEditTaglia.Text
                .cmCopia.Text = .msEditCopia.Text
                .cmIncolla.Text = .msEditIncolla.Text
            End With
        Else
            With Me.cmTaglia
                .Text = Me.msEditTaglia.Text
                .Image = Me.msEditTaglia.Image
                AddHandler .Click, AddressOf msEditTaglia_Click
            End With
            With Me.cmCopia
                .Text = Me.msEditCopia.Text
                .Image = Me.msEditCopia.Image
                AddHandler .Click, AddressOf msEditCopia_Click
            End With
            With Me.cmIncolla
                .Text = Me.msEditIncolla.Text
                .Image = Me.msEditIncolla.Image
                AddHandler .Click, AddressOf msEditIncolla_Click
            End With

            With Me.cmElimina
                .Text = Me.msEditElimina.Text
                .Image = Me.msEditElimina.Image
                AddHandler .Click, AddressOf msEditElimina_Click
            End With
            With Me.cmProprietà
                .Text = Me.msEditProprietà.Text
                .Image = Me.msEditProprietà.Image
                AddHandler .Click, AddressOf msEditProprietà_Click
            End With
            With Me.cmConnessione
                .Text = Me.msAddConnessione.Text
                .Image = Me.msAddConnessione.Image
                AddHandler .Click, AddressOf msAddConnessione_Click
            End With
            With Me.cmDispositivo
                .Text = Me.msAddDispositivo.Text
                .Image = Me.msAddDispositivo.Image
                AddHandler .Click, AddressOf msAddDispositivo_Click
            End With
            With Me.cmVariabile
                .Text = Me.msAddVariabile.Text
                .Image = Me.msAddVariabile.Image
                AddHandler .Click, AddressOf msAddVariabile_Click
            End With
        End If

    End Sub

    ''' <summary>
    ''' Sets up the form once: icons, version, title, docking, taller grid headers, status image
    ''' maps, the connection type map, language and the logger key handler.
    ''' </summary>
    Private Sub init()
        With Me
            .Icon = AssemblyVersion.Icon
            .NI.Icon = .Icon
            .MyImageList1.ImageList.Images.Add("AppIcon", .Icon)
            .slVer.Text = App.VersioneFormattata
            .SetText()
            .NI.Text = App.Descrizione
            .TabControl.Dock = DockStyle.Fill
            .grdVariabili.Dock = DockStyle.Fill
            .grdDisp.Dock = DockStyle.Fill
            .grdConnessioni.Dock = DockStyle.Fill
            ' Header rows become 20% taller, for example 20 px becomes 24 px.
            Dim h As Integer = CInt(.grdVariabili.Rows(0).HeightDisplay * 1.2)
            .grdVariabili.Rows(0).HeightDisplay = h
            .grdConnessioni.Rows(0).HeightDisplay = h
            .grdDisp.Rows(0).HeightDisplay = h

            With .mImgVariableMap
                ' Each image is looked up by the StatoEnum member name, so the image list keys
                ' must match those names.
                .Add(StatoEnum.Disconnesso, Me.MyImageList1.ImageList.Images(StatoEnum.Disconnesso.ToString))
                .Add(StatoEnum.Connesso, Me.MyImageList1.ImageList.Images(StatoEnum.Connesso.ToString))
                .Add(StatoEnum.Errore, Me.MyImageList1.ImageList.Images(StatoEnum.Errore.ToString))
                .Add(StatoEnum.Indefinito, Me.MyImageList1.ImageList.Images(StatoEnum.Indefinito.ToString))
                .Add(StatoEnum.LastKnowValue, Me.MyImageList1.ImageList.Images(StatoEnum.LastKnowValue.ToString))
            End With
            ' Imposto la mappa delle immagini e faccio in modo che non mi disegna il testo.
            With .grdVariabili.Cols(grdVariabiliCols.Status)
                .ImageMap = Me.mImgVariableMap
                .ImageAndText = False
                .ImageAlign = ImageAlignEnum.CenterCenter
            End With
            With .grdDisp.Cols(0)
                .ImageMap = Me.mImgVariableMap
                .ImageAndText = False
                .ImageAlign = ImageAlignEnum.CenterCenter
            End With
            With .grdConnessioni.Cols(0)
                .ImageMap = Me.mImgVariableMap
                .ImageAndText = False
                .ImageAlign = ImageAlignEnum.CenterCenter
            End With
            ' Maps each configured connection type ID, as TipiConnessione, to its name, so the
            ' column shows names for stored IDs. A duplicate ID makes Hashtable.Add throw.
            With .grdConnessioni.Cols("TipoConnessione")
                Dim tipi As New Hashtable
                Dim c As Integer

                For c = 0 To mLandadorApplication.Config.TipoConnessione.Count - 1
                    tipi.Add(CType(mLandadorApplication.Config.TipoConnessione.Item(c).ID, TipiConnessione), mLandadorApplication.Config.TipoConnessione.Item(c).Nome)
                Next
                .DataMap = tipi
            End With
            .grdVariabili.Cols(grdVariabiliCols.Sottoscritta).Visible = False
            ' The tpStato tab is removed when the form starts.
            .TabControl.TabPages.Remove(.tpStato)
            .setLanguage(.mLandadorApplication.Setting.Language)

            ' Key presses in the logger control go to LogOutput_KeyDown.
            AddHandler .ctlLogger.Control.KeyDown, AddressOf Me.LogOutput_KeyDown
        End With

    End Sub

End Class
End Namespace
