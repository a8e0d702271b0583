Imports Landador.Driver
Imports Landador.Driver.Cosem

''' <summary>
''' Reading and writing over DLMS: a project built as the dialogs build it (connection, DLMS device, variables by
''' class/OBIS/attribute), started as the main window's Start does, against the meter stand-in.
''' </summary>
<Collection("App")>
Public Class DlmsTests

	Private Shared Function NewProject(ByVal tipo As TipiConnessione, ByVal port As Integer, ByVal referencing As ReferencingType,
									   ByVal auth As AuthenticationType) As Dispositivo
		Dim app = TestHost.App()
		app.Progetto = New Project()
		Dim conn As New Connessione With {.Name = "C1", .TipoConnessione = tipo, .HostRemoto = "127.0.0.1", .PortaRemota = port}
		app.Progetto.Connessioni.Add(conn)
		Dim disp As New Dispositivo With {.Name = "M1", .Attivo = True, .ProtocolType = ProtocolType.DLMS, .StartWithIEC = False,
			.HdlcClientAddress = 16, .HdlcAddressSize = 1, .HdlcLogicalAddress = 1, .HdlcPhysicalAddress = 0,
			.Referencing = referencing, .Authentication = auth, .AuthenticationValue = "12345678", .Timeout = 2000, .RefreshTime = 0}
		conn.Dispositivi.Add(disp)
		Return disp
	End Function

	''' <summary>As frmVariabili's getNewVar: logical name, short (base) name, class, attribute, DLMS and variable types.</summary>
	Private Shared Function AddVar(ByVal disp As Dispositivo, ByVal name As String, ByVal obis As String, ByVal baseName As Integer,
								   ByVal classId As Integer, ByVal attr As Integer, ByVal tipo As ProtocolDataType,
								   Optional ByVal dlmsType As Cosem.Data.DataType = Nothing) As Variabile
		Dim v As New Variabile With {.Name = name, .Attivo = True}
		v.Element.LogicalName.ValueString = String.Concat(obis.Split("."c).Select(Function(x) CInt(x).ToString("X2")))
		v.Element.BaseName = CUInt(baseName)
		v.Element.ClassID = classId
		v.Element.AttributeID = attr
		v.Element.InternalDataType = If(dlmsType = Nothing, CType(tipo, Cosem.Data.DataType), dlmsType)
		v.TipoDati = tipo
		disp.Variabili.Add(v)
		Return v
	End Function

	''' <summary>The log pane's lines (the driver reports its errors there).</summary>
	Private NotInheritable Class LogLines
		Implements McLog.ILogControl
		Private ReadOnly mLines As New Text.StringBuilder
		Public Property ColumnsWidth As List(Of Integer) Implements McLog.ILogControl.ColumnsWidth
		Public Property HeaderBackColor As Drawing.Color Implements McLog.ILogControl.HeaderBackColor
		Public Sub AddLine(ByVal timestamp As String, ByVal tipo As McLog.TipoLog, ByVal message As String, ByVal maxItems As Integer) Implements McLog.ILogControl.AddLine
			SyncLock mLines
				mLines.AppendLine(timestamp & " " & tipo.ToString & " " & message)
			End SyncLock
		End Sub
		Public Overrides Function ToString() As String
			SyncLock mLines
				Return mLines.ToString
			End SyncLock
		End Function
	End Class

	''' <summary>
	''' Starts as frmMain.startConnection(Polling) does, runs the checks, then stops as StopRunning does.
	''' </summary>
	Private Shared Sub WhileRunning(ByVal check As Action(Of LogLines))
		Dim app = TestHost.App()
		Dim log As New LogLines
		Dim previous = app.Logger.LogControl
		app.Logger.LogControl = log
		Try
			app.DriverAvviato = True
			For Each c As Connessione In app.Progetto.Connessioni
				c.IsSimulation = False
				c.TaskConn = Connessione.TaskType.Polling
				c.Connetti()
			Next
			check(log)
		Finally
			app.DriverAvviato = False
			For Each c As Connessione In app.Progetto.Connessioni
				c.Disconnetti()
			Next
			app.Logger.LogControl = previous
		End Try
	End Sub

	Private Shared Function WaitFor(ByVal cond As Func(Of Boolean), Optional ByVal ms As Integer = 15000) As Boolean
		Dim sw = Stopwatch.StartNew()
		While sw.ElapsedMilliseconds < ms
			If cond() Then Return True
			Threading.Thread.Sleep(50)
		End While
		Return cond()
	End Function

	''' <summary>Polls a data object, an extended register and a register; values equal the stand-in's.</summary>
	Private Shared Sub PollAndCheck(ByVal tipo As TipiConnessione, ByVal opt As String, ByVal referencing As ReferencingType,
									ByVal auth As AuthenticationType, Optional ByVal setup As Action(Of Dispositivo) = Nothing)
		Dim port = TestHost.FreePort()
		Using meter As New MeterStandIn(opt, port.ToString, "--password", "12345678")
			Dim disp = NewProject(tipo, port, referencing, auth)
			If setup IsNot Nothing Then setup(disp)
			Dim serial = AddVar(disp, "Serial", "0.0.96.1.0.255", &H1000, 1, 2, ProtocolDataType.VisibleString)
			Dim demand = AddVar(disp, "MaxDemand", "1.0.1.6.0.255", &H1500, 4, 2, ProtocolDataType.TypeUnsigned32)
			Dim volt = AddVar(disp, "Voltage", "1.0.32.7.0.255", &H1300, 3, 2, ProtocolDataType.TypeUnsigned16)
			Dim updates = 0
			AddHandler volt.Updated, Sub(s, e) Threading.Interlocked.Increment(updates)
			WhileRunning(Sub(log)
							 Assert.True(WaitFor(Function() {serial, demand, volt}.All(Function(v) v.Status = StatoEnum.Connesso)), "no values: " & meter.Text() & log.ToString)
							 Assert.Equal("STANDIN0001", CStr(serial.Value))
							 Assert.Equal(2500.0, CDbl(demand.Value))
							 Assert.InRange(CDbl(volt.Value), 227.0, 233.0)
							 Assert.Equal(StatoEnum.Connesso, disp.Status)
							 ' the next cycle opens a new association and updates the values again
							 Assert.True(WaitFor(Function() meter.Text().Split({"AARQ"}, StringSplitOptions.None).Length > 2 AndAlso updates >= 2), "one cycle only: " & meter.Text())
						 End Sub)
		End Using
	End Sub

	''' <summary>LN over the TCP wrapper, no security.</summary>
	<Fact>
	Public Sub PollLnWrapperNoSecurity()
		PollAndCheck(TipiConnessione.WrapperTCP, "--wrapper", ReferencingType.LN, AuthenticationType.NO_SECURITY)
	End Sub

	''' <summary>SN over HDLC in Consereth frames, low security (password).</summary>
	<Fact>
	Public Sub PollSnConserethLowSecurity()
		PollAndCheck(TipiConnessione.ConserethTCP, "--consereth", ReferencingType.SN, AuthenticationType.LOW_SECURITY)
	End Sub

	''' <summary>LN over HDLC on raw TCP, high security (HLS) and a ciphered association.</summary>
	<Fact>
	Public Sub PollLnHdlcHighSecurityCiphered()
		PollAndCheck(TipiConnessione.ConnComOnTcp, "--hdlc", ReferencingType.LN, AuthenticationType.HIGH_SECURITY,
					 Sub(d)
						 d.Security = Security.AuthenticationEncryption
						 d.SystemTitleStringByte = "4C414E4400000001"
						 d.BlockCipherKeyStringByte = "000102030405060708090A0B0C0D0E0F"
						 d.AuthenticationKeyStringByte = "D0D1D2D3D4D5D6D7D8D9DADBDCDDDEDF"
					 End Sub)
	End Sub

	''' <summary>
	''' Reading on a COM line: a pseudo-terminal linked by socat to the stand-in's serial port stands for
	''' COM7 (the "COM7" appSettings key of this test assembly's App.config).
	''' </summary>
	<Fact>
	Public Sub PollLnComLineThroughSocat()
		Dim port = TestHost.FreePort()
		Dim tty = IO.Path.GetFullPath(Landador.DriverIO.RS232.PortName(7))
		Using meter As New MeterStandIn("--hdlc", port.ToString)
			Using socat = Process.Start(New ProcessStartInfo("socat", "pty,link=" & tty & ",raw,echo=0,wait-slave tcp:127.0.0.1:" & port) With {.UseShellExecute = False})
				Try
					Assert.True(WaitFor(Function() IO.File.Exists(tty), 5000), "no pty " & tty)
					Dim disp = NewProject(TipiConnessione.ConnCOM, port, ReferencingType.LN, AuthenticationType.NO_SECURITY)
					disp.Connessione.PortaCOM = 7
					Dim serial = AddVar(disp, "Serial", "0.0.96.1.0.255", &H1000, 1, 2, ProtocolDataType.VisibleString)
					WhileRunning(Sub(log)
									 Assert.True(WaitFor(Function() serial.Status = StatoEnum.Connesso), "no values: " & meter.Text() & log.ToString)
									 Assert.Equal("STANDIN0001", CStr(serial.Value))
								 End Sub)
				Finally
					If Not socat.HasExited Then socat.Kill()
				End Try
			End Using
		End Using
	End Sub

	''' <summary>
	''' Values written from the grid while running (LN SET of the serial, ACTION on the disconnect
	''' control, both ways) are read back; a clock written 30 s behind is then set again by
	''' IsClockToUpdate, and polling goes on.
	''' </summary>
	<Fact>
	Public Sub WriteLnVariablesDisconnectControlAndClock()
		Dim port = TestHost.FreePort()
		Using meter As New MeterStandIn("--wrapper", port.ToString)
			Dim disp = NewProject(TipiConnessione.WrapperTCP, port, ReferencingType.LN, AuthenticationType.NO_SECURITY)
			Dim serial = AddVar(disp, "Serial", "0.0.96.1.0.255", &H1000, 1, 2, ProtocolDataType.VisibleString)
			Dim output = AddVar(disp, "Output", "0.0.96.3.10.255", &H1700, 70, 2, ProtocolDataType.TypeBoolean)
			Dim clock = AddVar(disp, "Clock", "0.0.1.0.0.255", &H1600, 8, 2, ProtocolDataType.TypeDateTime, Cosem.Data.DataType.OctetString)
			disp.ClockVariableName = "Clock"
			disp.ClockDiffMin = 5
			WhileRunning(Sub(log)
							 Assert.True(WaitFor(Function() {serial, output, clock}.All(Function(v) v.Status = StatoEnum.Connesso)), "no values: " & log.ToString)
							 Assert.True(CBool(output.Value))

							 Assert.True(serial.WriteValue(CObj("STANDIN0042")))
							 Assert.True(output.WriteValue(CObj(False)))
							 Assert.True(WaitFor(Function() Equals(serial.Value, "STANDIN0042") AndAlso Equals(output.Value, False)), "not written: " & meter.Text() & log.ToString)
							 Assert.Contains("ACTION 70/0.0.96.3.10.255/1 -> action-result 0", meter.Text())
							 Assert.True(output.WriteValue(CObj(True)))
							 Assert.True(WaitFor(Function() Equals(output.Value, True)), "not reconnected: " & meter.Text() & log.ToString)
							 Assert.Contains("ACTION 70/0.0.96.3.10.255/2 -> action-result 0", meter.Text())

							 Assert.True(clock.WriteValue(CObj(Now.AddSeconds(-30))))
							 Dim clockSets = Function() meter.Text().Split({"SET 8/0.0.1.0.0.255/2 "}, StringSplitOptions.None).Length - 1
							 Assert.True(WaitFor(Function() clockSets() >= 2), "clock not set again: " & meter.Text() & log.ToString)
							 Assert.True(WaitFor(Function() Math.Abs((CDate(clock.Value) - Now).TotalSeconds) < 3), "clock: " & clock.Value.ToString)
							 Dim reads = Function() meter.Text().Split({"GET 1/0.0.96.1.0.255/2"}, StringSplitOptions.None).Length
							 Dim before = reads()
							 Assert.True(WaitFor(Function() reads() > before + 1), "polling stopped: " & meter.Text() & log.ToString)
						 End Sub)
		End Using
	End Sub

	''' <summary>Writing to an SN meter: a Write-Request, read back on the next cycle.</summary>
	<Fact>
	Public Sub WriteSnVariable()
		Dim port = TestHost.FreePort()
		Using meter As New MeterStandIn("--wrapper", port.ToString)
			Dim disp = NewProject(TipiConnessione.WrapperTCP, port, ReferencingType.SN, AuthenticationType.NO_SECURITY)
			Dim serial = AddVar(disp, "Serial", "0.0.96.1.0.255", &H1000, 1, 2, ProtocolDataType.VisibleString)
			WhileRunning(Sub(log)
							 Assert.True(WaitFor(Function() serial.Status = StatoEnum.Connesso), "no values: " & log.ToString)
							 Assert.True(serial.WriteValue(CObj("STANDIN0007")))
							 Assert.True(WaitFor(Function() Equals(serial.Value, "STANDIN0007")), "not written: " & meter.Text() & log.ToString)
							 Assert.Contains("WRITE 1008 = 0A 0B", meter.Text())
						 End Sub)
		End Using
	End Sub

	''' <summary>A wrong LOW password: the meter refuses the association and the device ends in error.</summary>
	<Fact>
	Public Sub WrongLowPasswordEndsInError()
		Dim port = TestHost.FreePort()
		Using meter As New MeterStandIn("--hdlc", port.ToString, "--password", "12345678")
			Dim disp = NewProject(TipiConnessione.ConnComOnTcp, port, ReferencingType.LN, AuthenticationType.LOW_SECURITY)
			disp.AuthenticationValue = "87654321"
			Dim serial = AddVar(disp, "Serial", "0.0.96.1.0.255", &H1000, 1, 2, ProtocolDataType.VisibleString)
			WhileRunning(Sub(log)
							 Assert.True(WaitFor(Function() disp.Status = StatoEnum.Errore), "no error: " & meter.Text() & log.ToString)
							 Assert.Contains("AuthenticationFailure", log.ToString)
							 Assert.False(disp.Online)
							 Assert.NotEqual(StatoEnum.Connesso, serial.Status)
						 End Sub)
		End Using
	End Sub

End Class
