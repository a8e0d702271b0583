Imports System.Windows.Forms
Imports Landador.Driver

''' <summary>The device tasks as the main window starts them, against the meter stand-in.</summary>
<Collection("App")>
Public Class TasksTests

	''' <summary>The main window with one connection and its device selected in the tree.</summary>
	Private Shared Function openMain(ByVal conn As Connessione, ByVal disp As Dispositivo) As Landador.Finestre.frmMain
		Dim app = TestHost.App()
		app.Progetto = New Project()
		' the settings file may hold Tools > Simulation from another run: tasks don't start in simulation
		app.Setting.Simulation = False
		Dim form = TestHost.ShowMain(app)
		conn.Dispositivi.Add(disp)
		form.AddConnessione(conn)
		Dim tv = form.Controls.Find("TV", True).OfType(Of TreeView).First
		tv.SelectedNode = tv.Nodes(0).Nodes(0)
		Application.DoEvents()
		Return form
	End Function

	''' <summary>
	''' Runs a device task as its user does: a double-click on the device node opens frmDispositivi,
	''' whose task button is clicked; the status window is closed if the task hangs. Each other dialog
	''' the task opens (frmObjectListSN ...) goes to onDialog, which closes it; message boxes are closed
	''' and their texts come back.
	''' </summary>
	Private Shared Function runTask(ByVal form As Landador.Finestre.frmMain, ByVal button As String,
									Optional ByVal onDialog As Action(Of Form) = Nothing, Optional ByVal start As Action = Nothing) As List(Of String)
		Dim messages As New List(Of String)
		Dim seen As New HashSet(Of Form)
		Using watchdog As New Threading.Timer(Sub(s) form.BeginInvoke(New MethodInvoker(Sub() closeAll(form))), Nothing, 20000, Threading.Timeout.Infinite),
			  poll As New Windows.Forms.Timer With {.Interval = 100}
			AddHandler poll.Tick, Sub()
									  For Each f In Application.OpenForms.Cast(Of Form).ToList
										  If f Is form OrElse f.GetType Is GetType(Form) OrElse Not f.Visible OrElse Not seen.Add(f) Then Continue For
										  Dim dlg = f
										  If f.GetType.Name = "MessageBoxForm" Then
											  Dim fld = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
											  messages.Add(If(fld Is Nothing, f.Text, CStr(fld.GetValue(f))))
											  f.Close()
										  ElseIf f.Name = "frmDispositivi" Then
											  f.BeginInvoke(New MethodInvoker(Sub() click(dlg, button)))
										  ElseIf onDialog IsNot Nothing Then
											  f.BeginInvoke(New MethodInvoker(Sub() onDialog(dlg)))
										  Else
											  f.Close()
										  End If
									  Next
								  End Sub
			poll.Start()
			If start IsNot Nothing Then
				start()
			Else
				Dim tv = form.Controls.Find("TV", True)(0)
				GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tv, {EventArgs.Empty})
			End If
		End Using
		Return messages
	End Function

	Private Shared Sub closeAll(ByVal form As Landador.Finestre.frmMain)
		form.StatusForm.Close()
		For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot form).ToList
			f.Close()
		Next
	End Sub

	''' <summary>Clicks a button of a dialog, showing its tab first as the user does.</summary>
	Private Shared Sub click(ByVal dlg As Form, ByVal button As String)
		Dim b = CType(dlg.Controls.Find(button, True)(0), Button)
		Dim page = b.Parent
		While page IsNot Nothing AndAlso Not TypeOf page Is TabPage
			page = page.Parent
		End While
		If page IsNot Nothing Then CType(page.Parent, TabControl).SelectedTab = CType(page, TabPage)
		b.PerformClick()
	End Sub

	''' <summary>Closes the window as File > Exit does, without asking to save the project.</summary>
	Private Shared Sub closeMain(ByVal form As Landador.Finestre.frmMain)
		TestHost.App().Modificato = False
		form.Close()
		TestHost.App().FormMain = Nothing
		For Each f In mFolders
			IO.Directory.Delete(f, True)
		Next
		mFolders.Clear()
	End Sub

	Private Shared ReadOnly mFolders As New List(Of String)

	''' <summary>A menu item of the main window, clicked.</summary>
	Private Shared Sub menu(ByVal form As Landador.Finestre.frmMain, ByVal name As String)
		CType(form.GetType.GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(form), ToolStripItem).PerformClick()
	End Sub

	Private Shared Function dlmsDevice(ByVal referencing As Cosem.ReferencingType) As Dispositivo
		Return New Dispositivo With {.Name = "M1", .Attivo = True, .ProtocolType = ProtocolType.DLMS, .StartWithIEC = False,
			.HdlcClientAddress = 16, .HdlcAddressSize = 1, .HdlcLogicalAddress = 1, .Referencing = referencing, .Timeout = 2000}
	End Function

	Private Shared Function wrapper(ByVal port As Integer) As Connessione
		Return New Connessione With {.Name = "C1", .TipoConnessione = TipiConnessione.WrapperTCP, .HostRemoto = "127.0.0.1", .PortaRemota = port}
	End Function

	''' <summary>A fresh folder for the profile files, set in the project options.</summary>
	Private Shared Function profileFolder() As String
		Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "landador-tasks-" & Guid.NewGuid().ToString("N"))
		IO.Directory.CreateDirectory(folder)
		TestHost.App().Progetto.OpzioniProgetto.GenericProfileFolder = folder
		mFolders.Add(folder)
		Return folder
	End Function

	''' <summary>The data rows of a profile CSV (after its two header lines).</summary>
	Private Shared Function csvRows(ByVal file As String) As List(Of String())
		Return IO.File.ReadAllLines(file).Skip(2).Select(Function(l) l.Split(";"c)).ToList
	End Function

	''' <summary>The object list, then frmGenericProfileDlms's update: the device's profile list holds the stand-in's profile.</summary>
	Private Shared Sub readProfiles(ByVal form As Landador.Finestre.frmMain)
		runTask(form, "btnLeggiListaOggetti", Sub(dlg) dlg.Close())
		runTask(form, "btnGenericProfileDLMS", Sub(dlg)
												   click(dlg, "btnUpdateGenericProfile")
												   dlg.Close()
											   End Sub)
	End Sub

	''' <summary>readProfiles, then the stand-in's load profile to download from yesterday, as frmDispositivi's DLMS profile page sets it.</summary>
	Private Shared Sub downloadFromYesterday(ByVal form As Landador.Finestre.frmMain, ByVal disp As Dispositivo)
		readProfiles(form)
		disp.CheckDownloadDlmsProfiles()
		With disp.DownloadDlmsProfiles(0)
			.Enabled = True
			.LogicalName = disp.GenericProfileList(0).LogicalName
			.DownloadFrom = Today.AddDays(-1)
		End With
	End Sub

	''' <summary>The lines of the window's log pane.</summary>
	Private Shared Function logText(ByVal form As Landador.Finestre.frmMain) As String
		Application.DoEvents()
		Dim lv = CType(form.LogControl, McLog.LoggerControl).Control
		Return String.Join(vbLf, lv.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text & " " & i.SubItems(2).Text))
	End Function

	''' <summary>The device dialog's Readout button; the readout lines become variables, and no error is logged.</summary>
	<Fact>
	Public Sub ReadoutAddsTheMeterValuesAsVariables()
		Dim port = TestHost.FreePort()
		Using meter As New MeterStandIn("--iec", port.ToString)
			Dim conn As New Connessione With {.Name = "C1", .TipoConnessione = TipiConnessione.ConnComOnTcp, .HostRemoto = "127.0.0.1", .PortaRemota = port}
			Dim disp As New Dispositivo With {.Name = "M1", .Attivo = True, .ProtocolType = ProtocolType.IEC}
			Using form = openMain(conn, disp)
				Dim msgs = runTask(form, "btnReadout")
				Dim vars = disp.Variabili.Cast(Of Variabile).ToList
				Assert.True(vars.Count > 0, logText(form) & meter.Output.ToString & String.Join("|", msgs))
				Assert.Equal({"C.1.0", "1.8.0", "2.8.0", "32.7.0", "1.7.0", "1.6.0", "0.9.1", "0.9.2", "F.F"}, vars.Select(Function(v) v.Indirizzo))
				Assert.Equal("1_8_0", vars(1).Name)
				Assert.Empty(msgs)
				Assert.DoesNotContain("Errore ", logText(form))
				closeMain(form)
			End Using
		End Using
	End Sub

	''' <summary>
	''' The object list read from the device equals the stand-in's objects; frmObjectListSN shows
	''' the managed ones, a selected object becomes a variable and its value is read again, after
	''' which the driver is stopped while the list is still open.
	''' </summary>
	<Fact>
	Public Sub ObjectListShowsTheMeterObjectsAndAddsSelectedOnes()
		Dim port = TestHost.FreePort()
		Using meter As New MeterStandIn("--wrapper", port.ToString)
			Dim disp = dlmsDevice(Cosem.ReferencingType.LN)
			Using form = openMain(wrapper(port), disp)
				Dim shown As New List(Of String)
				Dim reread As String = Nothing
				Dim runningAfterReread As Boolean = True
				Dim msgs = runTask(form, "btnLeggiListaOggetti",
					Sub(dlg)
						Dim grd = dlg.Controls.Find("grdObjList", True).OfType(Of C1.Win.FlexGrid.C1FlexGrid).First
						For r = grd.Rows.Fixed To grd.Rows.Count - 1
							shown.Add(CType(grd.Rows(r).DataSource, CosemIC.ObjectListElement).LogicalName.ToStringDec)
						Next
						Dim row = shown.IndexOf("1.0.32.7.0.255") + grd.Rows.Fixed
						grd.Select(row, 1)
						click(dlg, "btnAddSelected")
						click(dlg, "btnRereadOle")
						reread = CType(grd.Rows(row).DataSource, CosemIC.ObjectListElement).ValueString
						runningAfterReread = TestHost.App().DriverAvviato
						dlg.Close()
					End Sub)
				Assert.Equal({"0.0.96.1.0.255/1", "1.0.1.8.0.255/3", "1.0.2.8.0.255/3", "1.0.32.7.0.255/3", "1.0.1.7.0.255/3", "1.0.1.6.0.255/4",
							  "0.0.1.0.0.255/8", "0.0.96.3.10.255/70", "1.0.99.1.0.255/7", "0.0.41.0.0.255/17", "0.0.40.0.0.255/15"},
							 disp.ObjectList.Select(Function(o) o.LogicalName.ToStringDec & "/" & o.ClassID))
				Assert.Equal(9, shown.Count)
				Assert.Equal({"1.0.32.7.0.255_value"}, disp.Variabili.Cast(Of Variabile).Select(Function(v) v.Name))
				Assert.InRange(Double.Parse(reread, Globalization.CultureInfo.InvariantCulture), 227.0, 233.0)
				Assert.False(runningAfterReread)
				Assert.Empty(msgs)
				closeMain(form)
			End Using
		End Using
	End Sub

	''' <summary>The object list of an SN meter: the object list carries the base names; the SAP assignment is shown.</summary>
	<Fact>
	Public Sub SnObjectListAndSapAssignment()
		Dim port = TestHost.FreePort()
		Using meter As New MeterStandIn("--wrapper", port.ToString)
			Dim disp = dlmsDevice(Cosem.ReferencingType.SN)
			Using form = openMain(wrapper(port), disp)
				runTask(form, "btnLeggiListaOggetti", Sub(dlg) dlg.Close())
				Dim msgs = runTask(form, "btnLeggiSapAssignment")
				Assert.Equal(11, disp.ObjectList.Count)
				Assert.Equal(&H1300US, disp.ObjectList.First(Function(o) o.LogicalName.ToStringDec = "1.0.32.7.0.255").BaseName)
				Assert.Equal(&HFA00US, disp.ObjectList.First(Function(o) o.ClassID = 12).BaseName)
				Assert.Equal(1, msgs.Count)
				Assert.Contains("1" & vbTab & "STANDIN-METER001", msgs(0))
				Assert.Equal("STANDIN-METER001", disp.SapAssignmentList(0).Clone().LogicalDeviceName)
				closeMain(form)
			End Using
		End Using
	End Sub

	''' <summary>
	''' frmGenericProfileDlms reads the profile on demand into a CSV file: by range (capped to 60
	''' minutes without a licence), by entry (capped to entries 1..11) and, with no selection, not at all.
	''' </summary>
	<Fact>
	Public Sub GenericProfileReadOnDemandToCsv()
		Dim port = TestHost.FreePort()
		Using meter As New MeterStandIn("--wrapper", port.ToString)
			Dim disp = dlmsDevice(Cosem.ReferencingType.LN)
			Using form = openMain(wrapper(port), disp)
				readProfiles(form)
				Dim format = TestHost.App().Progetto.OpzioniProgetto.CsvDateTimeFormat
				Dim read = Function(mode As String) As String()
							   Dim folder = profileFolder()
							   runTask(form, "btnGenericProfileDLMS",
								   Sub(dlg)
									   Dim grd = dlg.Controls.Find("grdGenericProfile", True).OfType(Of C1.Win.FlexGrid.C1FlexGrid).First
									   grd.Select(grd.Rows.Fixed, 1)
									   CType(dlg.Controls.Find(mode, True)(0), CheckBox).Checked = True
									   CType(dlg.Controls.Find("txtProfileEntryTo", True)(0), NumericUpDown).Value = 50
									   click(dlg, "btnRead")
								   End Sub)
							   Return IO.Directory.GetFiles(folder)
						   End Function
				For Each mode In {"chkRange", "chkEntry"}
					Dim files = read(mode)
					Assert.True(files.Length = 1, mode & ": " & logText(form))
					Dim rows = csvRows(files(0))
					Assert.Equal(If(mode = "chkRange", 5, 11), rows.Count)
					Assert.Equal(Today.AddDays(-1), Date.ParseExact(rows(0)(0), format, Globalization.CultureInfo.InvariantCulture))
					Assert.Equal(450L, CLng(rows(1)(1)) - CLng(rows(0)(1)))
				Next
				Assert.Empty(read("chkTutto"))
				Assert.Contains("Without license, set a selection!!", logText(form))
				closeMain(form)
			End Using
		End Using
	End Sub

	''' <summary>The IEC P.01 profile by the device dialog's button to CSV; rows after the sixth masked.</summary>
	<Fact>
	Public Sub IecLoadProfileToCsv()
		Dim port = TestHost.FreePort()
		Using meter As New MeterStandIn("--iec", port.ToString)
			Dim conn As New Connessione With {.Name = "C1", .TipoConnessione = TipiConnessione.ConnComOnTcp, .HostRemoto = "127.0.0.1", .PortaRemota = port}
			' the formats frmOpzioniIEC sets for this meter's time stamps (leading season digit)
			Dim disp As New Dispositivo With {.Name = "M1", .Attivo = True, .ProtocolType = ProtocolType.IEC, .MeterType = MeterType.EMH,
				.EnableDownloadProfile1 = True, .DownloadProfile1From = Today.AddDays(-1),
				.DateTimeFormat = "xyyMMddHHmmss", .DateTimeFormatShort = "xyyMMddHHmm"}
			Using form = openMain(conn, disp)
				Dim folder = profileFolder()
				runTask(form, "btnDownloadProfileIEC")
				Dim file = IO.Path.Combine(folder, "M1_P.01.csv")
				Assert.True(IO.File.Exists(file), logText(form))
				Dim rows = csvRows(file)
				Dim format = TestHost.App().Progetto.OpzioniProgetto.CsvDateTimeFormat
				Assert.Equal(Today.AddDays(-1).AddMinutes(15), Date.ParseExact(rows(0)(0), format, Globalization.CultureInfo.InvariantCulture))
				Assert.Equal(450L, CLng(rows(5)(1)) - CLng(rows(4)(1)))
				Assert.Equal("Demo Mode ...", rows(6)(1))
				Assert.True(rows.Count >= 96, rows.Count.ToString)
				closeMain(form)
			End Using
		End Using
	End Sub

	''' <summary>The DLMS load profile by the device dialog's button to CSV; rows after the sixth masked.</summary>
	<Fact>
	Public Sub DlmsLoadProfileToCsv()
		Dim port = TestHost.FreePort()
		Using meter As New MeterStandIn("--wrapper", port.ToString)
			Dim disp = dlmsDevice(Cosem.ReferencingType.LN)
			Using form = openMain(wrapper(port), disp)
				downloadFromYesterday(form, disp)
				Dim folder = profileFolder()
				runTask(form, "btnDownloadProfileDLMS")
				Dim file = IO.Path.Combine(folder, "M1_Profile_01-00-63-01-00-FF.csv")
				Assert.True(IO.File.Exists(file), logText(form))
				Dim rows = csvRows(file)
				Dim format = TestHost.App().Progetto.OpzioniProgetto.CsvDateTimeFormat
				Assert.Equal(Today.AddDays(-1), Date.ParseExact(rows(0)(0), format, Globalization.CultureInfo.InvariantCulture))
				Assert.Equal(450L, CLng(rows(5)(1)) - CLng(rows(4)(1)))
				Assert.StartsWith("Demo Mode", rows(6)(1))
				Assert.True(rows.Count >= 96, rows.Count.ToString)
				closeMain(form)
			End Using
		End Using
	End Sub

	''' <summary>A schedule is due only at one of its times on one of its days.</summary>
	<Fact>
	Public Sub ScheduleIsDueAtItsTimesAndDays()
		TestHost.App()
		Dim s As New Schedule(True)
		s.Times.Add(New Date(2000, 1, 1, 6, 30, 0))
		For i = 0 To 6
			s.WeekDay(i) = (i = 0) ' Monday
		Next
		Dim monday As New Date(2024, 3, 4, 6, 30, 20)
		Assert.True(s.IsTimeScheduled(monday))
		Assert.False(s.IsTimeScheduled(monday.AddMinutes(1)))
		Assert.False(s.IsTimeScheduled(monday.AddDays(1)))
		s.MonthDay(4) = True ' the 5th
		Assert.True(s.IsTimeScheduled(monday.AddDays(1)))
	End Sub

	''' <summary>The project's MariaDB connection named in Tools > Options as the profiles' database.</summary>
	Private Shared Sub profilesToMariaDb()
		Dim app = TestHost.App()
		Landador.Database.modMain.LandadorApplication = New Landador.DatabaseApplication(app)
		app.Progetto.DatabaseProject.Connessioni.Add(New Landador.Database.Driver.Connessione With {.Name = "db", .TipoConnessione = Landador.Data.Layer.DatabaseTypes.MySql, .StringaConnessione = MariaDb})
		app.Progetto.OpzioniProgetto.SaveProfileOnDatabase = True
		app.Progetto.OpzioniProgetto.Database = "db"
	End Sub

	''' <summary>The rows of a MariaDB table by time, then the table dropped.</summary>
	Private Shared Function takeTable(ByVal table As String) As DataRow()
		Using dl = Landador.Data.Layer.DataLayerFactory.GetInstance(Landador.Data.Layer.DatabaseTypes.MySql, MariaDb, False)
			dl.Open()
			Try
				dl.Sql = dl.ReplaceDelimiters("SELECT * FROM [" & table & "] ORDER BY 1")
				Return dl.ExecuteDataTable().Select()
			Finally
				dl.Sql = dl.ReplaceDelimiters("DROP TABLE IF EXISTS [" & table & "]")
				dl.ExecuteNonQuery()
			End Try
		End Using
	End Function

	''' <summary>
	''' Profiles to a database: the device dialog's Download puts the DLMS load profile and IEC P.01 in
	''' MariaDB tables; without a licence DLMS keeps the first seven rows of each step and its last,
	''' IEC stores no measure after the sixth row. The IEC profile variables the download adds are
	''' saved with the project, with their types.
	''' </summary>
	<Fact>
	Public Sub LoadProfilesDownloadToMariaDb()
		Dim port = TestHost.FreePort()
		Dim iecPort = TestHost.FreePort()
		Dim name = "T" & Date.Now.Ticks
		Using meter As New MeterStandIn("--wrapper", port.ToString, "--iec", iecPort.ToString)
			Dim disp = dlmsDevice(Cosem.ReferencingType.LN)
			disp.Name = name
			Using form = openMain(wrapper(port), disp)
				downloadFromYesterday(form, disp)
				profilesToMariaDb()
				runTask(form, "btnDownloadProfileDLMS")
				Dim rows = takeTable(name & "_Profile_01-00-63-01-00-FF")
				Assert.True(rows.Length >= 8 AndAlso rows.Length < 96, rows.Length & logText(form))
				Assert.Equal(450.0, CDbl(rows(5)(1)) - CDbl(rows(4)(1)))
				closeMain(form)
			End Using
			' A 64-bit capture object gets a column that holds it.
			Assert.Equal(Landador.Data.DatabaseDataType.TypeInteger64, Mapping.mapUtilsDatabase.ConvertDataType(ProtocolDataType.TypeInteger64))
			Dim conn As New Connessione With {.Name = "C2", .TipoConnessione = TipiConnessione.ConnComOnTcp, .HostRemoto = "127.0.0.1", .PortaRemota = iecPort}
			Dim iec As New Dispositivo With {.Name = name, .Attivo = True, .ProtocolType = ProtocolType.IEC, .MeterType = MeterType.EMH,
				.EnableDownloadProfile1 = True, .DownloadProfile1From = Today.AddDays(-1), .RowNumProfileVariables = 5,
				.DateTimeFormat = "xyyMMddHHmmss", .DateTimeFormatShort = "xyyMMddHHmm"}
			Dim file = IO.Path.GetTempFileName()
			Using form = openMain(conn, iec)
				TestHost.App().Progetto.File = file
				profilesToMariaDb()
				runTask(form, "btnDownloadProfileIEC")
				Dim rows = takeTable(name & "_P.01")
				Assert.True(rows.Length >= 96, rows.Length & logText(form))
				Assert.Equal(450.0, CDbl(rows(5)(1)) - CDbl(rows(4)(1)))
				Assert.True(IsDBNull(rows(6)(1)))
				Assert.DoesNotContain("Exception", logText(form))
				closeMain(form)
			End Using
			Dim saved = Project.Restore(file).GetConnessione("C2").GetDispositivo(name)
			IO.File.Delete(file)
			Dim types = saved.Variabili.Cast(Of Variabile).Where(Function(v) v.Name.EndsWith("_0")).Select(Function(v) v.Name & " " & v.Datatype.ToString)
			Assert.Equal({"P01_timestamp_0 TypeDateTime", "P01_dateInt_0 TypeInteger32", "P01_timeInt_0 TypeInteger32", "P01_status_0 TypeInteger32",
				"P01_180_0 TypeFloat64", "P01_280_0 TypeFloat64"}, types)
		End Using
	End Sub

	''' <summary>
	''' Tools > Schedules adds a schedule (frmSchedule), edits its days and deletes it; while the
	''' driver runs, the scheduler at a due minute marks the device and its DLMS profile download runs
	''' into the database table the project options name (SQLite).
	''' </summary>
	<Fact>
	Public Sub SchedulesAreEditedAndADueOneDownloadsTheProfile()
		Dim port = TestHost.FreePort()
		Using meter As New MeterStandIn("--wrapper", port.ToString)
			Dim disp = dlmsDevice(Cosem.ReferencingType.LN)
			Using form = openMain(wrapper(port), disp)
				Dim app = TestHost.App()
				Dim schedules = app.Progetto.Schedules
				Dim openSchedules = Sub() menu(form, "msStrumentiSchedulazioni")
				' add: every day at the current minute
				runTask(form, Nothing, Sub(dlg)
										   If dlg.Name = "frmSchedules" Then
											   click(dlg, "btnNuovo")
											   click(dlg, "btnChiudi")
										   Else
											   dlg.Controls.Find("txtNome", True)(0).Text = "S1"
											   Dim tp = CType(dlg.Controls.Find("tpTime", True)(0), DateTimePicker)
											   tp.Value = Now
											   click(dlg, "btnAddTime")
											   click(dlg, "btnOK")
										   End If
									   End Sub, openSchedules)
				Assert.Equal(1, schedules.Count)
				Dim s = CType(schedules(0), Schedule)
				Assert.True(s.AllDays)
				Assert.True(s.IsTimeScheduled(Now))
				' edit: only Mondays (the days alone, saved by OK)
				runTask(form, Nothing, Sub(dlg)
										   If dlg.Name = "frmSchedules" Then
											   dlg.GetType.GetMethod("schedulePropertyFromRow", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dlg, {1})
											   click(dlg, "btnChiudi")
										   Else
											   CType(dlg.Controls.Find("chkAllDays", True)(0), CheckBox).Checked = False
											   CType(dlg.Controls.Find("lbWeekDay", True)(0), CheckedListBox).SetItemChecked(0, True)
											   click(dlg, "btnOK")
										   End If
									   End Sub, openSchedules)
				Assert.Equal({True, False, False, False, False, False, False}, s.WeekDay)
				s.WeekDay(Now.DayOfWeek - 1 + If(Now.DayOfWeek = DayOfWeek.Sunday, 7, 0)) = True

				' the due schedule while the driver runs
				downloadFromYesterday(form, disp)
				Dim v As New Variabile With {.Name = "Voltage", .Attivo = True, .TipoDati = ProtocolDataType.TypeUnsigned16}
				v.Element.LogicalName.ValueString = "0100200700FF"
				v.Element.ClassID = 3
				v.Element.AttributeID = 2
				disp.Variabili.Add(v)
				disp.RefreshTime = 0
				Dim folder = profileFolder()
				Dim db = IO.Path.Combine(folder, "profiles.db")
				Landador.Database.modMain.LandadorApplication = New Landador.DatabaseApplication(app)
				Dim dbConn As New Landador.Database.Driver.Connessione With {.Name = "db", .TipoConnessione = Landador.Data.Layer.DatabaseTypes.SQLite, .StringaConnessione = "Data Source=" & db}
				app.Progetto.DatabaseProject.Connessioni.Add(dbConn)
				app.Progetto.OpzioniProgetto.SaveProfileOnDatabase = True
				app.Progetto.OpzioniProgetto.Database = "db"
				menu(form, "msStart")
				Try
					Dim elapsed = app.GetType.GetMethod("mTimerScheduler_Elapsed", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
					Dim args = GetType(Timers.ElapsedEventArgs).GetConstructors(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).First
					Dim signal As Object = If(args.GetParameters()(0).ParameterType Is GetType(Date), CObj(Now), CObj(Now.ToFileTime))
					elapsed.Invoke(app, {Nothing, args.Invoke({signal})})
					Assert.True(disp.IsProfileToDownload)
					Dim sw = Stopwatch.StartNew()
					While disp.IsProfileToDownload AndAlso sw.ElapsedMilliseconds < 20000
						Application.DoEvents()
						Threading.Thread.Sleep(20)
					End While
					Assert.False(disp.IsProfileToDownload, logText(form))
					Using cmd = dbConn.DataLayer.Connection.CreateCommand()
						cmd.CommandText = "SELECT COUNT(*) FROM [M1_Profile_01-00-63-01-00-FF]"
						Assert.True(CLng(cmd.ExecuteScalar()) >= 7, logText(form))
					End Using
				Finally
					menu(form, "msStop")
				End Try

				' delete
				Dim msgs = runTask(form, Nothing, Sub(dlg)
													  Dim grid = dlg.Controls.Find("grid", True).OfType(Of C1.Win.FlexGrid.C1FlexGrid).First
													  grid.Select(1, 1)
													  click(dlg, "btnElimina")
													  click(dlg, "btnChiudi")
												  End Sub, openSchedules)
				Assert.Equal(1, msgs.Count)
				closeMain(form)
			End Using
		End Using
	End Sub

End Class
