' Carries requests and replies inside an eight-byte wrapper header with no frames of its own.
' Connect and disconnect only switch the base state between NDM and NRM and raise the
' confirmations. DataReq prefixes the version, source port, destination port and payload length.
' DataReceived checks the same fields on the reply (ports swapped), then passes the payload up.
' Any mismatch drops the link to NDM. CheckIncomingData classifies a partly received buffer from
' the length field alone.
Imports Landador.Utils
Imports Landador.Extensions

Namespace Driver.DataLink
Friend Class WrapperTCP
    Inherits DataLink

    ''' <summary>
    ''' Version 1, written in every header and required in every reply.
    ''' </summary>
    Private mVersionH As Byte = 0
    Private mVersionL As Byte = 1
    Private mSourcePortH As Byte
    Private mSourcePortL As Byte
    Private mDestinationPortH As Byte
    Private mDestinationPortL As Byte

    ' se cliccato annulla -> chiudere!!!
    Private mDisconnectRequest As Boolean = False

    Public Sub New(ByVal channelPh As DriverIO.ChannelPh, ByVal parameters As WrapperParameters)
        MyBase.New(channelPh)

        With parameters
            mSourcePortH = .SourcePort.HiByte
            mSourcePortL = .SourcePort.LoByte
            mDestinationPortH = .DestinationPort.HiByte
            mDestinationPortL = .DestinationPort.LoByte
        End With

        ' connect channel callbacks
        mChannelPh.DataReceivedCallback = AddressOf DataReceived
        mChannelPh.ErrorCallback = AddressOf channelErrorCallback
        mChannelPh.TimeoutCallback = AddressOf timeoutCallback

    End Sub

    Protected Overrides Sub DataReceived(ByVal sender As Object, ByVal e As DriverIO.DataEventArgs)
        If mDisconnectRequest = True Then
            mDisconnectRequest = False
            Me.DisconnectReq()
        Else
            Try
                ' Ten bytes is the eight-byte header plus room for at least two payload bytes.
                If e.Bytes.Length < 10 Then throwDataLinkException("Illegal length " & e.Bytes.Length.ToString)
                If (e.Bytes(0) <> mVersionH) OrElse (e.Bytes(1) <> mVersionL) Then throwDataLinkException("Illegal Wrapper version " & CStr(CUInt(Converter.Bytes_To_UShort(e.Bytes(1), e.Bytes(0)))))
                ' The reply's first port field must equal this side's destination port and the
                ' second its source port, the reverse of the order DataReq writes.
                If (e.Bytes(2) <> mDestinationPortH) OrElse (e.Bytes(3) <> mDestinationPortL) Then throwDataLinkException("Illegal Wrapper Destination Port " & CStr(CUInt(Converter.Bytes_To_UShort(e.Bytes(3), e.Bytes(2)))))
                If (e.Bytes(4) <> mSourcePortH) OrElse (e.Bytes(5) <> mSourcePortL) Then throwDataLinkException("Illegal Wrapper Source Port " & CStr(CUInt(Converter.Bytes_To_UShort(e.Bytes(5), e.Bytes(4)))))
                Dim len As UInt16 = Converter.Bytes_To_UShort(e.Bytes(7), e.Bytes(6))
                ' The declared length must match exactly; for example, a 12-byte packet must
                ' declare 4.
                If len <> e.Bytes.Length - 8 Then throwDataLinkException("Illegal Wrapper length " & CStr(CUInt(len)))
                Dim data(len - 1) As Byte
                Array.Copy(e.Bytes, 8, data, 0, len)
                OnDataInd(data)
            Catch ex As Exception
                ' An error leaves the link in NDM.
                mState = DataLinkState.NDM
                OnError(ex.Message)
            End Try
        End If
    End Sub

    Private Sub channelErrorCallback(ByVal sender As Object, ByVal e As DriverIO.MsgEventArgs)
        mState = DataLinkState.NDM
    End Sub

    Private Sub timeoutCallback(ByVal sender As Object, ByVal e As EventArgs)
        mState = DataLinkState.NDM
    End Sub

    Public Overrides Sub ConnectReq()
        If mState = DataLinkState.NDM Then
            ' reset flag
            mDisconnectRequest = False

            ' No packet is exchanged, so the link is in NRM immediately.
            mState = DataLinkState.NRM
            OnConnectCon()
        End If
    End Sub

    Public Overrides Sub DisconnectReq() ' indicate whether expedited delivery is required
        If mState = DataLinkState.NRM Then
            If mChannelPh.State = DriverIO.ConnectionStates.Sending Then
                mDisconnectRequest = True
            Else
                mState = DataLinkState.NDM
                OnDisconnectCon()
            End If
        End If
    End Sub

    Public Overrides Sub DataReq(ByVal outData() As Byte)
        If mState = DataLinkState.NRM Then
            Dim bytes As New List(Of Byte)
            With bytes
                .Add(mVersionH)
                .Add(mVersionL)
                .Add(mSourcePortH)
                .Add(mSourcePortL)
                .Add(mDestinationPortH)
                .Add(mDestinationPortL)
                ' The length field is two bytes, so a payload must fit in a UInt16.
                Dim len As UInt16 = CType(outData.Length, UInt16)
                .Add(len.HiByte)
                .Add(len.LoByte)
                .AddRange(outData)
            End With
            internalSend(bytes.ToArray)
        End If
    End Sub

    Private Sub internalSend(ByVal bytes() As Byte)
        Try
            ' Nothing is sent unless the channel is Idle; the reply comes back through
            ' DataReceived.
            If mChannelPh.State = DriverIO.ConnectionStates.Idle Then
                mChannelPh.SendAndReceive(bytes)
            End If
        Catch ex As Exception
            mState = DataLinkState.NDM
            OnError(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses only the header length field. It returns -3 below 10 bytes, and -1 when the declared
    ''' length exceeds the bytes after the header (for example, 20 declared with 15 bytes received
    ''' gives 20 &gt; 7). Otherwise it returns -2.
    ''' </summary>
    Public Shared Function CheckIncomingData(ByVal bytes() As Byte) As Integer
        If bytes.Length < 10 Then Return -3
        If Converter.Bytes_To_UShort(bytes(7), bytes(6)) > bytes.Length - 8 Then
            Return -1
        Else
            Return -2
        End If
    End Function

End Class
End Namespace
