' Parses an application context name as a BER object identifier and throws PduException when the
' parsed value is BAD.
Namespace Driver.Cosem
Class ApplicationContextName
    Inherits BerObjectIdentifier

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        mValue = New BerObjectIdentifier(bytes).Value
        If mValue = ObjectIdentifierValue.BAD Then
            Throw New PduException("Bad Application Context Name.")
        End If
    End Sub

End Class
End Namespace
