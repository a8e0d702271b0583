Imports Landador.Modbus

Namespace ModbusUI

	''' <summary>
	''' Aggiunge, modifica ed elimina gli slave (nome, porta TCP) e le loro aree di memoria (nome,
	''' registri o coil, inizio, dimensione). Le modifiche valgono subito; con il driver avviato la
	''' finestra è in sola lettura. OK (Mapping) apre poi la finestra del mapping.
	''' </summary>
	Public Class frmMBSlave
		Inherits Form
		Implements IModbusSlaveForm

		''' <summary>
		''' Edits the project's slave list in place. A tree lists each slave with its memory areas
		''' beneath it, and selecting a node loads that object into one of two overlapping group
		''' boxes. Control values go back through applica and the two Validating handlers straight
		''' onto the selected ModbusSlave or MemoryArea; only that node's text is refreshed and the
		''' application's Modificato flag is set. Adding and deleting instead rebuild the whole tree
		''' through aggiornaTV, which reselects the changed object by reference.
		''' </summary>
		Private ReadOnly mApp As IModbusSlaveApplication
		Private ReadOnly mSlaves As ModbusSlaves
		''' <summary>
		''' True only while toFrm fills the controls. applica checks it so that the ValueChanged and
		''' SelectedIndexChanged events raised by loading are not applied as user edits and do not
		''' mark the project modified.
		''' </summary>
		Private mCaricamento As Boolean

		Private ReadOnly tv As New TreeView With {.Dock = DockStyle.Left, .Width = 220, .HideSelection = False}
		Private ReadOnly grpSlave As New GroupBox With {.Text = ModbusUIConfig.Testo("Slave", "Slave"), .Bounds = New Rectangle(8, 44, 330, 90)}
		Private ReadOnly txtSlaveNome As New TextBox With {.Bounds = New Rectangle(110, 22, 200, 22)}
		Private ReadOnly numPorta As New NumericUpDown With {.Bounds = New Rectangle(110, 54, 90, 22), .Minimum = 1, .Maximum = 65535, .Value = 502}
		''' <summary>
		''' Shares its bounds with grpSlave; toFrm shows at most one of the two at a time.
		''' </summary>
		Private ReadOnly grpArea As New GroupBox With {.Text = ModbusUIConfig.Testo("Area di memoria", "Memory area"), .Bounds = New Rectangle(8, 44, 330, 150)}
		Private ReadOnly txtAreaNome As New TextBox With {.Bounds = New Rectangle(110, 22, 200, 22)}
		Private ReadOnly cmbTipo As New ComboBox With {.Bounds = New Rectangle(110, 54, 200, 22), .DropDownStyle = ComboBoxStyle.DropDownList}
		Private ReadOnly numInizio As New NumericUpDown With {.Bounds = New Rectangle(110, 86, 90, 22), .Minimum = 1, .Maximum = 65535, .Value = 1}
		Private ReadOnly numDimensione As New NumericUpDown With {.Bounds = New Rectangle(110, 118, 90, 22), .Minimum = 1, .Maximum = 65535, .Value = 100}
		Private ReadOnly btnAddSlave As New Button With {.Text = ModbusUIConfig.Testo("Nuovo slave", "New slave"), .Bounds = New Rectangle(8, 8, 100, 26)}
		Private ReadOnly btnAddArea As New Button With {.Text = ModbusUIConfig.Testo("Nuova area", "New area"), .Bounds = New Rectangle(114, 8, 100, 26)}
		Private ReadOnly btnElimina As New Button With {.Text = ModbusUIConfig.Testo("Elimina", "Delete"), .Bounds = New Rectangle(220, 8, 100, 26)}

		Public Sub New(ByVal app As IModbusSlaveApplication)
			mApp = app
			mSlaves = app.Project.Slaves
			app.MainForm = Me
			Text = "Modbus slave"
			' The help topic path, which the help button reads back from Tag.
			Tag = "MBS\ModbusSlave.htm"
			If app.Icon IsNot Nothing Then Icon = app.Icon
			ShowInTaskbar = False
			MinimizeBox = False
			StartPosition = FormStartPosition.CenterParent
			ClientSize = New Size(590, 320)
			MinimumSize = New Size(560, 300)

			grpSlave.Controls.AddRange(New Control() {etichetta(ModbusUIConfig.Testo("Nome", "Name"), 26), txtSlaveNome,
													 etichetta(ModbusUIConfig.Testo("Porta TCP", "TCP port"), 58), numPorta})
			cmbTipo.Items.AddRange(New Object() {ModbusUIConfig.Testo("Registri", "Registers"), "Coil"})
			grpArea.Controls.AddRange(New Control() {etichetta(ModbusUIConfig.Testo("Nome", "Name"), 26), txtAreaNome,
													etichetta(ModbusUIConfig.Testo("Tipo", "Type"), 58), cmbTipo,
													etichetta(ModbusUIConfig.Testo("Inizio", "Start"), 90), numInizio,
													etichetta(ModbusUIConfig.Testo("Dimensione", "Size"), 122), numDimensione})
			Dim pnlDestra As New Panel With {.Dock = DockStyle.Fill}
			pnlDestra.Controls.AddRange(New Control() {btnAddSlave, btnAddArea, btnElimina, grpSlave, grpArea})

			' The width is set so that the Right-anchored buttons below are placed against the
			' 590-pixel client width before docking resizes the panel. From the right, help sits
			' at 542, Chiudi at 446 and Mapping at 350, and the anchors keep them there on resize.
			Dim pnlGiu As New Panel With {.Dock = DockStyle.Bottom, .Height = 40, .Width = ClientSize.Width}
			Dim btnMapping As New Button With {.Text = "Mapping", .DialogResult = DialogResult.OK, .Size = New Size(90, 26), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
			Dim btnChiudi As New Button With {.Text = ModbusUIConfig.Testo("Chiudi", "Close"), .DialogResult = DialogResult.Cancel, .Size = New Size(90, 26), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
			Dim btnHelp As New Button With {.Text = "?", .Size = New Size(40, 26), .Anchor = AnchorStyles.Top Or AnchorStyles.Right, .Enabled = app.HTMLHelp IsNot Nothing}
			btnHelp.Location = New Point(ClientSize.Width - 48, 7)
			btnChiudi.Location = New Point(btnHelp.Left - 96, 7)
			btnMapping.Location = New Point(btnChiudi.Left - 96, 7)
			pnlGiu.Controls.AddRange(New Control() {btnMapping, btnChiudi, btnHelp})
			CancelButton = btnChiudi

			' The add order matters for docking: WinForms lays out docked controls from the last
			' added to the first. So pnlGiu takes the bottom strip first, then tv the left edge,
			' the splitter to its right, and pnlDestra fills what remains.
			Controls.Add(pnlDestra)
			Controls.Add(New Splitter With {.Dock = DockStyle.Left})
			Controls.Add(tv)
			Controls.Add(pnlGiu)

			' AfterSelect reloads the controls for every new selection, including the ones made by
			' aggiornaTV.
			AddHandler tv.AfterSelect, Sub() toFrm()
			' Names are committed on Validating, when focus leaves the box, not on every
			' keystroke, so a half-typed name is never checked for duplicates.
			AddHandler txtSlaveNome.Validating, AddressOf nomeSlave_Validating
			AddHandler txtAreaNome.Validating, AddressOf nomeArea_Validating
			AddHandler numPorta.ValueChanged, Sub() applica()
			AddHandler cmbTipo.SelectedIndexChanged, Sub() applica()
			AddHandler numInizio.ValueChanged, Sub() applica()
			AddHandler numDimensione.ValueChanged, Sub() applica()
			AddHandler btnAddSlave.Click, AddressOf aggiungiSlave
			AddHandler btnAddArea.Click, AddressOf aggiungiArea
			AddHandler btnElimina.Click, AddressOf elimina
			AddHandler btnHelp.Click, Sub() mApp.HTMLHelp.VisualizzaTopic(Tag.ToString, Me)

			' With the driver running the editing controls stay disabled. toFrm repeats the check
			' because it re-enables the add-area and delete buttons on each selection.
			Dim modificabile As Boolean = Not app.DriverAvviato
			For Each c As Control In New Control() {btnAddSlave, btnAddArea, btnElimina, grpSlave, grpArea}
				c.Enabled = modificabile
			Next
			' Selects the first slave, if any, and loads it.
			aggiornaTV(Nothing)
		End Sub

		Private Shared Function etichetta(ByVal testo As String, ByVal y As Integer) As Label
			Return New Label With {.Text = testo, .Location = New Point(10, y), .AutoSize = True}
		End Function

		Public Property Impostazioni As ImpostazioniFinestraMBSlave
			Get
				' When the window is maximized or minimized, RestoreBounds gives the normal
				' rectangle, so the saved size is the one to restore to.
				Dim b = If(WindowState = FormWindowState.Normal, Bounds, RestoreBounds)
				Return New ImpostazioniFinestraMBSlave With {.Left = b.Left, .Top = b.Top, .Width = b.Width, .Height = b.Height,
					.WindowState = WindowState, .PosSplitter = tv.Width}
			End Get
			Set(ByVal value As ImpostazioniFinestraMBSlave)
				' Nothing or a zero width means there is no saved placement, and the form keeps
				' its CenterParent start.
				If value Is Nothing OrElse value.Width <= 0 Then Return
				StartPosition = FormStartPosition.Manual
				SetBounds(value.Left, value.Top, value.Width, value.Height)
				' A saved minimized state opens as Normal, so the window never starts minimized.
				WindowState = If(value.WindowState = FormWindowState.Minimized, FormWindowState.Normal, value.WindowState)
				' The splitter position is the tree width, since the splitter sits right against
				' the left-docked tree.
				If value.PosSplitter > 0 Then tv.Width = value.PosSplitter
			End Set
		End Property

		Private Function slaveSelezionato() As ModbusSlave
			If tv.SelectedNode Is Nothing Then Return Nothing
			' An area node's owning slave comes from its parent node, so this returns the slave
			' for both kinds of selection and Nothing only when nothing is selected.
			If TypeOf tv.SelectedNode.Tag Is MemoryArea Then Return DirectCast(tv.SelectedNode.Parent.Tag, ModbusSlave)
			Return DirectCast(tv.SelectedNode.Tag, ModbusSlave)
		End Function

		Private Function areaSelezionata() As MemoryArea
			If tv.SelectedNode Is Nothing Then Return Nothing
			Return TryCast(tv.SelectedNode.Tag, MemoryArea)
		End Function

		Private Shared Function testoArea(ByVal a As MemoryArea) As String
			' Shows the inclusive address range: Start 1 and Size 100 give "Area1 (reg 1-100)".
			Return String.Format("{0} ({1} {2}-{3})", a.Name, If(a.IsRegisterArea, "reg", "coil"), a.Start, a.Start + a.Size - 1)
		End Function

		Private Shared Function testoSlave(ByVal s As ModbusSlave) As String
			Return String.Format("{0} (:{1})", s.Name, s.Port)
		End Function

		''' <summary>Ricostruisce l'albero e seleziona sel (uno slave o un'area).</summary>
		Private Sub aggiornaTV(ByVal sel As Object)
			tv.BeginUpdate()
			tv.Nodes.Clear()
			Dim nodoSel As TreeNode = Nothing
			For Each s In mSlaves
				Dim ns = tv.Nodes.Add(testoSlave(s))
				ns.Tag = s
				' Matching is by reference, so sel must be the very object held in mSlaves or in
				' its areas; otherwise the first slave is selected.
				If s Is sel Then nodoSel = ns
				For Each a In s.MemoryAreas
					Dim na = ns.Nodes.Add(testoArea(a))
					na.Tag = a
					If a Is sel Then nodoSel = na
				Next
			Next
			tv.ExpandAll()
			tv.EndUpdate()
			If nodoSel Is Nothing AndAlso tv.Nodes.Count > 0 Then nodoSel = tv.Nodes(0)
			tv.SelectedNode = nodoSel
			' When the tree is empty, nodoSel stays Nothing and no AfterSelect fires, so this call
			' is what hides both group boxes and disables the buttons.
			toFrm()
		End Sub

		Private Sub toFrm()
			mCaricamento = True
			Dim a = areaSelezionata()
			Dim s = slaveSelezionato()
			' An area selection also yields its slave, so the slave box shows only when no area is
			' selected.
			grpSlave.Visible = s IsNot Nothing AndAlso a Is Nothing
			grpArea.Visible = a IsNot Nothing
			btnAddArea.Enabled = s IsNot Nothing AndAlso Not mApp.DriverAvviato
			btnElimina.Enabled = s IsNot Nothing AndAlso Not mApp.DriverAvviato
			If a IsNot Nothing Then
				txtAreaNome.Text = a.Name
				cmbTipo.SelectedIndex = If(a.IsRegisterArea, 0, 1)
				numInizio.Value = a.Start
				' Values are clamped into the NumericUpDown range, which throws on a Value outside
				' Minimum..Maximum. A stored port of 0 shows as 1 but is not written back, because
				' applica is suppressed while loading.
				numDimensione.Value = Math.Max(1, Math.Min(a.Size, 65535))
			ElseIf s IsNot Nothing Then
				txtSlaveNome.Text = s.Name
				numPorta.Value = Math.Max(1, Math.Min(s.Port, 65535))
			End If
			mCaricamento = False
		End Sub

		''' <summary>Porta, tipo, inizio e dimensione passano subito all'oggetto selezionato.</summary>
		Private Sub applica()
			If mCaricamento Then Return
			Dim a = areaSelezionata()
			If a IsNot Nothing Then
				' Index 0 is Registri and index 1 is Coil, in the order the constructor adds them.
				a.IsRegisterArea = cmbTipo.SelectedIndex = 0
				a.Start = CUShort(numInizio.Value)
				a.Size = CInt(numDimensione.Value)
				' Only the selected node's text changes; the tree is not rebuilt, so selection and
				' focus stay put.
				tv.SelectedNode.Text = testoArea(a)
			Else
				Dim s = slaveSelezionato()
				If s Is Nothing Then Return
				s.Port = CInt(numPorta.Value)
				tv.SelectedNode.Text = testoSlave(s)
			End If
			mApp.Modificato = True
		End Sub

		''' <summary>Il nome non può essere vuoto né ripetuto tra gli slave.</summary>
		Private Sub nomeSlave_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
			Dim s = slaveSelezionato()
			Dim nome = txtSlaveNome.Text.Trim()
			' An unchanged name, after trimming, returns before the lookup, so a slave is never
			' reported as a duplicate of itself.
			If s Is Nothing OrElse nome = s.Name Then Return
			' An empty or taken name is refused by restoring the current one rather than by
			' setting e.Cancel, so focus is still free to leave the box.
			If nome.Length = 0 OrElse mSlaves(nome) IsNot Nothing Then
				txtSlaveNome.Text = s.Name
				Return
			End If
			s.Name = nome
			tv.SelectedNode.Text = testoSlave(s)
			mApp.Modificato = True
		End Sub

		''' <summary>Il nome non può essere vuoto né ripetuto tra le aree dello slave.</summary>
		Private Sub nomeArea_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
			Dim a = areaSelezionata()
			Dim nome = txtAreaNome.Text.Trim()
			If a Is Nothing OrElse nome = a.Name Then Return
			' Uniqueness is checked only among the areas of the same slave, so two slaves may each
			' have an Area1.
			If nome.Length = 0 OrElse a.Slave.MemoryAreas(nome) IsNot Nothing Then
				txtAreaNome.Text = a.Name
				Return
			End If
			a.Name = nome
			tv.SelectedNode.Text = testoArea(a)
			mApp.Modificato = True
		End Sub

		Private Sub aggiungiSlave(ByVal sender As Object, ByVal e As EventArgs)
			' The port is one past the highest in use, at least 502 and capped at 65535: with
			' slaves on 502 and 510 the new one gets 511. The name is the first free SlaveN, so
			' with Slave1 and Slave3 present it is Slave2.
			Dim n As Integer = 1
			Dim porta As Integer = 502
			For Each x In mSlaves
				porta = Math.Max(porta, x.Port + 1)
			Next
			Do While mSlaves("Slave" & n) IsNot Nothing
				n += 1
			Loop
			Dim s As New ModbusSlave With {.Name = "Slave" & n, .Port = Math.Min(porta, 65535)}
			mSlaves.Add(s)
			mApp.Modificato = True
			aggiornaTV(s)
		End Sub

		''' <summary>La nuova area comincia dopo l'ultima dello stesso tipo.</summary>
		Private Sub aggiungiArea(ByVal sender As Object, ByVal e As EventArgs)
			Dim s = slaveSelezionato()
			If s Is Nothing Then Return
			Dim n As Integer = 1
			Dim inizio As Integer = 1
			' Only register areas move the start, since the new area is always a register area. A
			' register area at Start 1 and Size 100 puts the next one at 101, whatever coil areas
			' exist.
			For Each x In s.MemoryAreas
				If x.IsRegisterArea Then inizio = Math.Max(inizio, x.Start + x.Size)
			Next
			Do While s.MemoryAreas("Area" & n) IsNot Nothing
				n += 1
			Loop
			Dim a As New MemoryArea With {.Name = "Area" & n, .IsRegisterArea = True, .Start = CUShort(Math.Min(inizio, 65535)), .Size = 100}
			s.MemoryAreas.Add(a)
			mApp.Modificato = True
			aggiornaTV(a)
		End Sub

		''' <summary>Toglie lo slave o l'area selezionati; i loro mapping cadono al prossimo caricamento.</summary>
		Private Sub elimina(ByVal sender As Object, ByVal e As EventArgs)
			Dim a = areaSelezionata()
			Dim s = slaveSelezionato()
			' With an area selected, s is its owning slave, so s is Nothing only when the tree has
			' no selection.
			If s Is Nothing Then Return
			Dim nome As String = If(a IsNot Nothing, a.Name, s.Name)
			If MessageBox.Show(Me, ModbusUIConfig.Testo("Eliminare ", "Delete ") & nome & "?", Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
			If a IsNot Nothing Then
				s.MemoryAreas.Remove(a)
				' After deleting an area its slave is selected; after deleting a slave, aggiornaTV
				' falls back to the first one.
				aggiornaTV(s)
			Else
				mSlaves.Remove(s)
				aggiornaTV(Nothing)
			End If
			mApp.Modificato = True
		End Sub

	End Class

End Namespace
