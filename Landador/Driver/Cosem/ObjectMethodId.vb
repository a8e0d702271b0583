Imports Landador.Extensions

Namespace Driver.Cosem
    Public Class ObjectMethodId : Inherits SubPDU

        Private mValue As SByte
        Public Property Value As SByte
            Get
                Return mValue
            End Get
            Set(ByVal value As SByte)
                mValue = value
            End Set
        End Property


        Public Sub New()
            MyBase.New(SubPduType.ObjectMethodId)
        End Sub

        Public Sub New(ByVal methodId As SByte)
            Me.New()
            mValue = methodId
        End Sub

        ''' <summary>
        ''' Takes the first byte as a signed value via ToSByte and removes it, so the caller's list
        ''' moves on by exactly one byte. An empty list throws at bytes(0).
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            mValue = bytes(0).ToSByte
            bytes.RemoveAt(0)
        End Sub


#Region " Properties "

        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                ' Widening to Integer and masking with &HFF turns a negative value back into its
                ' raw byte, so -1 becomes 255 and CByte does not overflow.
                Return New List(Of Byte) From {CByte(CInt(mValue) And &HFF)}
            End Get
        End Property

#End Region


#Region " Methods "

        Public Overrides Function ToString() As String
            ' Decimal, then two hex digits: 5 gives "5 (05)" and -1 gives "-1 (FF)".
            Return mValue.ToString & " (" & mValue.ToString("X2") & ")"
        End Function

        Public Overrides Function GetValue() As Object
            Return mValue
        End Function

#End Region

    End Class
End Namespace
