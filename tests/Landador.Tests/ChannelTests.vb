Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Landador.DriverIO
Imports Landador.Driver.DataLink

Public Class ChannelTests

	''' <summary>
	''' Turns hex pairs separated by single spaces into bytes, the form every frame constant here is
	''' written in.
	''' </summary>
	Private Shared Function Hex(ByVal text As String) As Byte()
		Return text.Split(" "c).Select(Function(h) Convert.ToByte(h, 16)).ToArray()
	End Function

	' Client 16 (one byte) to server upper 1, lower 17 (two bytes), as HdlcProtocol addresses them.
	Private Shared ReadOnly Client As New HdlcFrame.FrameAddress(16, 0, 1)
	Private Shared ReadOnly Server As New HdlcFrame.FrameAddress(1, 17, 2)

	Private Const IFrame As String = "7E A0 1A 02 23 21 10 E6 70 E6 E6 00 C0 01 C1 00 03 01 01 01 08 00 FF 02 00 E7 F7 7E"

	<Fact>
	Public Sub HdlcSnrmAndIFrameBuildToTheirBytesAndParseBack()
		Dim snrm As New HdlcFrame With {.Kind = HdlcFrame.FrameKind.SNRM, .SrcAddress = Client, .DstAddress = Server, .PollFinal = True}
		Assert.Equal(Hex("7E A0 08 02 23 21 93 BD 64 7E"), snrm.Bytes)

		Dim i As New HdlcFrame With {.Kind = HdlcFrame.FrameKind.I, .SrcAddress = Client, .DstAddress = Server, .PollFinal = True}
		i.Data.AddRange(Hex("E6 E6 00 C0 01 C1 00 03 01 01 01 08 00 FF 02 00"))
		Assert.Equal(Hex(IFrame), i.Bytes)

		' Parsing the built bytes must give back the kind, both addresses in their own places and
		' the data; Segmented reads False because it was never set when building.
		Dim back As New HdlcFrame(Hex(IFrame))
		Assert.Equal(HdlcFrame.FrameKind.I, back.Kind)
		Assert.Equal(Server, back.DstAddress)
		Assert.Equal(Client, back.SrcAddress)
		Assert.Equal(i.Data, back.Data)
		Assert.False(back.Segmented)
		Assert.Equal(HdlcFrame.FrameKind.SNRM, New HdlcFrame(snrm.Bytes).Kind)
	End Sub

	<Fact>
	Public Sub SequenceNumbersAndSegmentBitSurviveARoundTrip()
		Dim i As New HdlcFrame With {.Kind = HdlcFrame.FrameKind.I, .SrcAddress = Server, .DstAddress = Client,
			.SendSequenceNr = 3, .ReceiveSequenceNr = 5, .Segmented = True}
		i.Data.AddRange({&HE6, &HE7, &H0, &HC4})
		Dim bytes = i.Bytes
		' With Segmented set, the byte after the opening flag must be &HA8, where the unsegmented
		' frames above have &HA0.
		Assert.Equal(&HA8, CInt(bytes(1)))
		Dim back As New HdlcFrame(bytes)
		Assert.True(back.Segmented)
		' PollFinal was never set here, so it must read back False beside the set segment bit.
		Assert.False(back.PollFinal)
		Assert.Equal(3, CInt(back.SendSequenceNr))
		Assert.Equal(5, CInt(back.ReceiveSequenceNr))
	End Sub

	<Fact>
	Public Sub FrameWithABadFcsIsRefused()
		Dim bytes = Hex(IFrame)
		' The last byte is the closing flag, so Length - 3 is the first of the two FCS bytes;
		' flipping its low bit keeps the frame's shape but breaks the check.
		bytes(bytes.Length - 3) = bytes(bytes.Length - 3) Xor CByte(1)
		' ThrowsAny accepts any exception type, so only the message is checked, and it must name
		' the FCS.
		Dim ex = Assert.ThrowsAny(Of Exception)(Function() New HdlcFrame(bytes))
		Assert.Contains("FCS", ex.Message)
	End Sub

	<Fact>
	Public Sub CheckIncomingDataTellsShortIncompleteAndCompleteApart()
		Dim frame = Hex(IFrame)
		' As the asserts pair them, -3 means too few bytes to read the length, -1 a known length
		' with bytes missing, and -2 a whole frame; the length field &H1A = 26 counts every byte
		' of the 28 except the two flags.
		Assert.Equal(-3, HdlcFrame.CheckIncomingData(frame.Take(2).ToArray()))
		Assert.Equal(-1, HdlcFrame.CheckIncomingData(frame.Take(20).ToArray()))
		Assert.Equal(-2, HdlcFrame.CheckIncomingData(frame))

		Dim wrapper = Hex("00 01 00 01 00 10 00 05 C4 01 C1 00 09")
		Assert.Equal(-3, WrapperTCP.CheckIncomingData(wrapper.Take(9).ToArray()))
		Assert.Equal(-1, WrapperTCP.CheckIncomingData(wrapper.Take(12).ToArray()))
		Assert.Equal(-2, WrapperTCP.CheckIncomingData(wrapper))

		' Only the channel's CheckIncomingData delegate is taken; the channel is built but never
		' connected.
		Dim check = New ChannelConserethOnTcp(New TCPParameters("127.0.0.1", 1)).CheckIncomingData
		Dim consereth = Hex("03 00 05 C4 01 C1 00 09")
		Assert.Equal(-3, check(consereth.Take(3).ToArray()))
		Assert.Equal(-1, check(consereth.Take(6).ToArray()))
		Assert.Equal(-2, check(consereth))

		' An IEC data block of six characters: STX (5) ETX and its BCC.
		Dim iec = Landador.Driver.IEC62056_21.CheckIncomingData(ChrW(2) & "(5)" & ChrW(3) & "7", New Landador.Driver.Dispositivo)
		Assert.Equal(-2, iec)
	End Sub

	<Fact>
	Public Sub ParityEvenSetsTheEighthBitAndParityRemoveClearsIt()
		Dim bytes = Text.Encoding.ASCII.GetBytes("/?!" & vbCrLf)
		' Even parity works per byte: '/' is &H2F with five one bits, so bit 7 is set to make the
		' count even, giving &HAF; '?' (&H3F, six ones) and '!' (&H21, two) stay as they are, and
		' CR (&H0D, three) becomes &H8D.
		ChannelPh.ParityEven(bytes)
		Assert.Equal(Hex("AF 3F 21 8D 0A"), bytes)
		ChannelPh.ParityRemove(bytes)
		Assert.Equal("/?!" & vbCrLf, Text.Encoding.ASCII.GetString(bytes))
	End Sub

	''' <summary>
	''' A one-connection server on 127.0.0.1 running serve on the accepted socket.
	''' </summary>
	Private Shared Function Listen(ByVal serve As Action(Of Socket)) As Integer
		' Port 0 lets the system pick a free port, which is read back from LocalEndpoint once
		' Start has bound it.
		Dim listener As New TcpListener(IPAddress.Loopback, 0)
		listener.Start()
		' The thread accepts one connection, runs serve, closes the socket through Using and stops
		' listening; as a background thread it cannot keep the test process alive.
		Dim t As New Thread(Sub()
								Using s = listener.AcceptSocket()
									serve(s)
								End Using
								listener.Stop()
							End Sub)
		t.IsBackground = True
		t.Start()
		Return CType(listener.LocalEndpoint, IPEndPoint).Port
	End Function

	Private Shared Function Connected(ByVal channel As ChannelPh) As ChannelPh
		Dim ready As New ManualResetEventSlim
		' The callback is hooked before Connect so that a connection made at once is not missed.
		channel.ConnectedCallback = Sub(s, e) ready.Set()
		channel.Connect()
		Assert.True(ready.Wait(5000))
		Return channel
	End Function

	<Fact>
	Public Sub TcpSendAndReceiveWaitsForTheWholeFrameAcrossAPause()
		Dim reply = Hex(IFrame)
		Dim request As Byte() = Nothing
		Dim port = Listen(Sub(s)
							  Dim buffer(99) As Byte
							  request = buffer.Take(s.Receive(buffer)).ToArray()
							  s.Send(reply.Take(10).ToArray())
							  ' With HdlcFrame.CheckIncomingData the first 10 bytes read as
							  ' incomplete, so the channel must keep waiting through the pause
							  ' instead of passing on part of a frame.
							  Thread.Sleep(300)
							  s.Send(reply.Skip(10).ToArray())
							  Thread.Sleep(500)
						  End Sub)
		Dim channel = Connected(New ChannelSerialOnTcp(New TCPParameters("127.0.0.1", port)))
		channel.CheckIncomingData = AddressOf HdlcFrame.CheckIncomingData
		' A 2000 ms timeout is well beyond the 300 ms gap, so the pause must not end the exchange.
		channel.SetTimeout(2000)
		Dim received As Byte() = Nothing
		Dim done As New ManualResetEventSlim
		channel.DataReceivedCallback = Sub(s, e)
										   received = e.Bytes
										   done.Set()
									   End Sub
		channel.SendAndReceive(Hex("7E A0 08 02 23 21 93 BD 64 7E"))
		' SendAndReceive returns before the reply arrives, leaving the channel in Sending until
		' the whole frame is in; after that it is back to Idle.
		Assert.Equal(ConnectionStates.Sending, channel.State)
		Assert.True(done.Wait(5000))
		Assert.Equal(reply, received)
		Assert.Equal(Hex("7E A0 08 02 23 21 93 BD 64 7E"), request)
		Assert.Equal(ConnectionStates.Idle, channel.State)
		channel.Disconnect()
	End Sub

	<Fact>
	Public Sub SilentPeerGivesATimeoutThatAlsoDropsTheHdlcLink()
		Dim port = Listen(Sub(s)
							  Dim buffer(99) As Byte
							  s.Receive(buffer)
							  Dim ua As New HdlcFrame With {.Kind = HdlcFrame.FrameKind.UA, .SrcAddress = Server, .DstAddress = Client, .PollFinal = True}
							  s.Send(ua.Bytes)
							  s.Receive(buffer)
							  Thread.Sleep(1500)
						  End Sub)
		Dim channel = Connected(New ChannelSerialOnTcp(New TCPParameters("127.0.0.1", port)))
		channel.CheckIncomingData = AddressOf HdlcFrame.CheckIncomingData
		channel.SetTimeout(300)
		Dim link As New HdlcProtocol(channel, New HdlcParameters With {.ClientMACAddress = 16, .ServerAddressSize = 2,
			.ServerUpperMACAddressValue = 1, .ServerLowerMACAddressValue = 17, .MaxInfoFieldLengthTransmit = 128})
		Dim linkUp As New ManualResetEventSlim
		link.ConnectCon = Sub(s, e) linkUp.Set()
		Dim timedOut As New ManualResetEventSlim
		' Because it starts at NRM, stateSeen only becomes NDM if the link has already dropped by
		' the time the owner's handler runs.
		Dim stateSeen As DataLinkState = DataLinkState.NRM
		' The owner's handler, set after the link's own as Connessione does.
		channel.TimeoutCallback = Sub(s, e)
									  stateSeen = link.State
									  timedOut.Set()
								  End Sub
		link.ConnectReq()
		Assert.True(linkUp.Wait(5000))
		Assert.Equal(DataLinkState.NRM, link.State)
		link.DataReq({&HC0, &H1, &HC1})
		Assert.True(timedOut.Wait(5000))
		Assert.Equal(DataLinkState.NDM, stateSeen)
		Assert.Equal(ConnectionStates.Idle, channel.State)
		channel.Disconnect()
	End Sub

	<Fact>
	Public Sub PeerClosingTheSocketIsReportedAsSocketDisconnected()
		Dim port = Listen(Sub(s)
							  Dim buffer(99) As Byte
							  ' After one read, the Using block in Listen closes the socket, and
							  ' the channel has to report this through ErrorCallback.
							  s.Receive(buffer)
						  End Sub)
		Dim channel = Connected(New ChannelSerialOnTcp(New TCPParameters("127.0.0.1", port)))
		Dim message As String = Nothing
		Dim failed As New ManualResetEventSlim
		channel.ErrorCallback = Sub(s, e)
									message = e.Message
									failed.Set()
								End Sub
		channel.SendAndReceive({&H1})
		Assert.True(failed.Wait(5000))
		Assert.Contains("Socket Disconnected", message)
		Assert.False(DirectCast(channel, ChannelSerialOnTcp).SocketConnected())
	End Sub

End Class
