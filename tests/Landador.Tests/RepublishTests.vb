Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports Landador.Driver

''' <summary>
''' Meter values republished to a Modbus slave and to a database, from the main
''' window's Start, with the mapping forms and the application objects the program joins.
''' Meter values come from the simulation mode (a written value applies at once).
''' </summary>
<Collection("App")>
Public Class RepublishTests

	''' <summary>A project with one meter connection, one device and a variable (a Float64 one by default).</summary>
	Private Shared Function meterProject(Optional ByVal v As Variabile = Nothing) As Project
		Dim prj As New Project
		Dim c As New Connessione With {.Name = "Meter"}
		prj.Connessioni.Add(c)
		Dim d As New Dispositivo With {.Name = "Dev"}
		c.Dispositivi.Add(d)
		d.Variabili.Add(If(v, New Variabile With {.Name = "Energy", .TipoDati = ProtocolDataType.TypeFloat64}))
		Return prj
	End Function

	''' <summary>
	''' The meter project against the stand-in's TCP wrapper on port: a DLMS (LN) device polled
	''' without pause, its variable attribute 2 of the object obis (as frmVariabili adds it).
	''' </summary>
	Friend Shared Function standInProject(ByVal port As Integer, ByVal name As String, ByVal obis As String, ByVal classId As Integer, ByVal tipo As ProtocolDataType) As Project
		Dim v As New Variabile With {.Name = name, .Attivo = True, .TipoDati = tipo}
		v.Element.LogicalName.ValueString = String.Concat(obis.Split("."c).Select(Function(x) CInt(x).ToString("X2")))
		v.Element.ClassID = classId
		v.Element.AttributeID = 2
		v.Element.InternalDataType = CType(tipo, Cosem.Data.DataType)
		Dim prj = meterProject(v)
		With prj.Connessioni(0)
			.TipoConnessione = TipiConnessione.WrapperTCP
			.HostRemoto = "127.0.0.1"
			.PortaRemota = port
		End With
		With prj.Connessioni(0).Dispositivi(0)
			.Attivo = True : .ProtocolType = Landador.Driver.ProtocolType.DLMS : .StartWithIEC = False : .Referencing = Cosem.ReferencingType.LN
			.HdlcClientAddress = 16 : .HdlcAddressSize = 1 : .HdlcLogicalAddress = 1 : .Timeout = 2000 : .RefreshTime = 0
		End With
		Return prj
	End Function

	''' <summary>A private control of a form (a WithEvents one under its backing field).</summary>
	Private Shared Function field(Of T)(ByVal o As Object, ByVal name As String) As T
		Const flags = BindingFlags.Instance Or BindingFlags.NonPublic
		Dim f = If(o.GetType().GetField(name, flags), o.GetType().GetField("_" & name, flags))
		Return DirectCast(f.GetValue(o), T)
	End Function

	''' <summary>Drops the variables on the form as the DlmsControl grid's drag hands them over.</summary>
	Private Shared Sub drop(ByVal form As Form, ByVal handler As String, ByVal vars As List(Of IVariable))
		Dim e As New DragEventArgs(New DataObject(vars), 0, 0, 0, DragDropEffects.Move, DragDropEffects.Move)
		form.GetType().GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, {form, e})
	End Sub

	''' <summary>A request (PDU) of a Modbus TCP master to unit 1: the answer's PDU.</summary>
	Private Shared Function master(ByVal port As Integer, ByVal pdu As Byte()) As Byte()
		Using c As New TcpClient("127.0.0.1", port) With {.ReceiveTimeout = 5000}
			Return ModbusTests.ask(c.GetStream(), pdu)
		End Using
	End Function

	''' <summary>Function 3 from a Modbus TCP master: the registers read from address (base 1).</summary>
	Private Shared Function readRegisters(ByVal port As Integer, ByVal address As Integer, ByVal count As Integer) As Integer()
		Dim a = address - 1
		Dim r = master(port, {3, CByte(a >> 8), CByte(a And &HFF), 0, CByte(count)})
		Return Enumerable.Range(0, count).Select(Function(i) r(2 + i * 2) * 256 + r(3 + i * 2)).ToArray()
	End Function

	''' <summary>Function 6 (one value) or 16 from a Modbus TCP master: registers written from address (base 1).</summary>
	Private Shared Sub writeRegisters(ByVal port As Integer, ByVal address As Integer, ByVal ParamArray values As Integer())
		Dim a = address - 1
		Dim pdu As New List(Of Byte) From {CByte(If(values.Length = 1, 6, 16)), CByte(a >> 8), CByte(a And &HFF)}
		If values.Length > 1 Then pdu.AddRange({0, CByte(values.Length), CByte(values.Length * 2)})
		pdu.AddRange(values.SelectMany(Function(v) {CByte((v >> 8) And &HFF), CByte(v And &HFF)}))
		Assert.Equal(pdu(0), master(port, pdu.ToArray())(0))
	End Sub

	''' <summary>Add > Modbus slave (a new slave on port with a register area), then Mapping: vars(i) dropped on register 11 + 10 i.</summary>
	Private Shared Sub modbusSlave(ByVal app As Landador.LandadorApplication, ByVal main As Form, ByVal port As Integer, ByVal ParamArray vars As IVariable())
		Using f As New Landador.ModbusUI.frmMBSlave(New Landador.ModbusSlaveApplication(app))
			f.Show(main)
			field(Of Button)(f, "btnAddSlave").PerformClick()
			field(Of NumericUpDown)(f, "numPorta").Value = port
			field(Of Button)(f, "btnAddArea").PerformClick()
			f.Close()
		End Using
		Using f As New Landador.Finestre.frmModbusMapping(app)
			f.Show(main)
			Application.DoEvents()
			Dim grd = f.ctlModbusSlave.Controls.OfType(Of DataGridView).Single()
			' from the last: a variable of more registers takes one row of the grid, the rows below it move up
			For i = vars.Length - 1 To 0 Step -1
				grd.CurrentCell = grd.Rows(10 + 10 * i).Cells(0)
				drop(f, "ModbusSlave_DragDrop", New List(Of IVariable) From {vars(i)})
			Next
			f.Close()
		End Using
	End Sub

	''' <summary>
	''' Add > Database: an SQLite connection on file with a table written every second (the one row
	''' of a bidirectional table, or a row each second) and a column; DB mapping: meterVar dropped on it.
	''' </summary>
	Friend Shared Function databaseTable(ByVal app As Landador.LandadorApplication, ByVal main As Form, ByVal file As String, ByVal bidirectional As Boolean,
										 ByVal column As String, ByVal tipo As Landador.Data.DatabaseDataType, ByVal meterVar As IVariable) As Landador.Database.Driver.Dispositivo
		' As Init sets it (the database tests put their own application in its place).
		Landador.Database.modMain.LandadorApplication = New Landador.DatabaseApplication(app)
		Using f As New Landador.Database.Finestre.frmDatabaseMain()
			f.Show(main)
			field(Of Button)(f, "btnNuovaConnessione").PerformClick()
			f.txtStringa.Text = "Data Source=" & file
			f.btnApplica.PerformClick()
			Using t As New Landador.Database.Finestre.frmDispositivi(DirectCast(f.TV.SelectedNode, Landador.Database.Finestre.NodoConnessione))
				t.Show(f)
				t.txtNome.Text = "campioni"
				t.chkBidirectionalUpdate.Checked = bidirectional
				t.cmbSamplingTime.SelectedValue = SyncTimer.Intervals.Second1
				t.NavigationBar.btnOK.PerformClick()
			End Using
			f.TV.SelectedNode = f.TV.Nodes(0).Nodes(0)
			f.txtColonna.Text = column
			f.cmbTipoDati.SelectedItem = tipo
			f.btnAggiungi.PerformClick()
			f.Close()
		End Using
		Dim disp = app.Progetto.DatabaseProject.Connessioni(0).Dispositivi(0)
		Using f As New Landador.Finestre.frmDatabaseMapping(app)
			f.Show(main)
			Application.DoEvents()
			Dim grd = f.ctlDatabase.Controls.OfType(Of DataGridView).Single()
			grd.CurrentCell = grd.Rows(disp.Variabili.Count - 1).Cells(0)
			drop(f, "ctlDatabase_DragDrop", New List(Of IVariable) From {meterVar})
			f.Close()
		End Using
		Return disp
	End Function


	''' <summary>
	''' Runs body with the main window open on the meter project (as File > Open leaves it), then
	''' stops, closes the window without the save question or simulation and leaves a new project.
	''' </summary>
	Friend Shared Sub withMainWindow(ByVal body As Action(Of Landador.LandadorApplication, Landador.Finestre.frmMain, Variabile), Optional ByVal prj As Project = Nothing)
		Dim app = TestHost.App()
		app.Modificato = False
		Using main As New Landador.Finestre.frmMain(app)
			app.FormMain = main
			main.Show()
			main.msStrumentiSimulation.Checked = False
			app.Progetto = If(prj, meterProject())
			Try
				body(app, main, app.Progetto.Connessioni(0).Dispositivi(0).Variabili(0))
			Finally
				If app.DriverAvviato Then main.msStop.PerformClick()
				' Closing saves the menu's options in the settings the next window starts from.
				main.msStrumentiSimulation.Checked = False
				app.Modificato = False
				main.Close()
				app.Progetto = New Project()
			End Try
		End Using
	End Sub

	<Fact>
	Public Sub ModbusMasterReadsTheMappedMeterValue()
		Dim port = TestHost.FreePort()
		withMainWindow(Sub(app, main, energy)
			modbusSlave(app, main, port, energy)
			Assert.Equal(1, app.Progetto.Mappings.Count)

			main.msStrumentiSimulation.Checked = True
			main.msStart.PerformClick()
			Assert.True(app.Progetto.Slaves.First().IsConnected)
			Dim v As Object = 1234.5
			Assert.True(energy.WriteValue(v))
			Dim regs = readRegisters(port, 11, 4)
			Dim b = regs.Reverse().SelectMany(Function(w) {CByte(w And &HFF), CByte(w >> 8)}).ToArray()
			Assert.Equal(1234.5, BitConverter.ToDouble(b, 0))
			main.msStop.PerformClick()
			Assert.False(app.Progetto.Slaves.First().IsConnected)

			' Save and reopen: the mapping stays; without its meter variable it is dropped.
			Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "landador_" & Guid.NewGuid().ToString("N") & ".xml")
			app.Progetto.Save(file)
			Dim again = Project.Restore(file)
			Dim xml = IO.File.ReadAllText(file)
			IO.File.Delete(file)
			Assert.Equal(1, again.Mappings.Count)
			Assert.Equal({"Meter", "Dev", "Energy"}, again.Mappings(0).ParametersMap1)
			Assert.Equal(1, again.Slaves.First().MemoryAreas.First().Variables.Count)
			Dim gone = Project.RestoreFromString(xml.Replace("<Name>Energy</Name>", "<Name>Other</Name>"))
			Assert.Equal(0, gone.Mappings.Count)
			Assert.Equal(0, gone.Slaves.First().MemoryAreas.First().Variables.Count)
			' The same slave variable mapped twice: the project still opens, on the first mapping.
			Dim one = xml.Substring(xml.IndexOf("<Mapping>"), xml.IndexOf("</Mapping>") + "</Mapping>".Length - xml.IndexOf("<Mapping>"))
			Dim twice = Project.RestoreFromString(xml.Replace(one, one & one))
			Assert.Equal(1, twice.Mappings.Count)
			Assert.Same(twice.Mappings(0).Map2, twice.Slaves.First().MemoryAreas.First().Variables(0).Map)
		End Sub)
	End Sub

	''' <summary>
	''' A master's FC16 on the registers of a meter register (active power) makes the program SET
	''' it on the stand-in, and the next read shows it; FC6 of 1 on the register of the device's
	''' Property.ReadProfile starts the read of the profile Property.ProfileName names.
	''' </summary>
	<Fact>
	Public Sub ModbusMasterWritesReachTheMeter()
		Dim port = TestHost.FreePort()
		Dim meterPort = TestHost.FreePort()
		Dim folder = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "landador_" & Guid.NewGuid().ToString("N"))).FullName
		Using meter As New MeterStandIn("--wrapper", meterPort.ToString)
			Dim log = Function() meter.Text()
			withMainWindow(Sub(app, main, power)
				Dim disp = power.Dispositivo
				' the profile the device knows (its list as a project file keeps it), named as frmGenericProfileDlms names it
				disp.GenericProfileList.Add(New CosemIC.ProfGeneric With {.LogicalNameValue = "1.0.99.1.0.255"})
				disp.VariableProfileName.Value = disp.GenericProfileList(0).LogicalName.ToString
				disp.VariableProfileIsEntry.Value = True ' its first entry: without a licence a selection is needed
				app.Progetto.OpzioniProgetto.GenericProfileFolder = folder
				modbusSlave(app, main, port, power, disp.VariableReadProfile)
				main.msStart.PerformClick()
				Assert.True(WaitFor(Function() power.Status = StatoEnum.Connesso), log())

				writeRegisters(port, 11, 0, 4321)
				Assert.True(WaitFor(Function() log().Contains("SET 3/1.0.1.7.0.255/2 = 05 00 00 10 E1")), log())
				Assert.True(WaitFor(Function() CDbl(power.Value) = 4321), log())

				writeRegisters(port, 21, 1)
				Assert.True(WaitFor(Function() log().Contains("GET 7/1.0.99.1.0.255/2")), log())
				Assert.True(WaitFor(Function() Not CBool(disp.VariableReadProfile.Value)), log())
			End Sub, standInProject(meterPort, "Power", "1.0.1.7.0.255", 3, ProtocolDataType.TypeInteger32))
		End Using
		IO.Directory.Delete(folder, True)
	End Sub

	<Fact>
	Public Sub SQLiteTableGetsARowEachInterval()
		Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "landador_" & Guid.NewGuid().ToString("N") & ".db")
		withMainWindow(Sub(app, main, energy)
			Dim disp = databaseTable(app, main, file, False, "Energia", Landador.Data.DatabaseDataType.TypeFloat64, energy)
			Assert.Equal(SyncTimer.Intervals.Second1, disp.SamplingTime)
			Assert.Equal({"Timestamp", "Energia"}, disp.Variabili.Select(Function(c) c.Name))
			Assert.Equal(1, app.Progetto.DatabaseMappings.Count)

			main.msStrumentiSimulation.Checked = True
			main.msStart.PerformClick()
			Dim v As Object = 12.5
			Assert.True(energy.WriteValue(v))
			Dim conn = disp.Connessione
			Dim limit = Date.Now.AddSeconds(10)
			Dim dt As DataTable
			Do
				Application.DoEvents()
				Threading.Thread.Sleep(100)
				dt = conn.GetFirstRow(disp)
			Loop Until (dt IsNot Nothing AndAlso dt.Rows.Count > 0) OrElse Date.Now > limit
			Assert.Equal(Landador.Database.Driver.StatoEnum.Connesso, conn.Status)
			Assert.Equal(1, dt.Rows.Count)
			Assert.Equal(12.5, Convert.ToDouble(dt.Rows(0)("Energia")))
			' The connection's state in the tree of the database window.
			Using f As New Landador.Database.Finestre.frmDatabaseMain()
				f.Show(main)
				Assert.Equal("Connesso", f.TV.Nodes(0).ImageKey)
			End Using
		End Sub)
		IO.File.Delete(file)
	End Sub

	''' <summary>
	''' A sampled table and the bidirectional row of one MariaDB connection, both on 1 s timers,
	''' take turns on its one data layer: rows keep coming and the connection stays up.
	''' </summary>
	<Fact>
	Public Sub TablesOfOneConnectionTakeTurns()
		Dim app = TestHost.App()
		Landador.Database.modMain.LandadorApplication = New Landador.DatabaseApplication(app)
		app.Progetto = New Project()
		Dim conn As New Landador.Database.Driver.Connessione With {.Name = "db", .TipoConnessione = Landador.Data.Layer.DatabaseTypes.MySql, .StringaConnessione = mariaDb}
		app.Progetto.DatabaseProject.Connessioni.Add(conn)
		For Each name In {"s_", "b_"}
			Dim t As New Landador.Database.Driver.Dispositivo With {.Name = name & Date.Now.Ticks, .SamplingTime = SyncTimer.Intervals.Second1, .BidirectionalUpdate = name = "b_"}
			conn.Dispositivi.Add(t)
			If name = "s_" Then t.Variabili.Add(New Landador.Database.Driver.Variabile With {.Name = "Timestamp", .TipoDati = Landador.Data.DatabaseDataType.Datetime})
			t.Variabili.Add(New Landador.Database.Driver.Variabile With {.Name = "Energia"})
		Next
		app.DriverAvviato = True
		conn.Connetti()
		Try
			Using dl = Landador.Data.Layer.DataLayerFactory.GetInstance(Landador.Data.Layer.DatabaseTypes.MySql, mariaDb, False)
				dl.Open()
				Dim rows = Function(t As Integer)
							   dl.Sql = dl.ReplaceDelimiters("SELECT * FROM [" & conn.Dispositivi(t).Name & "]")
							   Return dl.ExecuteDataTable().Rows.Count
						   End Function
				Assert.True(WaitFor(Function() rows(0) >= 3))
				Assert.Equal(Landador.Database.Driver.StatoEnum.Connesso, conn.Status)
				Assert.Equal(1, rows(1))
			End Using
		Finally
			app.DriverAvviato = False
			conn.Disconnetti()
			Using dl = Landador.Data.Layer.DataLayerFactory.GetInstance(Landador.Data.Layer.DatabaseTypes.MySql, mariaDb, False)
				dl.Open()
				For Each t In conn.Dispositivi
					dl.Sql = dl.ReplaceDelimiters("DROP TABLE IF EXISTS [" & t.Name & "]")
					dl.ExecuteNonQuery()
				Next
			End Using
			app.Progetto = New Project()
		End Try
	End Sub

End Class
