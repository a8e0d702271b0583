' Holds the association result as one of three enum values. It is read from and written as two
' bytes: a size byte that must be 1, then the value.
Namespace Driver.Cosem
Class AssociationResult

    Enum AssociationResultValues
        [Accepted] = 0
        [RejectedPermanent] = 1
        [RejectedTransient] = 2
    End Enum

    Private mValue As AssociationResultValues

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Reads bytes(0) as the size and bytes(1) as the value. For example {01, 02} gives
    ''' RejectedTransient, while a size other than 1 or a value above 2 throws PduException.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim size As Integer = bytes.Item(0)
        If size <> 1 Then
            Throw New PduException("AssociationResult: Illegal data size, expected: 1 ,found " & size.ToString)
        End If
        Dim val As Integer = bytes.Item(1)
        If [Enum].IsDefined(GetType(AssociationResultValues), val) Then
            mValue = CType(val, AssociationResultValues)
        Else
            ' Errore!
            Throw New PduException("AssociationResult: Illegal value - found " & val.ToString)
        End If

        ' Both bytes are removed only after the checks pass, so a throw leaves the list unchanged.
        bytes.RemoveRange(0, 2)
    End Sub

    ReadOnly Property Bytes() As List(Of Byte)
        Get
            Return New List(Of Byte) From {&H1, CByte(mValue)}
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return mValue.ToString
    End Function

    Public Property Value() As AssociationResultValues
        Get
            Return mValue
        End Get
        Set(ByVal value As AssociationResultValues)
            mValue = value
        End Set
    End Property

End Class
End Namespace
