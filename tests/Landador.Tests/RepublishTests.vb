Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports Landador.Driver

''' <summary>
''' J15 and J16: meter values republished to a Modbus slave and to a database, from the main
''' window's Start, with the mapping forms and the application objects the program joins.
''' Meter values come from the simulation mode (a written value applies at once).
''' </summary>
<Collection("App")>
Public Class RepublishTests

	''' <summary>A project with one meter connection, one device and a Float64 variable.</summary>
	Private Shared Function meterProject() As Project
		Dim prj As New Project
		Dim c As New Connessione With {.Name = "Meter"}
		prj.Connessioni.Add(c)
		Dim d As New Dispositivo With {.Name = "Dev"}
		c.Dispositivi.Add(d)
		d.Variabili.Add(New Variabile With {.Name = "Energy", .TipoDati = ProtocolDataType.TypeFloat64})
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

	''' <summary>Function 3 from a Modbus TCP master: the registers read from address (base 1).</summary>
	Private Shared Function readRegisters(ByVal port As Integer, ByVal address As Integer, ByVal count As Integer) As Integer()
		Using c As New TcpClient("127.0.0.1", port)
			Dim s = c.GetStream()
			Dim a = address - 1
			s.Write({0, 1, 0, 0, 0, 6, 1, 3, CByte(a >> 8), CByte(a And &HFF), 0, CByte(count)}, 0, 12)
			Dim r(8 + count * 2) As Byte
			Dim n = 0
			While n < r.Length
				Dim k = s.Read(r, n, r.Length - n)
				If k <= 0 Then Throw New IO.EndOfStreamException()
				n += k
			End While
			Return Enumerable.Range(0, count).Select(Function(i) r(9 + i * 2) * 256 + r(10 + i * 2)).ToArray()
		End Using
	End Function

	''' <summary>
	''' Runs body with the main window open on the meter project (as File > Open leaves it), then
	''' stops, closes the window without the save question or simulation and leaves a new project.
	''' </summary>
	Private Shared Sub withMainWindow(ByVal body As Action(Of Landador.LandadorApplication, Landador.Finestre.frmMain, Variabile))
		Dim app = TestHost.App()
		app.Modificato = False
		Using main As New Landador.Finestre.frmMain(app)
			app.FormMain = main
			main.Show()
			app.Progetto = meterProject()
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
			' Add > Modbus slave: a new slave with a register area, as its buttons make them.
			Using f As New Landador.ModbusUI.frmMBSlave(New Landador.ModbusSlaveApplication(app))
				f.Show(main)
				field(Of Button)(f, "btnAddSlave").PerformClick()
				field(Of NumericUpDown)(f, "numPorta").Value = port
				field(Of Button)(f, "btnAddArea").PerformClick()
				f.Close()
			End Using
			' Mapping: the meter variable dropped on register 11 of the area.
			Using f As New Landador.Finestre.frmModbusMapping(app)
				f.Show(main)
				Application.DoEvents()
				Dim grd = f.ctlModbusSlave.Controls.OfType(Of DataGridView).Single()
				grd.CurrentCell = grd.Rows(10).Cells(0)
				drop(f, "ModbusSlave_DragDrop", New List(Of IVariable) From {energy})
				f.Close()
			End Using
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
		End Sub)
	End Sub

	<Fact>
	Public Sub SQLiteTableGetsARowEachInterval()
		' As Init sets it (the database tests put their own application in its place).
		Landador.Database.modMain.LandadorApplication = New Landador.DatabaseApplication(TestHost.App())
		Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "landador_" & Guid.NewGuid().ToString("N") & ".db")
		withMainWindow(Sub(app, main, energy)
			' Add > Database: an SQLite connection, a table sampled every second, a column.
			Using f As New Landador.Database.Finestre.frmDatabaseMain()
				f.Show(main)
				field(Of Button)(f, "btnNuovaConnessione").PerformClick()
				f.txtStringa.Text = "Data Source=" & file
				f.btnApplica.PerformClick()
				Using t As New Landador.Database.Finestre.frmDispositivi(DirectCast(f.TV.SelectedNode, Landador.Database.Finestre.NodoConnessione))
					t.Show(f)
					t.txtNome.Text = "campioni"
					t.cmbSamplingTime.SelectedValue = SyncTimer.Intervals.Second1
					t.NavigationBar.btnOK.PerformClick()
				End Using
				f.TV.SelectedNode = f.TV.Nodes(0).Nodes(0)
				f.txtColonna.Text = "Energia"
				f.cmbTipoDati.SelectedItem = Landador.Data.DatabaseDataType.TypeFloat64
				f.btnAggiungi.PerformClick()
				f.Close()
			End Using
			Dim disp = app.Progetto.DatabaseProject.Connessioni(0).Dispositivi(0)
			Assert.Equal(SyncTimer.Intervals.Second1, disp.SamplingTime)
			Assert.Equal({"Timestamp", "Energia"}, disp.Variabili.Select(Function(c) c.Name))
			' DB mapping: the meter variable dropped on the Energia column.
			Using f As New Landador.Finestre.frmDatabaseMapping(app)
				f.Show(main)
				Application.DoEvents()
				Dim grd = f.ctlDatabase.Controls.OfType(Of DataGridView).Single()
				grd.CurrentCell = grd.Rows(1).Cells(0)
				drop(f, "ctlDatabase_DragDrop", New List(Of IVariable) From {energy})
				f.Close()
			End Using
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
		Const mariaDb = "Server=127.0.0.1;Port=3306;Database=landador_test;User ID=landador;Password=landador;SslMode=None"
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
			Threading.Thread.Sleep(3500)
			Assert.Equal(Landador.Database.Driver.StatoEnum.Connesso, conn.Status)
			Using dl = Landador.Data.Layer.DataLayerFactory.GetInstance(Landador.Data.Layer.DatabaseTypes.MySql, mariaDb, False)
				dl.Open()
				dl.Sql = dl.ReplaceDelimiters("SELECT * FROM [" & conn.Dispositivi(0).Name & "]")
				Assert.InRange(dl.ExecuteDataTable().Rows.Count, 3, 4)
				dl.Sql = dl.ReplaceDelimiters("SELECT * FROM [" & conn.Dispositivi(1).Name & "]")
				Assert.Equal(1, dl.ExecuteDataTable().Rows.Count)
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
