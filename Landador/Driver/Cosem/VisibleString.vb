Namespace Driver.Cosem
    Public Class VisibleString : Inherits SubPDU


#Region " Constructors "

        ''' <summary>
        ''' Stays Nothing until the decoding constructor or a setter assigns it; Bytes needs it to
        ''' be set.
        ''' </summary>
        Protected mValue() As Byte


        Public Sub New()
            MyBase.New(SubPduType.VisibleString)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            Dim numBytes As Integer = DecodeVarLengthUnsignedInteger(bytes)
            ' A count larger than the remaining bytes is rejected before anything is removed, so
            ' the list is left unchanged.
            If numBytes < 0 OrElse numBytes > bytes.Count Then
                Throw New ArgumentOutOfRangeException(NameOf(bytes))
            End If
            ' A count of 0 gives an empty array.
            ReDim mValue(numBytes - 1)
            For i As Integer = 0 To numBytes - 1
                mValue(i) = bytes(i)
            Next
            bytes.RemoveRange(0, numBytes)
        End Sub

#End Region


#Region " Properties "

        Public Property Value() As Byte()
            Get
                Return mValue
            End Get
            Set(ByVal value() As Byte)
                mValue = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnore()>
        Public Property ValueString() As String
            Get
                ' Both directions go through hex text: bytes to hex to visible text, and visible
                ' text to hex to bytes.
                Return HexStrToVisibleStr(ByteArrayToHexStr(mValue))
            End Get
            Set(value As String)
                mValue = HexStrToByteArray(VisibleStrToHexStr(value))
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnore()>
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Dim res As New List(Of Byte)
                ' Count prefix, then the raw bytes, as in OctetString.
                res.AddRange(EncodeVarLengthUnsignedInteger(Me.Value.Length))
                res.AddRange(mValue)
                Return res
            End Get
        End Property

#End Region

#Region " Methods "

        Public Overrides Function ToString() As String
            Return ValueString
        End Function

        Public Overrides Function GetValue() As Object
            Return HexStrToVisibleStr(ByteArrayToHexStr(mValue))
        End Function

#End Region

    End Class
End Namespace
