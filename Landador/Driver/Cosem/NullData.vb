Namespace Driver.Cosem
    ''' <summary>
    ''' An element with no content: it encodes to zero bytes, its value is Nothing and its value
    ''' text is empty.
    ''' </summary>
    Public Class NullData : Inherits SubPDU

        Public Sub New()
            MyBase.New(SubPduType.NullData)
        End Sub

        ''' <summary>
        ''' Reads nothing from bytes, so the list is left untouched for whatever decodes next.
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
        End Sub


        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Return New List(Of Byte)
            End Get
        End Property


        Public Overrides Function GetValue() As Object
            Return Nothing
        End Function

        Public Overrides Function ToString() As String
            Return "Null Data"
        End Function

        Public Overrides ReadOnly Property ValueToString As String
            Get
                Return String.Empty
            End Get
        End Property

    End Class
End Namespace
