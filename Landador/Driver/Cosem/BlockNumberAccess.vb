' Wraps a single unsigned 16-bit block number as a BlockNumberAccess sub-PDU, parsing it from the
' list and writing back only its bytes.
Namespace Driver.Cosem
Class BlockNumberAccess
    Inherits SubPDU


    Private mBlockNumber As TypeUnsigned16
    Public Sub New()
        MyBase.New(SubPduType.BlockNumberAccess)
    End Sub
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        mBlockNumber = New TypeUnsigned16(bytes)
    End Sub

    Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            ' A new list is built on each call, so callers can append to the result without
            ' changing the list held by mBlockNumber.
            Dim abyte As New List(Of Byte)
            abyte.AddRange(mBlockNumber.Bytes)
            Return abyte
        End Get
    End Property

    Property BlockNumber() As TypeUnsigned16
        Get
            Return mBlockNumber
        End Get
        Set(ByVal value As TypeUnsigned16)
            mBlockNumber = value
        End Set
    End Property

    Overrides Function GetValue() As Object
        Return mBlockNumber
    End Function


End Class
End Namespace
