Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Windows.Forms
Imports Landador.Driver
Imports Landador.Finestre

''' <summary>
''' The start, options, help and licence, and simulation: the main window as My.MyApp
''' builds it after Init, driven through its menus.
''' </summary>
<Collection("App")>
Public Class AppTests

	<Fact>
	Public Sub MainWindowOpensWithANewProject()
		FromAFirstStart(
			Sub(app)
				Using form = TestHost.ShowMain(app)
					Assert.Equal(Landador.modMain.NO_NAME, app.Progetto.File)
					Assert.Equal(0, app.Progetto.Connessioni.Count)
					Assert.True(form.MainMenuStrip IsNot Nothing OrElse form.Controls.OfType(Of MenuStrip).Any)
					Assert.False(app.License.LicenzaOK())
					form.Close()
				End Using
			End Sub)
	End Sub

	''' <summary>
	''' Runs a body from a first start with no settings file (Init as My.MyApp does), then puts the
	''' settings file back as it was and starts again from it.
	''' </summary>
	Private Shared Sub FromAFirstStart(ByVal body As Action(Of Landador.LandadorApplication))
		Dim app = TestHost.App()
		Dim file = app.FileImpostazioni
		Dim kept = If(IO.File.Exists(file), IO.File.ReadAllBytes(file), Nothing)
		Try
			IO.File.Delete(file)
			Restart(app)
			body(app)
		Finally
			If kept Is Nothing Then IO.File.Delete(file) Else IO.File.WriteAllBytes(file, kept)
			Restart(app)
		End Try
	End Sub

	''' <summary>
	''' Init as a new process of the program runs it. Init keeps the main window and the changed flag
	''' of the shared application object: a project changed by another test would make the new
	''' window ask whether to save it.
	''' </summary>
	Private Shared Sub Restart(ByVal app As Landador.LandadorApplication)
		app.FormMain = Nothing
		app.Modificato = False
		app.Init(False, False)
	End Sub

	''' <summary>Closes every modal window a menu opens, after <paramref name="onDialog"/> has seen it.</summary>
	Private Shared Function OnModal(ByVal onDialog As Action(Of Form)) As Timer
		Dim t As New Timer With {.Interval = 300}
		AddHandler t.Tick, Sub()
							   For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList
								   onDialog(f)
								   If f.DialogResult = DialogResult.None AndAlso Not f.IsDisposed Then f.Close()
							   Next
						   End Sub
		t.Start()
		Return t
	End Function

	''' <summary>Start toggles and the language chosen in Tools are saved on close and applied at the next start.</summary>
	<Fact>
	Public Sub OptionsAreSavedOnCloseAndAppliedAtTheNextStart()
		FromAFirstStart(
			Sub(app)
				Using form = TestHost.ShowMain(app)
					Assert.Equal("&Tools", form.msStrumenti.Text)
					form.msStrumentiSimulation.PerformClick()
					form.msStrumentiTopMost.PerformClick()
					form.msStrumentiExitWithNoClient.PerformClick()
					form.msStrumentiItaliano.PerformClick()
					Assert.Equal("&Strumenti", form.msStrumenti.Text)
					form.Close()
				End Using
				Restart(app)
				Using form = TestHost.ShowMain(app)
					Assert.True(form.msStrumentiSimulation.Checked)
					Assert.True(form.TopMost)
					Assert.True(form.msStrumentiExitWithNoClient.Checked)
					Assert.False(form.msStrumentiRidotto.Checked)
					Assert.True(form.msStrumentiItaliano.Checked)
					Assert.Equal("&Strumenti", form.msStrumenti.Text)
					form.Close()
				End Using
			End Sub)
	End Sub

	''' <summary>Auto-start implies reopening the last project; dropping the last project drops auto-start.</summary>
	<Fact>
	Public Sub AutoStartGoesWithTheLastProject()
		FromAFirstStart(
			Sub(app)
				Using form = TestHost.ShowMain(app)
					form.msStrumentiAvvio.PerformClick()
					Assert.True(form.msStrumentiUltimoProgetto.Checked)
					form.msStrumentiUltimoProgetto.PerformClick()
					Assert.False(form.msStrumentiAvvio.Checked)
					form.Close()
				End Using
			End Sub)
	End Sub

	''' <summary>With no recent file, the start drops "last project" and "reduced" and shows the window.</summary>
	<Fact>
	Public Sub StartWithNoRecentFileDropsLastProjectAndReducedStart()
		FromAFirstStart(
			Sub(app)
				app.Setting.CaricaUltimaConf = True
				app.Setting.AvviaRidotto = True
				Using form = TestHost.ShowMain(app)
					Assert.False(form.msStrumentiUltimoProgetto.Checked)
					Assert.False(form.msStrumentiRidotto.Checked)
					Assert.NotEqual(-32000, form.Left)
					form.Close()
				End Using
			End Sub)
	End Sub

	''' <summary>
	''' The guide's pages lie beside the program; Help > Registration shows the installation
	''' code and asks the licence server (its stand-in), which refuses: the licence stays refused.
	''' </summary>
	<Fact>
	Public Sub RegistrationShowsTheInstallationCodeAndTheLicenceStaysRefused()
		Dim port = TestHost.FreePort()
		Dim folder = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/licence-server"))
		Dim server = Process.Start(New ProcessStartInfo("python3", $"-m http.server {port} --bind 127.0.0.1 --directory ""{folder}""") With {
			.UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True})
		Dim registration = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Landador", "Registration.xml")
		Dim keptRegistration = If(File.Exists(registration), File.ReadAllBytes(registration), Nothing)
		Dim keptAddress = Landador.Licensing.License.ServerAddress
		Try
			Dim sw = Stopwatch.StartNew()
			While Not Listens(port) AndAlso sw.ElapsedMilliseconds < 20000
				Threading.Thread.Sleep(100)
			End While
			Landador.Licensing.License.ServerAddress = $"http://127.0.0.1:{port}/check"
			FromAFirstStart(
				Sub(app)
					For Each topic In {"Default.htm", "Connessioni.htm", "ConnessioniR.htm", "Dispositivi.htm", "Variabili.htm", "ObjectList.htm",
									   "GenericProfile.htm", "OpzioniOPC.htm", "Log.htm", "MBS\ModbusSlave.htm", "Database\Database.htm"}
						Assert.True(File.Exists(Path.Combine(app.HTMLHelp.Cartella, app.HelpPrefix & topic.Replace("\"c, "/"c))), topic)
					Next
					Using form = TestHost.ShowMain(app)
						Dim shownCode As String = Nothing
						Using t = OnModal(Sub(f)
											  Dim code = f.Controls.Find("txtInstallationCode", False).FirstOrDefault
											  If code Is Nothing Then Return
											  shownCode = code.Text
											  f.Controls.Find("txtRegistrationCode", False).First.Text = "ABCD-EFGH"
											  f.AcceptButton.PerformClick()
										  End Sub)
							form.msAiutoRegistrazione.PerformClick()
						End Using
						' The code is salted at random: the same code decodes to the same bytes.
						Dim decode = Function(code As String) Landador.Base32.Base32ToBytes(Landador.Base32.TogliSeparatore(code))
						Assert.Equal(decode(Landador.Licensing.License.GetInstallationCode()), decode(shownCode))
						form.ShowLogger()
						Assert.True(TestHost.WaitFor(Function() form.ctlLogger.Control.Items.Cast(Of ListViewItem).Any(Function(i) i.SubItems(2).Text = "Licence refused: REFUSED"), 10000))
						Assert.False(app.License.LicenzaOK())
						Assert.False(app.License.Option1LicenseIsOK())
						form.Close()
					End Using
				End Sub)
		Finally
			Landador.Licensing.License.ServerAddress = keptAddress
			If keptRegistration Is Nothing Then File.Delete(registration) Else File.WriteAllBytes(registration, keptRegistration)
			server.Kill()
			server.Dispose()
		End Try
	End Sub

	Private Shared Function Listens(ByVal port As Integer) As Boolean
		Try
			Using c As New Sockets.TcpClient("127.0.0.1", port)
				Return True
			End Using
		Catch ex As Sockets.SocketException
			Return False
		End Try
	End Function

	''' <summary>A project of one connection to <paramref name="port"/>, one DLMS meter and <paramref name="count"/> variables.</summary>
	Private Shared Function NewProject(ByVal port As Integer, ByVal count As Integer) As Project
		Dim proj As New Project()
		Dim conn As New Connessione With {.Name = "C1", .TipoConnessione = TipiConnessione.WrapperTCP, .HostRemoto = "127.0.0.1", .PortaRemota = port}
		proj.Connessioni.Add(conn)
		Dim disp As New Dispositivo With {.Name = "M1", .Attivo = True, .ProtocolType = ProtocolType.DLMS, .StartWithIEC = False}
		conn.Dispositivi.Add(disp)
		For i = 1 To count
			Dim v As New Variabile With {.Name = "V" & i, .Attivo = True, .TipoDati = ProtocolDataType.TypeUnsigned16}
			v.Element.LogicalName.ValueString = "0100200700FF"
			v.Element.ClassID = 3
			v.Element.AttributeID = 2
			disp.Variabili.Add(v)
		Next
		Return proj
	End Function

	''' <summary>Unlicensed, File > Export values writes the header and 10 rows of 12 variables.</summary>
	<Fact>
	Public Sub ExportValuesKeepsItsTenRowDemoLimit()
		Dim folder = Path.Combine(Path.GetTempPath(), "landador-export-" & Guid.NewGuid.ToString("N"))
		Directory.CreateDirectory(folder)
		Try
			FromAFirstStart(
				Sub(app)
					Using form = TestHost.ShowMain(app)
						app.Progetto = NewProject(TestHost.FreePort(), 12)
						app.Progetto.OpzioniProgetto.GenericProfileFolder = folder
						Using t = OnModal(Sub(f) f.AcceptButton?.PerformClick())
							form.msFileEsportaValori.PerformClick()
						End Using
						form.Close()
					End Using
				End Sub)
			Dim lines = File.ReadAllLines(Directory.GetFiles(folder, "*.csv").Single)
			Assert.Equal(11, lines.Length)
			Assert.StartsWith("C1;M1;V10;", lines(10))
		Finally
			Directory.Delete(folder, True)
		End Try
	End Sub

	''' <summary>
	''' Tools > Simulation, Start: everything shows Connesso and no channel is opened; a value
	''' typed in the grid shows at once.
	''' </summary>
	<Fact>
	Public Sub SimulationShowsConnectedWithNoChannelAndAWrittenValueAtOnce()
		Dim meter As New Sockets.TcpListener(IPAddress.Loopback, 0)
		meter.Start()
		Try
			FromAFirstStart(
				Sub(app)
					Using form = TestHost.ShowMain(app)
						app.Progetto = NewProject(CType(meter.LocalEndpoint, IPEndPoint).Port, 1)
						Dim conn = app.Progetto.Connessioni(0)
						Dim disp = conn.Dispositivi(0)
						' The tree as updateTV builds it for an opened project.
						Dim node As New NodoConnessione(conn)
						form.TV.Nodes.Add(node)
						disp.Connessione = conn
						node.Nodes.Add(New NodoDispositivo(disp))
						form.TV.SelectedNode = node.Nodes(0)
						form.TabControl.SelectedTab = form.tpVariabili

						form.msStrumentiSimulation.PerformClick()
						form.msStart.PerformClick()
						TestHost.WaitFor(Function() False, 500)
						Assert.Equal(StatoEnum.Connesso, conn.Status)
						Assert.Equal(StatoEnum.Connesso, disp.Status)
						Assert.Equal(StatoEnum.Connesso, disp.Variabili(0).Status)
						Assert.False(meter.Pending())

						Dim grid = form.grdVariabili
						grid.Select(1, 4)
						GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(grid, {New KeyEventArgs(Keys.F2)})
						grid.Controls.OfType(Of TextBox).Single(Function(e) e.Visible).Text = "230"
						grid.FinishEditing()
						Assert.Equal("230", CType(grid.Rows(1).DataSource, Variabile).ValoreToString)

						form.msStop.PerformClick()
						Assert.Equal(StatoEnum.Disconnesso, conn.Status)
						Assert.False(meter.Pending())
						' The edit marked the project changed: closing asks whether to save it (No).
						Using t = OnModal(Sub(f) f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "No")?.PerformClick())
							form.Close()
						End Using
						Assert.True(form.IsDisposed OrElse Not form.Visible)
					End Using
				End Sub)
		Finally
			meter.Stop()
		End Try
	End Sub

End Class
