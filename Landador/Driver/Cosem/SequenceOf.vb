Namespace Driver.Cosem
    ''' <summary>
    ''' mElements is not created here, so a subclass must assign it before Bytes or GetValue is
    ''' used.
    ''' </summary>
    Public MustInherit Class SequenceOf : Inherits SubPDU

        Protected mElements As List(Of SubPDU)


        Protected Sub New()
            MyBase.New(SubPduType.SequenceOf)
        End Sub


        Public Overridable ReadOnly Property Elements() As List(Of SubPDU)
            Get
                Return mElements
            End Get
        End Property


        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Dim res As New List(Of Byte)
                ' The count is taken from mElements, but each item is read through the overridable
                ' Elements property.
                res.AddRange(EncodeVarLengthUnsignedInteger(mElements.Count))
                For i As Integer = 0 To mElements.Count - 1
                    res.AddRange(Elements(i).Bytes)
                Next
                Return res
            End Get
        End Property


        Public Overrides Function GetValue() As Object
            ' Returns the live list itself, not a copy.
            Return mElements
        End Function

    End Class
End Namespace
