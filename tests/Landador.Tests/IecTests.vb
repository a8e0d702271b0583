Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Landador.Driver

''' <summary>
''' Reading and writing over IEC 62056-21, and dialling a modem: a connection with its IEC device and variables (OBIS codes) built
''' as the dialogs build them, added to the main window and started by its Start item, against the
''' meter stand-in (stubs/meter).
''' </summary>
<Collection("App")>
Public Class IecTests

	''' <summary>
	''' A raw-TCP connection and an IEC device with the dialog's IEC line (300 baud 7E1); each variable
	''' given as "name=code:type" (type: Config VarDataType ID).
	''' </summary>
	Private Shared Function NewConnection(ByVal port As Integer, ByVal ParamArray vars As String()) As Connessione
		' ConnComOnTcp carries the serial-line traffic over TCP to the MeterStandIn process
		' listening on this local port.
		Dim c As New Connessione With {.Name = "IEC", .TipoConnessione = TipiConnessione.ConnComOnTcp, .HostRemoto = "127.0.0.1", .PortaRemota = port}
		c.Dispositivi.Add(NewDevice("Meter", vars))
		Return c
	End Function

	Private Shared Function NewDevice(ByVal name As String, ByVal ParamArray vars As String()) As Dispositivo
		' RefreshTime 60 keeps a device to one read cycle within most tests; the tests that need
		' repeated reads lower it to 1.
		Dim d As New Dispositivo With {.Name = name, .Attivo = True, .ProtocolType = ProtocolType.IEC, .Timeout = 2000, .RefreshTime = 60}
		With d.IecSerialParameters
			.BaudRate = 300
			.DataBits = 7
			.Parity = DriverIO.ParityEnum.Even
			.StopBits = DriverIO.StopBitEnum.One
		End With
		For Each v As String In vars
			' Splitting on both = and : turns "Energy=1.8.0:24" into Energy, 1.8.0 and 24, so
			' neither character may appear in a name or a code; the third part is the data type
			' ID.
			Dim p As String() = v.Split("="c, ":"c)
			d.Variabili.Add(New Variabile With {.Name = p(0), .Attivo = True, .Indirizzo = p(1), .TipoDati = CInt(p(2))})
		Next
		Return d
	End Function

	''' <summary>
	''' Opens the main window, adds the connection as Paste does, presses Start, runs the body, then
	''' presses Stop and closes the window.
	''' </summary>
	Private Shared Sub RunStarted(ByVal c As Connessione, ByVal body As Action)
		Dim app = TestHost.App()
		Using form = TestHost.ShowMain(app)
			' Simulation is switched off so Start drives the real connection; its previous state
			' is put back in Finally.
			Dim simulation As Boolean = form.msStrumentiSimulation.Checked
			form.msStrumentiSimulation.Checked = False
			form.AddConnessione(c)
			form.msStart.PerformClick()
			Try
				body()
			Finally
				' Stop, the restore and Close run even when the body's assertion fails, so the
				' next test finds the window closed.
				form.msStop.PerformClick()
				form.msStrumentiSimulation.Checked = simulation
				form.Close()
			End Try
		End Using
	End Sub


	''' <summary>The value the stand-in last answered for an IEC code (unit dropped).</summary>
	Private Shared Function Answer(ByVal meter As MeterStandIn, ByVal code As String) As String
		' The code is escaped so its dots match literally, and the group takes the text up to * or
		' ), which drops the unit: 1.8.0(00123.4*kWh) gives 00123.4. The last match is used, so
		' the newest answer counts; with no match at all, the index -1 throws.
		Dim m = Regex.Matches(meter.Text(), Regex.Escape(code) & "\(([^)*]*)[^)]*\)")
		Return m(m.Count - 1).Groups(1).Value
	End Function

	Private Shared Function Connected(ByVal d As Dispositivo) As Boolean
		' True only when every variable is Connesso; a device with no variables counts as
		' connected.
		Return d.Variabili.Cast(Of Variabile).All(Function(v) v.Status = StatoEnum.Connesso)
	End Function

	Private Shared Function Number(ByVal s As String) As Single
		' The meter writes a point as the decimal separator, hence the invariant culture; parsing
		' to Single lets Assert.Equal compare the result with the variable's value.
		Return Single.Parse(s, CultureInfo.InvariantCulture)
	End Function

	<Fact>
	Public Sub PollingReadsIecValuesWithR1()
		Dim port = TestHost.FreePort()
		Using meter As New MeterStandIn("--iec", port.ToString)
			Dim c = NewConnection(port, "Energy=1.8.0:24", "Voltage=32.7.0:23", "Serial=C.1.0:10")
			Dim d = c.Dispositivi(0)
			' The transcript from meter.Text() is the failure message, so a timeout shows the
			' whole exchange.
			RunStarted(c, Sub() Assert.True(WaitFor(Function() Connected(d)), meter.Text()))
			' Transcript lines spell control characters in angle brackets; this line shows an R1
			' read request for the first code.
			Assert.Contains("<SOH>R1<STX>1.8.0()", meter.Text())
			Assert.Equal(Number(Answer(meter, "1.8.0")), d.Variabili(0).Value)
			Assert.Equal(Number(Answer(meter, "32.7.0")), d.Variabili(1).Value)
			Assert.Equal("STANDIN0001", d.Variabili(2).Value)
		End Using
	End Sub

	<Fact>
	Public Sub ReadoutInPollingFillsTheVariables()
		Dim port = TestHost.FreePort()
		Using meter As New MeterStandIn("--iec", port.ToString)
			Dim c = NewConnection(port, "Energy=1.8.0:24", "Serial=C.1.0:10")
			Dim d = c.Dispositivi(0)
			d.Readout = True
			RunStarted(c, Sub() Assert.True(WaitFor(Function() Connected(d)), meter.Text()))
			' In IEC 62056-21, ACK followed by 000 asks for the normal procedure at 300 baud in
			' data readout mode, so no R1 requests follow and the values come from the readout
			' block.
			Assert.Contains("IEC <- <ACK>000<CR><LF>", meter.Text())
			Assert.DoesNotContain("<SOH>R1", meter.Text())
			Assert.Equal(Number(Answer(meter, "1.8.0")), d.Variabili(0).Value)
			Assert.Equal("STANDIN0001", d.Variabili(1).Value)
		End Using
	End Sub

	<Fact>
	Public Sub ModeESwitchesFromIecToHdlc()
		Dim port = TestHost.FreePort()
		Using meter As New MeterStandIn("--iec", port.ToString)
			Dim c = NewConnection(port)
			Dim d = c.Dispositivi(0)
			' NewDevice built an IEC device; switching it to DLMS over HDLC here means the session
			' opens in IEC and then changes over.
			d.ProtocolType = ProtocolType.DLMS
			d.Referencing = Cosem.ReferencingType.LN
			d.HdlcClientAddress = 16
			d.HdlcAddressSize = 1
			d.HdlcLogicalAddress = 1
			Dim v As New Variabile With {.Name = "Energy", .Attivo = True}
			' Logical name 1.0.1.8.0.255 with class 3 and attribute 2 is what the transcript
			' prints as GET 3/1.0.1.8.0.255/2.
			v.Element.LogicalName.Value = New Byte() {1, 0, 1, 8, 0, 255}
			v.Element.ClassID = 3
			v.Element.AttributeID = 2
			v.TipoDati = ProtocolDataType.TypeFloat64
			d.Variabili.Add(v)
			RunStarted(c, Sub() Assert.True(WaitFor(Function() Connected(d)), meter.Text()))
			Dim out = meter.Text()
			' An acknowledgement whose first character after ACK is 2 selects the HDLC protocol
			' procedure of mode E.
			Assert.Contains("IEC <- <ACK>2", out)
			' 06 is the DLMS double-long-unsigned tag, and the 11 characters are its four data
			' bytes written as XX XX XX XX. They are turned into a UInt32 and compared as a
			' Double, since the variable is Float64.
			Dim hex = Regex.Match(out, "GET 3/1\.0\.1\.8\.0\.255/2 -> 06 ([0-9A-F ]{11})").Groups(1).Value
			Assert.Equal(CDbl(Convert.ToUInt32(hex.Replace(" ", ""), 16)), v.Value)
		End Using
	End Sub

	<Fact>
	Public Sub IecWriteAfterP1PasswordIsReadBack()
		Dim port = TestHost.FreePort()
		Using meter As New MeterStandIn("--iec", port.ToString, "--password", "12345678")
			Dim c = NewConnection(port, "Serial=C.1.0:10")
			Dim d = c.Dispositivi(0)
			d.RefreshTime = 1
			' This is the same password the meter was started with, so the P1 step is accepted;
			' RefreshTime 1 lets the written value be read back within the wait.
			d.PasswordW5 = "12345678"
			Dim s = d.Variabili(0)
			RunStarted(c, Sub()
							  Assert.True(WaitFor(Function() Connected(d)), meter.Text())
							  Dim value As Object = "NEWSERIAL"
							  Assert.True(s.WriteValue(value))
							  Assert.True(WaitFor(Function() "NEWSERIAL".Equals(s.Value)), meter.Text())
						  End Sub)
			Dim out = meter.Text()
			' IndexOf gives -1 when the text is absent, so > 0 requires the P1 line; the W5 line
			' must come after it, so the password is sent before the write.
			Dim password = out.IndexOf("IEC <- <SOH>P1<STX>(12345678)")
			Assert.True(password > 0, out)
			Assert.True(out.IndexOf("IEC <- <SOH>W5<STX>C.1.0(NEWSERIAL)") > password, out)
		End Using
	End Sub

	<Fact>
	Public Sub ClockIsSetWhenTheMeterClockDrifts()
		Dim port = TestHost.FreePort()
		Using meter As New MeterStandIn("--iec", port.ToString)
			Dim c = NewConnection(port, "Time=0.9.1:27")
			Dim d = c.Dispositivi(0)
			d.RefreshTime = 1
			d.ClockVariableName = "Time"
			d.ClockDiffMin = 5
			d.EnableClockDiffMax = False
			Dim t = d.Variabili(0)
			' Seconds between the meter's time of day and ours.
			Dim drift As Func(Of Double) = Function()
											   ' The time-of-day difference is folded over
											   ' midnight: 23:59:58 against 00:00:02 is 86396 s
											   ' raw, and Min(86396, 86400 - 86396) gives 4.
											   Dim s = Math.Abs((CDate(t.Value).TimeOfDay - Now.TimeOfDay).TotalSeconds)
											   Return Math.Min(s, 86400 - s)
										   End Function
			RunStarted(c, Sub()
							  Assert.True(WaitFor(Function() Connected(d)), meter.Text())
							  Dim late As Object = Now.AddMinutes(-10)
							  t.WriteValue(late)
							  ' The write is read back 10 minutes late; the driver then sets the clock.
							  Assert.True(WaitFor(Function() Regex.Matches(meter.Text(), "W5<STX>0\.9\.1\(").Count = 2 AndAlso drift() < 5), meter.Text())
						  End Sub)
		End Using
	End Sub

	<Fact>
	Public Sub RefusedP1PasswordLeavesTheValueUnwritten()
		Dim port = TestHost.FreePort()
		Using meter As New MeterStandIn("--iec", port.ToString, "--password", "12345678")
			Dim c = NewConnection(port, "Serial=C.1.0:10")
			Dim d = c.Dispositivi(0)
			d.RefreshTime = 1
			' This password differs from the one the meter was started with.
			d.PasswordW5 = "00000000"
			Dim s = d.Variabili(0)
			RunStarted(c, Sub()
							  Assert.True(WaitFor(Function() Connected(d)), meter.Text())
							  Dim value As Object = "NEWSERIAL"
							  Assert.True(s.WriteValue(value))
							  ' The meter answers NAK; the session breaks off and the next one reads again.
							  Assert.True(WaitFor(Function() Regex.Matches(meter.Text(), "C\.1\.0\(STANDIN0001\)").Count >= 2), meter.Text())
							  ' Scrivi stays False after the refusal, and the final transcript
							  ' holds no W5 at all, so the write is not retried.
							  Assert.False(s.Scrivi)
						  End Sub)
			Dim out = meter.Text()
			Assert.Contains("IEC <- <SOH>P1<STX>(00000000)", out)
			Assert.DoesNotContain("W5", out)
			Assert.Equal("STANDIN0001", s.Value)
		End Using
	End Sub

	<Fact>
	Public Sub UnknownCodeMarksTheVariableErrore()
		Dim port = TestHost.FreePort()
		Using meter As New MeterStandIn("--iec", port.ToString)
			Dim c = NewConnection(port, "Unknown=9.9.9:24", "Serial=C.1.0:10")
			Dim d = c.Dispositivi(0)
			RunStarted(c, Sub()
							  ' Waiting on the second variable shows that the session goes on past
							  ' the unknown code; only that code is marked Errore after the
							  ' meter's (ER01) answer.
							  Assert.True(WaitFor(Function() d.Variabili(1).Status = StatoEnum.Connesso), meter.Text())
							  Assert.Equal(StatoEnum.Errore, d.Variabili(0).Status)
						  End Sub)
			Assert.Contains("(ER01)", meter.Text())
		End Using
	End Sub

	<Fact>
	Public Sub InactiveVariablesEndTheSessionWithABreak()
		Dim port = TestHost.FreePort()
		Using meter As New MeterStandIn("--iec", port.ToString)
			Dim c = NewConnection(port, "Energy=1.8.0:24")
			Dim d = c.Dispositivi(0)
			' With its only variable inactive, the device has nothing to read. The session ends
			' with the B0 break, no R1 is sent, and the device is not put in Errore.
			d.Variabili(0).Attivo = False
			RunStarted(c, Sub() Assert.True(WaitFor(Function() meter.Text().Contains("IEC <- <SOH>B0")), meter.Text()))
			Assert.DoesNotContain("<SOH>R1", meter.Text())
			Assert.NotEqual(StatoEnum.Errore, d.Status)
		End Using
	End Sub

	''' <summary>
	''' Runs body with the stand-in's modem port behind the COM8 pty (socat) and a COM8 connection whose
	''' device dials 0123456 through the modem.
	''' </summary>
	Private Shared Sub ThroughModem(ByVal body As Action(Of MeterStandIn, Connessione))
		Dim port = TestHost.FreePort()
		' COM8 is this pty (App.config).
		Dim link = Path.GetFullPath("ttyCOM8")
		Using meter As New MeterStandIn("--modem", port.ToString)
			' socat links a pty at ttyCOM8 in the working directory to the meter's TCP port, in
			' raw mode with echo off, so bytes pass through unchanged.
			Using socat = Process.Start(New ProcessStartInfo("socat", "pty,link=" & link & ",raw,echo=0 tcp:127.0.0.1:" & port) With {.UseShellExecute = False})
				Try
					' The link appears only once socat is running, so the test waits up to 5000 ms
					' before building the connection.
					Assert.True(WaitFor(Function() File.Exists(link), 5000))
					Dim c = NewConnection(port, "Energy=1.8.0:24", "Serial=C.1.0:10")
					' The connection from NewConnection is switched to COM port 8, with modem
					' dialling on its only device.
					c.TipoConnessione = TipiConnessione.ConnCOM
					c.PortaCOM = 8
					c.Dispositivi(0).ModemEnabled = True
					c.Dispositivi(0).ModemTelephon = "0123456"
					body(meter, c)
				Finally
					If Not socat.HasExited Then socat.Kill()
				End Try
			End Using
		End Using
	End Sub

	<Fact>
	Public Sub DialsThroughTheModemReadsAndHangsUp()
		ThroughModem(Sub(meter, c)
						 Dim d = c.Dispositivi(0)
						 RunStarted(c, Sub()
										   Assert.True(WaitFor(Function() Connected(d)), meter.Text())
										   Assert.True(WaitFor(Function() meter.Text().Contains("modem <- ATH")), meter.Text())
										   ' Searching only after the ATH line makes sure the OK
										   ' is the modem's reply to the hang-up and not to an
										   ' earlier command.
										   Assert.True(WaitFor(Function() meter.Text().Substring(meter.Text().IndexOf("modem <- ATH")).Contains("OK")), meter.Text())
									   End Sub)
						 Dim out = meter.Text()
						 Dim dial = out.IndexOf("modem <- ATE1DT0123456")
						 Assert.True(dial >= 0, out)
						 ' The order is checked: the dial command first, then CONNECT, and the IEC
						 ' B0 break before the +++ escape.
						 Assert.True(out.IndexOf("CONNECT") > dial, out)
						 Assert.True(out.IndexOf("IEC <- <SOH>B0") < out.IndexOf("modem <- +++"), out)
						 Assert.Equal(Number(Answer(meter, "1.8.0")), d.Variabili(0).Value)
						 Assert.Equal("STANDIN0001", d.Variabili(1).Value)
					 End Sub)
	End Sub

	''' <summary>After each hang-up polling goes on, so every device on the modem is dialled again.</summary>
	<Fact>
	Public Sub RedialsEachModemDeviceEveryReadInterval()
		ThroughModem(Sub(meter, c)
						 Dim d = c.Dispositivi(0)
						 ' A second IEC device on the same modem line, with its own number, is
						 ' read through its time code.
						 Dim d2 = NewDevice("Meter2", "Time=0.9.1:27")
						 d2.ModemEnabled = True
						 d2.ModemTelephon = "0654321"
						 c.Dispositivi.Add(d2)
						 d.RefreshTime = 1
						 d2.RefreshTime = 1
						 ' Counts the dial commands sent for one number in the transcript.
						 Dim calls As Func(Of String, Integer) = Function(n) Regex.Matches(meter.Text(), "modem <- ATE1DT" & n).Count
						 RunStarted(c, Sub()
										   Assert.True(WaitFor(Function() Connected(d2)), meter.Text())
										   ' The meter's time of day, read again on the next call.
										   Dim first = d2.Variabili(0).Value
										   ' Each number dialled at least twice, plus a changed
										   ' time value, shows that polling resumed after each
										   ' hang-up; 30000 ms allows for several calls in turn.
										   Assert.True(WaitFor(Function() calls("0123456") >= 2 AndAlso calls("0654321") >= 2 AndAlso Not first.Equals(d2.Variabili(0).Value), 30000), meter.Text())
										   ' Stop does not wait for a hang-up, so the calls are let end first.
										   d.RefreshTime = 60
										   d2.RefreshTime = 60
										   Assert.True(WaitFor(Function() d.IsWaiting AndAlso d2.IsWaiting), meter.Text())
									   End Sub)
						 ' Each completed call ends with ATH, and at least three are required in
						 ' the whole transcript.
						 Assert.True(Regex.Matches(meter.Text(), "modem <- ATH").Count >= 3, meter.Text())
					 End Sub)
	End Sub

End Class
