' Holds a class identifier as a raw 16-bit number and maps it to the CosemIC.ClassID enum. The
' list constructor takes two bytes off the front of the list, and Bytes writes the value as high
' byte then low byte. Value translates the raw number to an enum member, falling back to
' BadClassID for numbers the enum does not define.
Imports Landador.Extensions

Namespace Driver.Cosem

    Public Class ClassId
        Inherits SubPDU

#Region " Members "

        Private mValue As UInt16
        ''' <summary>
        ''' The raw number exactly as read, kept even when it has no enum member.
        ''' </summary>
        Public Property RowValue() As UInt16
            Set(ByVal Value As UInt16)
                mValue = Value
            End Set
            Get
                Return mValue
            End Get
        End Property

        Public Property Value() As CosemIC.ClassID
            Set(ByVal Value As CosemIC.ClassID)
                mValue = CUShort(Value)
            End Set
            Get

                Dim retValue As CosemIC.ClassID

                ' Unknown numbers do not throw: the getter returns BadClassID while RowValue still
                ' holds the original number.
                If [Enum].IsDefined(GetType(CosemIC.ClassID), mValue) Then
                    retValue = CType(mValue, CosemIC.ClassID)
                Else
                    retValue = CosemIC.ClassID.BadClassID
                End If

                Return retValue

            End Get
        End Property

#End Region

#Region " Costruttori "

        Public Sub New()

            MyBase.New(SubPduType.ClassId)

        End Sub

        Public Sub New(ByVal classID As CosemIC.ClassID)

            Me.New()
            mValue = CUShort(classID)

        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))

            Me.New()

            ' Both bytes are read before RemoveRange drops them; a list shorter than two bytes
            ' makes the indexing throw.
            mValue = Utils.Converter.Bytes_To_UShort(bytes(1), bytes(0))
            bytes.RemoveRange(0, 2)

        End Sub

#End Region

#Region " Proprieta' "

        Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)

            Get
                Return New List(Of Byte)(New Byte() {mValue.HiByte, mValue.LoByte})
            End Get

        End Property

#End Region

#Region " Metodi Pubblici "

        Public Overrides Function ToString() As String
            ' Shows the enum name and the raw number, so an unknown id appears as BadClassID with
            ' its actual value in parentheses.
            Return Me.Value.ToString + " (" + mValue.ToString + ")"
        End Function

        Public Overrides Function GetValue() As Object
            Return mValue
        End Function

#End Region

    End Class

End Namespace
