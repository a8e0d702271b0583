Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Landador.Driver
Imports Landador.Finestre

''' <summary>
''' A project edited from the main window through its dialogs (frmConnessioni,
''' frmDispositivi, frmVariabili), saved, reopened from the recent-files list; the Edit menu; the
''' values export; the log pane and its hidden toggles.
''' </summary>
<Collection("App")>
Public Class ProjectTests

	Private Shared Function Nav(ByVal f As Form) As Landador.Controlli.NavigationBar
		' Searches child controls at every depth for the first NavigationBar, which holds the
		' dialogs' OK and Apply buttons.
		Return f.Controls.Find("NavigationBar", True).OfType(Of Landador.Controlli.NavigationBar).First()
	End Function

	''' <summary>A private member of the main window, called as its menu handler would.</summary>
	Private Shared Function CallMain(ByVal form As frmMain, ByVal name As String, ByVal ParamArray args As Object()) As Object
		' Takes the first non-public instance method with this name and argument count; Invoke
		' returns that method's result, or Nothing for a Sub.
		Dim m = GetType(frmMain).GetMethods(BindingFlags.NonPublic Or BindingFlags.Instance).First(Function(x) x.Name = name AndAlso x.GetParameters().Length = args.Length)
		Return m.Invoke(form, args)
	End Function

	Private Shared Function OpenMain(ByVal app As Landador.LandadorApplication) As frmMain
		' Each test starts from an empty, unmodified project.
		app.Progetto = New Project()
		app.Modificato = False
		Return TestHost.ShowMain(app)
	End Function

	Private Shared Sub CloseMain(ByVal app As Landador.LandadorApplication, ByVal form As frmMain)
		' The flag is cleared before Close so the window sees no unsaved changes, and the project
		' is replaced so the next test starts empty.
		app.Modificato = False
		form.Close()
		form.Dispose()
		app.Progetto = New Project()
	End Sub

	''' <summary>Add > Connection: the dialog filled in and OK clicked.</summary>
	Private Shared Sub AddConnection(ByVal app As Landador.LandadorApplication, ByVal form As frmMain, ByVal name As String, ByVal tipo As TipiConnessione, ByVal port As Integer)
		Using f As New frmConnessioni(app)
			' The dialog is shown with the main window as owner; DoEvents lets it finish loading
			' before its fields are set, and OK commits them.
			f.Show(form)
			Application.DoEvents()
			f.txtNome.Text = name
			f.cmbTipoConnessione.SelectedValue = tipo
			' A COM connection takes only the port number, while the TCP types take a host and a
			' port.
			If tipo = TipiConnessione.ConnCOM Then
				f.cmbPortaCOM.Text = port.ToString
			Else
				f.txtRemoteHost.Text = "127.0.0.1"
				f.txtRemotePort.Value = port
			End If
			Nav(f).btnOK.PerformClick()
		End Using
	End Sub

	Private Shared Function AddDevice(ByVal app As Landador.LandadorApplication, ByVal form As frmMain, ByVal conn As NodoConnessione, ByVal name As String, ByVal dlms As Boolean, Optional ByVal telephone As String = Nothing) As NodoDispositivo
		Using f As New frmDispositivi(app, conn)
			f.Show(form)
			Application.DoEvents()
			f.txtNome.Text = name
			' Index 1 is DLMS and 0 is IEC; a telephone number turns the modem on for the device.
			f.cmbProtocol.SelectedIndex = If(dlms, 1, 0)
			If telephone IsNot Nothing Then
				f.chkModemEnabled.Checked = True
				f.txtModemTelephon.Text = telephone
			End If
			Nav(f).btnOK.PerformClick()
		End Using
		' After OK the device exists in the connection, so it is looked up by name and its tree
		' node is returned.
		Return form.GetNodoDispositivo(conn.Connessione.GetDispositivo(name))
	End Function

	Private Shared Sub AddVariable(ByVal app As Landador.LandadorApplication, ByVal form As frmMain, ByVal disp As NodoDispositivo, ByVal name As String, ByVal address As String)
		Using f As New frmVariabili(app, disp)
			f.Show(form)
			Application.DoEvents()
			f.txtNome.Text = name
			If disp.Dispositivo.IsProtocolIEC Then
				f.txtIndirizzo.Text = address
			Else
				' A DLMS address must have six dot-separated numbers, which fill
				' txtLogicalNameDec0 to 5; the variable is then a Register, attribute 2,
				' Unsigned32.
				Dim obis = address.Split("."c)
				For i = 0 To 5
					CType(f.gbLogicalName.Controls("txtLogicalNameDec" & i), NumericUpDown).Value = CDec(obis(i))
				Next
				f.cmbClassID.SelectedValue = CosemIC.ClassID.Register
				f.cmbAttributeID.SelectedValue = 2
				f.cmbVarDataType.SelectedValue = ProtocolDataType.TypeUnsigned32
			End If
			Nav(f).btnOK.PerformClick()
		End Using
	End Sub

	''' <summary>A device's DLMS options open only once it exists, with its values, and keep what is changed.</summary>
	<Fact>
	Public Sub DlmsOptionsOpenOnlyForACreatedDevice()
		Dim app = TestHost.App()
		Dim form = OpenMain(app)
		Try
			AddConnection(app, form, "Wrapper1", TipiConnessione.WrapperTCP, 4061)
			Dim conn = form.GetNodoConnessione(app.Progetto.GetConnessione("Wrapper1"))
			Using f As New frmDispositivi(app, conn)
				f.Show(form)
				Application.DoEvents()
				f.cmbProtocol.SelectedIndex = 1
				' Even with DLMS chosen, the options button stays disabled while the device is
				' still being created.
				Assert.False(f.btnOpzioniDLMS.Enabled)
			End Using
			Dim meter = AddDevice(app, form, conn, "Meter1", True)
			meter.Dispositivo.MaxPduSize = 512
			Dim shown As Decimal
			' PerformClick on the options button returns only after the options dialog closes. So
			' a Forms timer, ticking inside that dialog's message loop, finds it in OpenForms,
			' records the value shown, sets 256 and presses its OK.
			Using f As New frmDispositivi(app, conn, meter), poll As New Timer With {.Interval = 100}
				f.Show(form)
				Application.DoEvents()
				AddHandler poll.Tick, Sub()
										  Dim o = Application.OpenForms.OfType(Of frmOpzioniDlms).FirstOrDefault
										  If o Is Nothing OrElse Not o.Visible Then Return
										  ' The timer is stopped first so later ticks do nothing
										  ' while OK closes the dialog.
										  poll.Stop()
										  shown = o.txtMaxPduSize.Value
										  o.txtMaxPduSize.Value = 256
										  Nav(o).btnOK.PerformClick()
									  End Sub
				poll.Start()
				f.btnOpzioniDLMS.PerformClick()
				Nav(f).btnOK.PerformClick()
			End Using
			' 512 shows the dialog opened with the device's value, and 256 shows that both OKs
			' kept the change.
			Assert.Equal(512D, shown)
			Assert.Equal(256US, meter.Dispositivo.MaxPduSize)
		Finally
			CloseMain(app, form)
		End Try
	End Sub

	''' <summary>Two connections with their meters and variables, built in the dialogs, saved and reopened.</summary>
	Private Shared Sub BuildProject(ByVal app As Landador.LandadorApplication, ByVal form As frmMain)
		' The order matters: devices are added under connections found by name, and variables
		' under the device nodes returned.
		AddConnection(app, form, "Wrapper1", TipiConnessione.WrapperTCP, 4061)
		AddConnection(app, form, "Com1", TipiConnessione.ConnCOM, 3)
		Dim meter = AddDevice(app, form, form.GetNodoConnessione(app.Progetto.GetConnessione("Wrapper1")), "Meter1", True)
		Dim iec = AddDevice(app, form, form.GetNodoConnessione(app.Progetto.GetConnessione("Com1")), "Iec1", False, "0123456")
		AddVariable(app, form, meter, "Energy", "1.0.1.8.0.255")
		AddVariable(app, form, iec, "E1", "1.8.0")
	End Sub

	<Fact>
	Public Sub ProjectBuiltInTheDialogsIsSavedAndReopenedFromTheRecentList()
		Dim app = TestHost.App()
		Dim form = OpenMain(app)
		Dim file = Path.Combine(Path.GetTempPath(), "landador-" & Guid.NewGuid.ToString("N") & ".mosX")
		Try
			BuildProject(app, form)
			' frmVariabili's Duplicate on the meter's variable.
			Dim meter = form.GetNodoDispositivo(app.Progetto.GetConnessione("Wrapper1").GetDispositivo("Meter1"))
			Using f As New frmVariabili(app, meter, meter.Dispositivo.Variabili(0))
				f.Show(form)
				Application.DoEvents()
				' Duplicate and then OK adds a copy named with the suffix _1.
				f.btnDuplica.PerformClick()
				Nav(f).btnOK.PerformClick()
			End Using
			Assert.Equal({"Energy", "Energy_1"}, meter.Dispositivo.Variabili.Select(Function(x) x.Name).ToArray())
			Assert.True(app.Modificato)
			' Mode A checked on the IEC meter stays when its dialog is opened again and another field changed.
			Dim com1 = form.GetNodoConnessione(app.Progetto.GetConnessione("Com1"))
			' The first pass checks Mode A and the second changes only the description; the ModeA
			' assertion after reload shows the second OK did not reset it.
			For Each first In {True, False}
				Using f As New frmDispositivi(app, com1, form.GetNodoDispositivo(com1.Connessione.GetDispositivo("Iec1")))
					f.Show(form)
					Application.DoEvents()
					If first Then f.chkModeA.Checked = True Else f.txtDescrizione.Text = "Iec meter"
					Nav(f).btnOK.PerformClick()
				End Using
			Next

			' Save As (the path the dialog returns), then New, then the first recent file.
			Assert.True(CBool(CallMain(form, "fileSalva", file)))
			Assert.False(app.Modificato)
			form.msFileNuovo.PerformClick()
			Assert.Equal(0, app.Progetto.Connessioni.Count)
			Assert.Equal(0, form.TV.Nodes.Count)
			' The first entry of the recent-files list is the file just saved.
			form.msFileProgettiRecenti.DropDownItems(0).PerformClick()

			Dim p = app.Progetto
			Assert.Equal(file, p.File)
			' The tree shows the connections in the order they were built.
			Assert.Equal({"Wrapper1", "Com1"}, form.TV.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
			Dim w = p.GetConnessione("Wrapper1")
			Assert.Equal(TipiConnessione.WrapperTCP, w.TipoConnessione)
			Assert.Equal("127.0.0.1", w.HostRemoto)
			Assert.Equal(4061, w.PortaRemota)
			Dim c = p.GetConnessione("Com1")
			Assert.Equal(TipiConnessione.ConnCOM, c.TipoConnessione)
			Assert.Equal(3, c.PortaCOM)
			Dim d = w.GetDispositivo("Meter1")
			Assert.Equal(ProtocolType.DLMS, d.ProtocolType)
			' The test never sets WatchTime, so 30 comes from creating the device through the
			' dialog.
			Assert.Equal(30, d.WatchTime)
			Dim v = d.GetVariabile("Energy")
			' String.Join over the bytes prints each one as a decimal number, giving back the
			' dotted form that was entered.
			Assert.Equal("1.0.1.8.0.255", String.Join(".", v.Element.LogicalName.Value))
			Assert.Equal(CosemIC.ClassID.Register, CType(v.Element.ClassID, CosemIC.ClassID))
			Assert.Equal(ProtocolDataType.TypeUnsigned32, v.Datatype)
			Assert.NotNull(d.GetVariabile("Energy_1"))
			Dim i = c.GetDispositivo("Iec1")
			Assert.Equal(ProtocolType.IEC, i.ProtocolType)
			Assert.True(i.ModemEnabled)
			Assert.True(i.ModeA)
			Assert.Equal("0123456", i.ModemTelephon)
			Assert.Equal("1.8.0", i.GetVariabile("E1").Indirizzo)
			' The log pane tells of the load.
			form.ShowLogger()
			Application.DoEvents()
			Assert.Contains(form.ctlLogger.Control.Items.Cast(Of ListViewItem), Function(it) it.SubItems.Cast(Of ListViewItem.ListViewSubItem).Any(Function(s) s.Text.Contains(file)))

			' Save writes over the same file.
			IO.File.Delete(file)
			app.Modificato = True
			form.msFileSalva.PerformClick()
			Assert.False(app.Modificato)
			Assert.Equal(2, Project.Restore(file).Connessioni.Count)
		Finally
			CloseMain(app, form)
			' File.Delete does not throw on a missing file, so this also runs when saving never
			' happened.
			IO.File.Delete(file)
		End Try
	End Sub

	<Fact>
	Public Sub ConnectionDialogRefusesAnEmptyOrDuplicateName()
		Dim app = TestHost.App()
		Dim form = OpenMain(app)
		Try
			AddConnection(app, form, "Wrapper1", TipiConnessione.WrapperTCP, 4061)
			Using f As New frmConnessioni(app)
				f.Show(form)
				Application.DoEvents()
				f.txtNome.Text = "x"
				' Going through x makes the text really change to empty, so the box's change
				' handling runs; setting an already empty box to empty would raise nothing.
				f.txtNome.Text = ""
				Assert.False(f.txtNome.IsValid)
				' The dialog's ErrorProvider is a private field read by reflection; it must show
				' the box's own message, and that message must not be empty.
				Dim ep = CType(GetType(frmConnessioni).GetField("mEP", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), ErrorProvider)
				Assert.Equal(f.txtNome.GetErrorMessage(), ep.GetError(f.txtNome))
				Assert.NotEqual("", ep.GetError(f.txtNome))
				Assert.False(Nav(f).btnApply.Enabled)
				' A duplicate name passes the box's own check, but the dialog still keeps Apply
				' disabled and OK adds nothing, so one connection remains.
				f.txtNome.Text = "Wrapper1"
				Assert.True(f.txtNome.IsValid)
				Assert.False(Nav(f).btnApply.Enabled)
				Nav(f).btnOK.PerformClick()
			End Using
			Assert.Equal(1, app.Progetto.Connessioni.Count)
		Finally
			CloseMain(app, form)
		End Try
	End Sub

	<Fact>
	Public Sub PasteGivesUniqueNamesAndDeleteFromTheGridRemovesTheConnections()
		Dim app = TestHost.App()
		Dim form = OpenMain(app)
		Try
			BuildProject(app, form)
			' Copy the connection from the tree, paste twice.
			form.TV.Focus()
			form.TV.SelectedNode = form.GetNodoConnessione(app.Progetto.GetConnessione("Wrapper1"))
			form.msEditCopia.PerformClick()
			form.msEditIncolla.PerformClick()
			form.msEditIncolla.PerformClick()
			' Each paste appends a copy whose number is raised past the names already taken, first
			' Wrapper2 and then Wrapper3, each with its meter.
			Assert.Equal({"Wrapper1", "Com1", "Wrapper2", "Wrapper3"}, app.Progetto.Connessioni.Select(Function(c) c.Name).ToArray())
			Assert.Equal("Meter1", app.Progetto.GetConnessione("Wrapper3").Dispositivi(0).Name)

			' The meter copied in the tree and pasted onto its own connection.
			Dim meter = form.GetNodoDispositivo(app.Progetto.GetConnessione("Wrapper1").GetDispositivo("Meter1"))
			form.TV.SelectedNode = meter
			form.msEditCopia.PerformClick()
			' Pasting a device onto its own connection names it Meter2, copies its variables and
			' adds a tree node.
			form.msEditIncolla.PerformClick()
			Assert.Equal({"Meter1", "Meter2"}, app.Progetto.GetConnessione("Wrapper1").Dispositivi.Select(Function(d) d.Name).ToArray())
			Assert.Equal(2, form.GetNodoConnessione(app.Progetto.GetConnessione("Wrapper1")).Nodes.Count)
			Assert.Equal("Energy", app.Progetto.GetConnessione("Wrapper1").GetDispositivo("Meter2").Variabili(0).Name)

			' Both meters copied from the devices grid of the selected connection, pasted, then deleted there.
			form.TV.SelectedNode = form.GetNodoConnessione(app.Progetto.GetConnessione("Wrapper1"))
			form.TabControl.SelectedTab = form.tpDispositivi
			form.grdDisp.Focus()
			' Rows 1 and 2 are the two meters, selected from column 0 down to row 2; pasting
			' appends Meter3 and Meter4.
			form.grdDisp.Select(1, 0)
			form.grdDisp.RowSel = 2
			form.msEditCopia.PerformClick()
			form.msEditIncolla.PerformClick()
			Assert.Equal({"Meter1", "Meter2", "Meter3", "Meter4"}, app.Progetto.GetConnessione("Wrapper1").Dispositivi.Select(Function(d) d.Name).ToArray())
			form.TabControl.SelectedTab = form.tpDispositivi
			form.grdDisp.Focus()
			' Rows 3 and 4 hold the pasted copies, and Delete removes both.
			form.grdDisp.Select(3, 0)
			form.grdDisp.RowSel = 4
			form.msEditElimina.PerformClick()
			Assert.Equal({"Meter1", "Meter2"}, app.Progetto.GetConnessione("Wrapper1").Dispositivi.Select(Function(d) d.Name).ToArray())

			' Delete the last two rows of the connections grid.
			form.ActiveControl = form.grdConnessioni
			form.grdConnessioni.Select(3, 2)
			form.grdConnessioni.RowSel = 4
			form.msEditElimina.PerformClick()
			Assert.Equal({"Wrapper1", "Com1"}, app.Progetto.Connessioni.Select(Function(c) c.Name).ToArray())
			Assert.Equal(2, form.TV.Nodes.Count)
		Finally
			CloseMain(app, form)
		End Try
	End Sub

	<Fact>
	Public Sub ExportHasTheHeaderAndOneRowPerVariable()
		Dim app = TestHost.App()
		Dim form = OpenMain(app)
		Try
			BuildProject(app, form)
			' getExportStr is private and reached by reflection; empty entries are dropped, so a
			' trailing line break adds no row.
			Dim lines = CStr(CallMain(form, "getExportStr")).Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
			Assert.Equal("Connection;Meter;Variable;Value;Timestamp;Indirizzo;Description", lines(0))
			' There is a header plus one row for each of the two variables BuildProject makes; the
			' IEC row carries its address 1.8.0 in the Indirizzo column.
			Assert.Equal(3, lines.Length)
			Assert.StartsWith("Wrapper1;Meter1;Energy;", lines(1))
			Assert.StartsWith("Com1;Iec1;E1;", lines(2))
			Assert.Contains(";1.8.0;", lines(2))
		Finally
			CloseMain(app, form)
		End Try
	End Sub

	<Fact>
	Public Sub LogPaneShowsTheConnectionErrorAndTheHiddenToggles()
		Dim app = TestHost.App()
		Dim form = OpenMain(app)
		form.ShowLogger()
		Dim imp = app.Logger.Impostazioni
		' Trace is turned on for this test, and the previous settings are restored in Finally.
		app.Logger.Impostazioni = New Landador.McLog.ImpostazioniLog With {.Trace = True}
		Dim log = form.ctlLogger.Control
		Dim lines = Function() log.Items.Cast(Of ListViewItem).Select(Function(it) String.Join(" ", it.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).ToList()
		Try
			' Ctrl+T three times in the log shows the decode button; Ctrl+D three times switches the decoding.
			Dim press = Sub(k As Keys)
							' OnKeyDown is protected in Control, so it is reached by reflection
							' and called on the log list directly.
							Dim m = GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance)
							For n = 1 To 3
								m.Invoke(log, {New KeyEventArgs(Keys.Control Or k)})
							Next
						End Sub
			Dim decode = app.DecodeProtocolApplication
			press(Keys.T)
			Assert.True(form.tsDecode.Visible)
			press(Keys.D)
			Assert.Equal(Not decode, app.DecodeProtocolApplication)
			Assert.Equal(Not decode, app.DecodeProtocolHdlc)
			' A second round of each key switches decoding back and hides the button, leaving the
			' application as it was.
			press(Keys.D)
			press(Keys.T)
			Assert.False(form.tsDecode.Visible)
			' The log keeps the lines from the first rounds: Test Debug: True, and the switched
			' decode value.
			Assert.Contains(lines(), Function(l) l.Contains("Test Debug: True"))
			Assert.Contains(lines(), Function(l) l.Contains("Decode Protocol Log: " & (Not decode).ToString))

			' Start with a connection nobody answers: the log tells of the start and of the error.
			AddConnection(app, form, "Nobody", TipiConnessione.WrapperTCP, TestHost.FreePort())
			Dim nobody = AddDevice(app, form, form.GetNodoConnessione(app.Progetto.GetConnessione("Nobody")), "Meter1", True)
			AddVariable(app, form, nobody, "Energy", "1.0.1.8.0.255")
			' Only the lines added after this count are checked.
			Dim before = lines().Count
			form.msStrumentiSimulation.Checked = False
			form.msStart.PerformClick()
			Dim sw = Stopwatch.StartNew()
			' Pumps messages for up to 20 seconds, until an Errore line appears after the start.
			Do While sw.ElapsedMilliseconds < 20000 AndAlso Not lines().Skip(before).Any(Function(l) l.Contains("Errore"))
				Application.DoEvents()
				Threading.Thread.Sleep(50)
			Loop
			form.msStop.PerformClick()
			Dim after = lines().Skip(before).ToList()
			' The new lines must include an Info line with the start text, an error line, and a
			' line naming both the connection and the meter.
			Assert.Contains(after, Function(l) l.Contains("Info") AndAlso l.Contains(Landador.Risorse.TestiCommon.strOPCServer2))
			Assert.Contains(after, Function(l) l.Contains("Errore"))
			Assert.Contains(after, Function(l) l.Contains("Nobody") AndAlso l.Contains("Meter1"))
		Finally
			' Puts back the logger settings saved at the start, even when the test fails.
			app.Logger.Impostazioni = imp
			CloseMain(app, form)
		End Try
	End Sub

End Class
