Imports Landador.DriverIO

Namespace Driver.DataLink

''' <summary>
''' NDM: no link (disconnected mode); NRM: link up (normal response mode).
''' </summary>
Friend Enum DataLinkState
    NDM
    NRM
End Enum

''' <summary>
''' Base of the data links between a physical channel and the COSEM layer. Requests go down
''' through ConnectReq, DisconnectReq and DataReq; confirmations and received data come back
''' through the callbacks, with the link itself as sender.
''' </summary>
Friend MustInherit Class DataLink

    Protected mChannelPh As ChannelPh
    Protected mState As DataLinkState = DataLinkState.NDM

    Public Property DataInd As DataEventHandler
    Public Property ConnectCon As EventHandler
    Public Property DisconnectCon As EventHandler
    Public Property LogCallback As LogMsgEventHandler
    Public Property ErrorCallback As MsgEventHandler

    Public Sub New(ByVal channelPh As ChannelPh)
        mChannelPh = channelPh
    End Sub

    Public ReadOnly Property State() As DataLinkState
        Get
            Return mState
        End Get
    End Property

    Public MustOverride Sub ConnectReq()
    Public MustOverride Sub DisconnectReq()
    Public MustOverride Sub DataReq(ByVal outData() As Byte)
    Protected MustOverride Sub DataReceived(ByVal sender As Object, ByVal e As DataEventArgs)

    Protected Sub OnConnectCon()
        If ConnectCon IsNot Nothing Then ConnectCon.Invoke(Me, EventArgs.Empty)
    End Sub

    Protected Sub OnDisconnectCon()
        If DisconnectCon IsNot Nothing Then DisconnectCon.Invoke(Me, EventArgs.Empty)
    End Sub

    Protected Sub OnDataInd(ByVal bytes() As Byte)
        If DataInd IsNot Nothing Then DataInd.Invoke(Me, New DataEventArgs(bytes))
    End Sub

    Protected Sub OnError(ByVal message As String)
        If ErrorCallback IsNot Nothing Then ErrorCallback.Invoke(Me, New MsgEventArgs(message))
    End Sub

    Protected Sub OnLog(ByVal message As String, ByVal send As Boolean)
        If LogCallback IsNot Nothing Then LogCallback.Invoke(Me, New LogMsgEventArgs(message, send))
    End Sub

    ''' <summary>
    ''' Protocol faults are thrown and caught by the receiving handler, which reports them through
    ''' OnError.
    ''' </summary>
    Protected Sub throwDataLinkException(ByVal message As String)
        Throw New Exception(message)
    End Sub

End Class

End Namespace
