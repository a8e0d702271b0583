' Holds a bit string as a list of booleans, decoded from a length prefix followed by packed bytes
' and re-encoded the same way. List index 0 is the first bit of the first byte, read from and
' written to bit position 7, so both directions use the same packing order. The bytes constructor
' consumes from the front of the shared list, while the indexer, Bits and GetValue all expose the
' one internal list.
Imports Landador.Utils

Namespace Driver.Cosem

    Public Class BitStr
        Inherits SubPDU

        Protected mBits As List(Of Boolean)

        Public Overrides Function ToString() As String
            Dim sb As New Text.StringBuilder
            For i = 0 To mBits.Count - 1
                If mBits(i) Then
                    sb.Append("1"c)
                Else
                    sb.Append("0"c)
                End If
            Next
            Return sb.ToString
        End Function

        Public Default Property Bit(index As Integer) As Boolean
            Get
                ' Out-of-range indexes raise PduException rather than the list's own exception.
                If index < 0 OrElse index >= mBits.Count Then Throw New PduException("BitStr.Bit: bad bit index!")
                Return mBits(index)
            End Get
            Set(ByVal Value As Boolean)
                If index < 0 OrElse index >= mBits.Count Then Throw New PduException("BitStr.Bit: bad bit index!")
                mBits(index) = Value
            End Set
        End Property

        Public ReadOnly Property Bits As List(Of Boolean)
            Get
                ' Returns the list itself, so changes made through it change this string and its
                ' encoding.
                Return mBits
            End Get
        End Property

        Public Sub New()
            MyBase.New(SubPduType.BitStr)
            mBits = New List(Of Boolean)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()

            ' The prefix is one more than the bit count, matching what Bytes writes. A prefix of 0
            ' or 1 makes byteCount 0, so no data bytes are read.
            Dim bCount As Integer = Misc.DecodeVarLengthUnsignedInteger(bytes) - 1
            Dim byteCount As Integer = (bCount + 7) \ 8
            ' Counts the unused trailing bits in the last byte. For example, 10 bits need 2 bytes
            ' and leave 6 unused, so only 2 bits of the second byte are read.
            Dim extraBits As Integer = (8 - bCount Mod 8) Mod 8
            Dim sb As New Text.StringBuilder()

            While byteCount > 0
                Dim value As Integer = bytes.Item(0)
                bytes.RemoveAt(0)
                byteCount -= 1
                Dim bitsNum As Integer
                If byteCount = 0 Then
                    bitsNum = 8 - extraBits
                Else
                    bitsNum = 8
                End If
                ' Reads from bit 7 downward, so in the final byte only the highest 8 - extraBits
                ' positions are taken.
                For c As Integer = 7 To 8 - bitsNum Step -1
                    mBits.Add(Converter.GetBit(value, c))
                Next c
            End While

        End Sub

        <Xml.Serialization.XmlIgnore>
        Public Overrides ReadOnly Property Bytes As System.Collections.Generic.List(Of Byte)
            Get
                Dim ret As New List(Of Byte)

                With ret
                    ' Rounds up to whole bytes: 10 bits give 1 + 1 = 2 bytes, and the last byte's
                    ' unused low bits stay 0.
                    Dim bytesCount As Integer = mBits.Count \ 8
                    If mBits.Count Mod 8 > 0 Then
                        bytesCount += 1
                    End If
                    For b As Integer = 0 To bytesCount - 1
                        Dim value As Byte = 0
                        Dim i As Integer
                        For i = 0 To 7
                            If b * 8 + i >= mBits.Count Then Exit For
                            Converter.SetBit(value, 7 - i, mBits(b * 8 + i))
                        Next i
                        .Add(value)
                    Next b
                    ' Inserted at position 0 after the data bytes exist. The prefix holds the bit
                    ' count plus one, as the bytes constructor expects.
                    .InsertRange(0, Misc.EncodeVarLengthUnsignedInteger(mBits.Count + 1))
                End With

                Return ret

            End Get
        End Property

        Public Overrides Function GetValue() As Object
            Return mBits
        End Function

        Public Overrides ReadOnly Property ValueToString As String
            Get
                Return ToString()
            End Get
        End Property

    End Class

End Namespace
