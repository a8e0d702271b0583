Imports System.Reflection
Imports System.Windows.Forms
Imports Landador.Driver
Imports Landador.Driver.DataLink

''' <summary>
''' The DLMS decoder window as the toolbar's Decode button opens it (shown after Ctrl+T three times
''' in the log pane), and the IEC window as the DLMS window's Decode IEC button opens it; input set,
''' Decode clicked, output read.
''' </summary>
<Collection("App")>
Public Class DecoderTests

	''' <summary>
	''' Types the hex into the decoder window, clicks Decode and returns whatever text the output
	''' box then holds; all the DLMS-window tests go through it.
	''' </summary>
	Private Shared Function Decode(ByVal form As Landador.frmDecodeDLMS, ByVal input As String) As String
		form.txtInput.Text = input
		form.btnDecode.PerformClick()
		' Lets work that the click queued on the message loop finish before the output box is
		' read.
		Application.DoEvents()
		Return form.txtOutput.Text
	End Function

	<Fact>
	Public Sub ToolbarDecodeOpensAndDecodesAnHdlcGetRequest()
		Dim app = TestHost.App()
		' Starts from a new project, so the connection added below is the first node of the tree
		' and its device is that node's first child.
		app.Progetto = New Project()
		' I-frame from client 16 to server 1/17: LLC E6 E6 00, GET-Request-Normal of 1.0.1.8.0.255 (class 3) attribute 2
		Dim frame As New HdlcFrame With {.Kind = HdlcFrame.FrameKind.I, .PollFinal = True,
			.DstAddress = New HdlcFrame.FrameAddress(1, 17, 2), .SrcAddress = New HdlcFrame.FrameAddress(16, 0, 1)}
		frame.Data.AddRange({&HE6, &HE6, &H0, &HC0, &H1, &HC1, &H0, &H3, &H1, &H0, &H1, &H8, &H0, &HFF, &H2, &H0})
		Using main As New Landador.Finestre.frmMain(app)
			app.FormMain = main
			main.Show()
			Dim conn As New Connessione With {.Name = "C1", .TipoConnessione = TipiConnessione.WrapperTCP}
			conn.Dispositivi.Add(New Dispositivo With {.Name = "M1", .ProtocolType = ProtocolType.DLMS})
			main.AddConnessione(conn)
			' Selecting the device node is what later ties the decoder window to that device.
			main.TV.SelectedNode = main.TV.Nodes(0).Nodes(0)
			' OnKeyDown is protected on Control, so reflection is the only way to send the key to
			' the logger's control as if it were typed.
			Dim keyDown = GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance)
			For i = 1 To 3
				keyDown.Invoke(main.ctlLogger.Control, {New KeyEventArgs(Keys.Control Or Keys.T)})
			Next
			' The Decode toolbar button must be visible after the three Ctrl+T presses before it
			' can be clicked.
			Assert.True(main.tsDecode.Visible)
			main.tsDecode.PerformClick()
			' Single fails if no decoder window or more than one is open, so this also checks that
			' the click opened exactly one.
			Dim form = Application.OpenForms.OfType(Of Landador.frmDecodeDLMS).Single
			Try
				Assert.Same(conn.Dispositivi(0), form.Dispositivo)
				' BitConverter writes the bytes as dash-separated hex, turned into the
				' space-separated form the other tests type by hand.
				Dim output = Decode(form, BitConverter.ToString(frame.Bytes).Replace("-", " "))
				Assert.Contains("HDLC Frame: I", output)
				Assert.Contains("GetRequest: type Normal", output)
				Assert.Contains("ClassId: Register (3)", output)
				Assert.Contains("(1.0.1.8.0.255)", output)
				Assert.Contains("AttributeId: 2", output)
			Finally
				form.Close()
				' The flag is put back on the shared app object before the main window closes, so
				' later tests of the collection do not start with it.
				app.TestDebug = False
				main.Close()
			End Try
		End Using
	End Sub

	<Fact>
	Public Sub WrapperGetResponseDecodesToItsValue()
		Using form As New Landador.frmDecodeDLMS(TestHost.App())
			form.Show()
			' A wrapper header whose length field, 9, matches the nine APDU bytes that follow.
			Dim output = Decode(form, "00 01 00 01 00 10 00 09 C4 01 C1 00 06 00 00 00 7B")
			Assert.Contains("GetResponse: type Normal", output)
			Assert.Contains("Value: 123 (0000007B)", output)
			form.Close()
		End Using
	End Sub

	''' <summary>The AES-GCM example of the DLMS Green Book: glo-get-request of the clock's time.</summary>
	<Fact>
	Public Sub CipheredWrapperDecodesWithTheDeviceKeys()
		Dim disp As New Dispositivo With {.Security = Cosem.Security.AuthenticationEncryption,
			.SystemTitleStringByte = "4D4D4D0000BC614E", .BlockCipherKeyStringByte = "000102030405060708090A0B0C0D0E0F",
			.AuthenticationKeyStringByte = "D0D1D2D3D4D5D6D7D8D9DADBDCDDDEDF"}
		' The device's system title and keys set here are what let the ciphered APDU be decrypted.
		Using form As New Landador.frmDecodeDLMS(TestHost.App()) With {.Dispositivo = disp}
			form.Show()
			Dim output = Decode(form, "00 01 00 10 00 01 00 20 C8 1E 30 01 23 45 67 41 13 12 FF 93 5A 47 56 68 27 C4 67 BC 7D 82 5C 3B E4 A7 7C 3F CC 05 6B 6B")
			Assert.Contains("GetRequest: type Normal", output)
			Assert.Contains("(0.0.1.0.0.255)", output)
			Assert.Contains("ValueDecrypted: C0-01-00-00-08-00-00-01-00-00-FF-02-00", output)
			' the sample AssociationRequest, its user information ciphered; the system title's 00 bytes cut nothing
			form.cmbComandi.SelectedIndex = 1
			' Picking a sample in the combo refills the output without a Decode click, so the text
			' box is read directly.
			Assert.Contains("CallingAPTitle: MMM", form.txtOutput.Text)
			Assert.Contains("ProposedConformance", form.txtOutput.Text)
			form.Close()
		End Using
	End Sub

	<Fact>
	Public Sub MalformedFrameGivesTheDecoderError()
		Using form As New Landador.frmDecodeDLMS(TestHost.App())
			form.Show()
			' SNRM with a wrong FCS
			Assert.StartsWith("System.Exception: Wrong HDLC FCS", Decode(form, "7E A0 0A 00 02 00 23 21 93 00 00 7E"))
			' The same response with the length field set to 5 while nine bytes follow; the output
			' keeps the wrapper header line it had already written and ends with the error.
			Assert.StartsWith("Wrapped TCP", Decode(form, "00 01 00 01 00 10 00 05 C4 01 C1 00 06 00 00 00 7B"))
			Assert.EndsWith("Illegal Wrapper length 5", form.txtOutput.Text)
			form.Close()
		End Using
	End Sub

	<Fact>
	Public Sub IecReadoutWithParityDecodesToItsLines()
		Dim bytes = Text.Encoding.ASCII.GetBytes(ChrW(2) & "1.8.0(001234.5*kWh)" & vbCrLf & "!" & vbCrLf & ChrW(3) & "Z")
		' The array is passed in and no result is kept, so the parity is expected to be set on
		' these bytes themselves.
		Landador.DriverIO.ChannelPh.ParityEven(bytes)
		Using dlms As New Landador.frmDecodeDLMS(TestHost.App())
			dlms.Show()
			dlms.btnDecodeIEC.PerformClick()
			Dim iec = Application.OpenForms.OfType(Of Landador.frmDecodeIEC).Single
			Try
				' Checked before decoding so the IEC window strips the parity bits and reads plain
				' ASCII.
				iec.chkTogliParity.Checked = True
				iec.txtInput.Text = BitConverter.ToString(bytes).Replace("-", " ")
				iec.btnDecode.PerformClick()
				Application.DoEvents()
				' The control characters show as bracketed tags, and the final byte after ETX
				' shows as [BCC].
				Assert.Equal({"[STX]1.8.0(001234.5*kWh)", "!", "[ETX][BCC]"}, iec.txtOutput.Text.Split({vbCrLf}, StringSplitOptions.None))
				' the decode also puts its text on the clipboard
				Assert.Equal(iec.txtOutput.Text, Clipboard.GetText)
			Finally
				iec.Close()
				dlms.Close()
			End Try
		End Using
	End Sub

End Class
