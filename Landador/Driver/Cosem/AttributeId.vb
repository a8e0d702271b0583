' Holds one signed byte as a SubPDU of type AttributeId. It is decoded by taking and removing the
' head byte of a shared list and encoded back as that single byte.
Imports Landador.Extensions

Namespace Driver.Cosem

    Public Class AttributeId
        Inherits SubPDU

        Private mValue As SByte
        Public Property Value() As SByte
            Get
                Return mValue
            End Get
            Set(value As SByte)
                mValue = value
            End Set
        End Property

        Public Sub New()
            MyBase.New(SubPduType.AttributeId)
        End Sub

        Public Sub New(attributeID As SByte)
            Me.New()

            mValue = CType(attributeID, SByte)

        End Sub

        Public Sub New(bytes As List(Of Byte))
            Me.New()

            ' Consumes exactly one byte from the front, so the next parser sees the bytes after
            ' it. An empty list throws from the indexer.
            mValue = bytes.Item(0).ToSByte()
            bytes.RemoveAt(0)

        End Sub

        Public Overrides ReadOnly Property Bytes As System.Collections.Generic.List(Of Byte)
            Get
                Dim l As New List(Of Byte) From {
                    CByte(CInt(mValue) And &HFF)
                }
                Return l
            End Get
        End Property

        Public Overrides Function ToString() As String
            ' Shows decimal then hex, e.g. 5 gives "5 (05)".
            Return mValue.ToString() & " (" & mValue.ToString("X2") & ")"
        End Function

        Public Overrides Function GetValue() As Object
            Return mValue
        End Function

    End Class

End Namespace
