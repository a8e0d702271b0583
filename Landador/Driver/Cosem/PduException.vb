Namespace Driver.Cosem
    ''' <summary>
    ''' A PDU that cannot be parsed or built. The overloads with a PDU or SubPDU put its class name
    ''' before the message.
    ''' </summary>
    Public Class PduException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal pdu As PDU, ByVal message As String)
            MyBase.New(pdu.GetType.Name & ": " & message)
        End Sub

        Public Sub New(ByVal subPdu As SubPDU, ByVal message As String)
            MyBase.New(subPdu.GetType.Name & ": " & message)
        End Sub
    End Class
End Namespace
