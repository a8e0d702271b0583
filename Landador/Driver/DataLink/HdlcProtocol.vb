Imports Landador.Driver.DataLink

Namespace Driver.DataLink

Friend Class HdlcProtocol
    Inherits DataLink

    Public Const DefaultInfoFieldLength As Integer = 128
    Public Const DefaultWindowSize As UInt32 = 1

    Public Const MinInfoFieldLength As Integer = 32

    ''' <summary>
    ''' Largest information field per setup version, matching the one-byte and two-byte length
    ''' encodings of HdlcNegotiation.
    ''' </summary>
    Public Const MaxInfoFieldLengthVersion0 As Integer = 255
    Public Const MaxInfoFieldLengthVersion1 As Integer = 2030

    Public Const MinWindowSize As UInt32 = 1
    Public Const MaxWindowSize As UInt32 = 1000

    Private mLocalAddress As HdlcFrame.FrameAddress
    Private mRemoteAddress As HdlcFrame.FrameAddress

    Private ReadOnly mLLCRequestPrefix() As Byte = {&HE6, &HE6, &H0}
    Private ReadOnly mLLCResponsePrefix() As Byte = {&HE6, &HE7, &H0}

    ''' <summary>
    ''' The UA answer updates this object in place, so later segmentation uses the negotiated
    ''' transmit length.
    ''' </summary>
    Private ReadOnly mNegotiation As HdlcNegotiation

    Private mReceiveSequenceNr As Byte
    Private mSendSequenceNr As Byte
    ''' <summary>
    ''' mOutData is the current request and mOutIndex the next byte to send. mOutIndex below the
    ''' length means segments are still pending.
    ''' </summary>
    Private mOutData() As Byte
    Private mOutIndex As Integer

    ''' <summary>
    ''' Collects reply information fields across segments and is cleared by each DataReq.
    ''' </summary>
    Private ReadOnly mInData As New List(Of Byte)

    ' se cliccato annulla -> chiudere!!!
    Private mDisconnectRequest As Boolean = False
    ''' <summary>
    ''' Set once DISC has gone out; the next received frame of any kind then completes the
    ''' disconnect.
    ''' </summary>
    Private mDisconnectRequestSended As Boolean = False


    Public Sub New(ByVal channelPh As DriverIO.ChannelPh, ByVal parameters As HdlcParameters)
        MyBase.New(channelPh)

        With parameters
            ' instanzio un oggetto Negoziazione
            mLocalAddress = New HdlcFrame.FrameAddress(.ClientMACAddress, 0, 1)
            mRemoteAddress = New HdlcFrame.FrameAddress(.ServerUpperMACAddressValue, .ServerLowerMACAddressValue, .ServerAddressSize)
            ' Negotiation starts from the caller's requested values.
            mNegotiation = New HdlcNegotiation(.SetupVersion, .UseFrameSize, _
                .MaxInfoFieldLengthReceive, .MaxInfoFieldLengthTransmit, .WindowSizeReceive, .WindowSizeTransmit)
        End With

        ' connect channel callbacks
        mChannelPh.DataReceivedCallback = AddressOf DataReceived
        ' A channel error or timeout drops the link to NDM without a callback to the upper layer,
        ' so the next DataReq is ignored until ConnectReq succeeds.
        mChannelPh.ErrorCallback = AddressOf channelErrorCallback
        mChannelPh.TimeoutCallback = AddressOf timeoutCallback

    End Sub

    ''' <summary>
    ''' A deferred disconnect takes precedence: the received bytes are dropped and DISC is sent.
    ''' Every exception in the handler after link setup puts the state back to NRM and is reported
    ''' through OnError.
    ''' </summary>
    Protected Overrides Sub DataReceived(ByVal sender As Object, ByVal e As DriverIO.DataEventArgs)
        ' The disconnect was deferred while the channel was sending. The frame just received is
        ' discarded unparsed, and DISC goes out instead.
        If mDisconnectRequest = True Then
            mDisconnectRequest = False
            Me.DisconnectReq()
        Else
            Dim frame As HdlcFrame = Nothing
            Try
                frame = New HdlcFrame(e.Bytes)
                OnLog(frame.ToString, False)
                With frame

                    ' In NDM the only acceptable frame is the UA answering SNRM.
                    If mState = DataLinkState.NDM Then
                        ' verify if UA (or DM) received
                        If .Kind <> HdlcFrame.FrameKind.UA Then
                            throwDataLinkException("Unexpected response to SNRM frame")
                        Else
                            ' verify negotiation
                            If .Data.Count > 0 Then
                                Dim n As New HdlcNegotiation(.Data)
                                OnLog(n.ToString, False)
                                With mNegotiation
                                    ' Only nonzero values replace the requested ones. A parameter
                                    ' missing from the UA still carries the decoder's default of
                                    ' 128 or 1, and so overrides the request.
                                    If n.MaxInfoFieldLengthReceive > 0 Then .MaxInfoFieldLengthReceive = n.MaxInfoFieldLengthReceive
                                    If n.MaxInfoFieldLengthTransmit > 0 Then .MaxInfoFieldLengthTransmit = n.MaxInfoFieldLengthTransmit
                                    If n.WindowSizeReceive > 0 Then .WindowSizeReceive = n.WindowSizeReceive
                                    If n.WindowSizeTransmit > 0 Then .WindowSizeTransmit = n.WindowSizeTransmit
                                End With
                            End If
                            ' Each link setup restarts both sequence numbers at 0.
                            mReceiveSequenceNr = 0
                            mSendSequenceNr = 0
                            mState = DataLinkState.NRM
                            OnConnectCon()
                        End If

                    Else
                        ' After DISC, whatever frame arrives ends the link without its kind being
                        ' checked.
                        If mDisconnectRequestSended Then
                            mDisconnectRequestSended = False
                            mState = DataLinkState.NDM
                            OnDisconnectCon()
                        Else
                            Select Case .Kind
                                ' DM or UA while in NRM means the peer has dropped the link.
                                Case HdlcFrame.FrameKind.DM, HdlcFrame.FrameKind.UA
                                    mState = DataLinkState.NDM
                                    OnDisconnectCon()

                                Case HdlcFrame.FrameKind.RR
                                    ' verifica ultimo I frame trasmesso
                                    If .ReceiveSequenceNr <> mSendSequenceNr Then
                                        throwDataLinkException("RRR synch lost")
                                    End If
                                    sendData()

                                ' RNR is only checked and nothing is sent, so the link waits for
                                ' another frame.
                                Case HdlcFrame.FrameKind.RNR
                                    ' verifica ultimo I frame trasmesso
                                    If .ReceiveSequenceNr <> mSendSequenceNr Then
                                        throwDataLinkException("RNR synch lost")
                                    End If

                                Case HdlcFrame.FrameKind.I
                                    ' A reply while request segments are still unsent is rejected.
                                    If mOutIndex < mOutData.Length Then
                                        ' arrivo un frame in risposta a frame multipli
                                        ' non ancora trasmessi
                                        throwDataLinkException("unexpected I frame")
                                    End If
                                    ' verify if SendSequenceNr = ReceiveSequenceNr
                                    If .SendSequenceNr <> mReceiveSequenceNr Then
                                        throwDataLinkException("IS synch lost")
                                    End If
                                    ' verifica ultimo I frame trasmesso
                                    If .ReceiveSequenceNr <> mSendSequenceNr Then
                                        throwDataLinkException("IR synch lost")
                                    End If
                                    ' incrementa ReceiveSequenceNr
                                    If mReceiveSequenceNr = &H7 Then
                                        mReceiveSequenceNr = &H0
                                    Else
                                        mReceiveSequenceNr += 1
                                    End If
                                    mInData.AddRange(.Data)
                                    ' More segments follow, so RR carrying the updated receive
                                    ' number asks for the next one.
                                    If .Segmented Then
                                        ' send receive ready (RR) to Meter
                                        Me.sendRR()
                                    Else
                                        ' verify the presence of LLCResponsePrefix
                                        If (mInData.Count < 3) OrElse _
                                                (mInData(0) <> mLLCResponsePrefix(0)) OrElse _
                                                (mInData(1) <> mLLCResponsePrefix(1)) OrElse _
                                                (mInData(2) <> mLLCResponsePrefix(2)) Then
                                            throwDataLinkException("LLC prefix missing in Response")
                                        End If
                                        ' remove the LLC prefix
                                        mInData.RemoveAt(0)
                                        mInData.RemoveAt(0)
                                        mInData.RemoveAt(0)
                                        OnDataInd(mInData.ToArray)
                                    End If

                                Case Else
                                    throwDataLinkException("Unexpected frame kind")
                            End Select
                        End If
                    End If

                End With
            Catch ex As Exception
                ' A protocol error after link setup leaves the link in NRM, so no new SNRM is sent
                ' for the next request.
                If mState <> DataLinkState.NDM Then mState = DataLinkState.NRM
                OnError(ex.Message)
            End Try
            ' The frame is disposed after both success and failure.
            If frame IsNot Nothing Then frame.Dispose() : frame = Nothing
        End If
    End Sub

    Private Sub channelErrorCallback(ByVal sender As Object, ByVal e As DriverIO.MsgEventArgs)
        mState = DataLinkState.NDM
    End Sub

    Private Sub timeoutCallback(ByVal sender As Object, ByVal e As EventArgs)
        mState = DataLinkState.NDM
    End Sub

    Public Overrides Sub ConnectReq()
        ' Only valid from NDM. The state stays NDM until the UA arrives in DataReceived.
        If mState = DataLinkState.NDM Then
            mDisconnectRequest = False ' reset
            mDisconnectRequestSended = False ' reset
            Dim frame As New HdlcFrame
            With frame
                .Kind = HdlcFrame.FrameKind.SNRM
                .SrcAddress = mLocalAddress
                .DstAddress = mRemoteAddress
                .PollFinal = True
                With .Data
                    ' Empty when UseFrameSize is False, so the SNRM then has no information field.
                    .AddRange(mNegotiation.Bytes)
                End With
                Dim text As String = .ToString & ControlChars.CrLf & mNegotiation.ToString
                OnLog(text, True)
            End With
            internalSend(frame)
            frame.Dispose()
            frame = Nothing
        End If

    End Sub

    Public Overrides Sub DisconnectReq() ' indicate whether expedited delivery is required
        If mState = DataLinkState.NRM Then

            ' DISC cannot go out mid-exchange, so it is deferred to the next DataReceived call.
            If mChannelPh.State = DriverIO.ConnectionStates.Sending Then
                mDisconnectRequest = True
            Else
                Dim frame As New HdlcFrame
                With frame
                    .Kind = HdlcFrame.FrameKind.DISC
                    .SrcAddress = mLocalAddress
                    .DstAddress = mRemoteAddress
                    .PollFinal = True
                    OnLog(.ToString, True)
                End With
                mDisconnectRequestSended = True
                internalSend(frame)
                frame.Dispose()
                frame = Nothing
            End If
        End If
    End Sub

    Public Overrides Sub DataReq(ByVal outData() As Byte)
        ' Ignored unless the link is in NRM, with no error raised.
        If mState = DataLinkState.NRM Then
            mInData.Clear()
            mOutData = outData
            mOutIndex = 0
            sendData()
        End If
    End Sub

    Private Sub sendData() ' send I frame
        Dim frame As New HdlcFrame
        With frame
            .Kind = HdlcFrame.FrameKind.I
            .SrcAddress = mLocalAddress
            .DstAddress = mRemoteAddress
            .ReceiveSequenceNr = mReceiveSequenceNr
            .SendSequenceNr = mSendSequenceNr
            .PollFinal = True
            ' add LLC prefix
            If mOutIndex = 0 Then .Data.AddRange(mLLCRequestPrefix)
            ' add data
            While mOutIndex < mOutData.Length AndAlso .Data.Count < mNegotiation.MaxInfoFieldLengthTransmit
                .Data.Add(mOutData(mOutIndex))
                mOutIndex += 1
            End While
            .Segmented = (mOutData.Length - mOutIndex) > 0
            ' aumenta mSendSequenceNr
            If mSendSequenceNr = &H7 Then
                mSendSequenceNr = &H0
            Else
                mSendSequenceNr += 1
            End If
            OnLog(.ToString, True)
        End With
        internalSend(frame)
        frame.Dispose()
        frame = Nothing
    End Sub

    Private Sub sendRR() ' send RR frame
        Dim frame As New HdlcFrame
        With frame
            .Kind = HdlcFrame.FrameKind.RR
            .Segmented = False
            .SrcAddress = mLocalAddress
            .DstAddress = mRemoteAddress
            .ReceiveSequenceNr = mReceiveSequenceNr
            .SendSequenceNr = mSendSequenceNr
            .PollFinal = True
            OnLog(.ToString, True)
        End With
        internalSend(frame)
        frame.Dispose()
        frame = Nothing
    End Sub

    Private Sub internalSend(ByVal f As HdlcFrame)
        Try
            ' Nothing is sent unless the channel is Idle. PollFinal frames use SendAndReceive, so
            ' the answer comes back through DataReceived.
            If mChannelPh.State = DriverIO.ConnectionStates.Idle Then
                If f.PollFinal Then
                    mChannelPh.SendAndReceive(f.Bytes)
                Else
                    mChannelPh.Send(f.Bytes)
                End If
            End If
        Catch ex As Exception
            ' A channel failure drops the link to NDM and reports through OnError.
            mState = DataLinkState.NDM
            OnError(ex.Message)
        End Try
    End Sub

End Class

End Namespace
