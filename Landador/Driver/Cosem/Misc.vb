Imports System.Text

Namespace Driver.Cosem
    ''' <summary>
    ''' Text and encoding helpers of the COSEM classes.
    ''' </summary>
    Public Module Misc

        Private Const INDENT_TEXT As String = "    "

        ''' <summary>
        ''' "- name: value"; Nothing is written as null.
        ''' </summary>
        Public Function MemberToString(ByVal name As String, ByVal value As Object) As String
            Return AddTrattino(name & ": " & MemberToString(value))
        End Function

        Public Function MemberToString(ByVal value As Object) As String
            If value Is Nothing Then Return "null"
            Return value.ToString
        End Function

        ''' <summary>
        ''' Indents every line of the text; a final line break stays as it is.
        ''' </summary>
        Public Function Indent(ByVal text As String) As String
            If text Is Nothing Then Return String.Empty
            Dim lines As String() = text.Replace(vbCrLf, vbLf).Split(ChrW(10))
            For i As Integer = 0 To lines.Length - 1
                If lines(i).Length > 0 Then lines(i) = INDENT_TEXT & lines(i)
            Next
            Return String.Join(vbCrLf, lines)
        End Function

        Public Function AddTrattino(ByVal text As String) As String
            Return "- " & text
        End Function

        ''' <summary>
        ''' The elements of an array as "[a;b;c]".
        ''' </summary>
        Public Function ArrayToString(ByVal value As Object) As String
            Dim arr As Array = TryCast(value, Array)
            If arr Is Nothing Then Return MemberToString(value)
            Dim parts As New List(Of String)
            For Each o As Object In arr
                parts.Add(Convert.ToString(o, Globalization.CultureInfo.InvariantCulture))
            Next
            Return "[" & String.Join(";", parts) & "]"
        End Function

        ''' <summary>
        ''' Reads and removes an A-XDR length: one byte below 128, else &amp;H80 + n followed by n
        ''' bytes, most significant first.
        ''' </summary>
        Public Function DecodeVarLengthUnsignedInteger(ByVal bytes As List(Of Byte)) As Integer
            Dim first As Byte = bytes(0)
            bytes.RemoveAt(0)
            If first < &H80 Then Return first
            Dim n As Integer = first And &H7F
            Dim value As Integer = 0
            For i As Integer = 0 To n - 1
                value = (value << 8) Or bytes(0)
                bytes.RemoveAt(0)
            Next
            Return value
        End Function

        Public Function EncodeVarLengthUnsignedInteger(ByVal value As Integer) As Byte()
            If value < &H80 Then Return {CByte(value)}
            Dim l As New List(Of Byte)
            Dim v As UInteger = CUInt(value)
            While v > 0
                l.Insert(0, CByte(v And &HFFUI))
                v >>= 8
            End While
            l.Insert(0, CByte(&H80 Or l.Count))
            Return l.ToArray
        End Function

        ''' <summary>
        ''' The bytes in decimal, separated by commas.
        ''' </summary>
        Public Function ByteArrayToStrComma(ByVal bytes As Byte()) As String
            If bytes Is Nothing Then Return String.Empty
            Return String.Join(",", bytes.Select(Function(b) b.ToString))
        End Function

        Public Function GetDateTimeNormalized15(ByVal d As Date) As Date
            Return modHelper.GetDateTimeNormalized15(d)
        End Function

        ''' <summary>
        ''' The COSEM data type of a .NET value type; NullData for any other type.
        ''' </summary>
        Public Function GetDataTypeFromType(ByVal t As Type) As Data.DataType
            Select Case t
                Case GetType(Boolean) : Return Data.DataType.TypeBoolean
                Case GetType(SByte) : Return Data.DataType.TypeInteger8
                Case GetType(Short) : Return Data.DataType.TypeInteger16
                Case GetType(Integer) : Return Data.DataType.TypeInteger32
                Case GetType(Long) : Return Data.DataType.TypeInteger64
                Case GetType(Byte) : Return Data.DataType.TypeUnsigned8
                Case GetType(UShort) : Return Data.DataType.TypeUnsigned16
                Case GetType(UInteger) : Return Data.DataType.TypeUnsigned32
                Case GetType(ULong) : Return Data.DataType.TypeUnsigned64
                Case GetType(Single) : Return Data.DataType.TypeFloat32
                Case GetType(Double) : Return Data.DataType.TypeFloat64
                Case GetType(String) : Return Data.DataType.VisibleString
                Case GetType(Byte()) : Return Data.DataType.OctetString
                Case GetType(Date) : Return Data.DataType.TypeDateTime
                Case Else : Return Data.DataType.NullData
            End Select
        End Function

        ''' <summary>
        ''' Two upper-case hex digits per byte, no separator.
        ''' </summary>
        Public Function ByteArrayToHexStr(ByVal bytes As Byte()) As String
            If bytes Is Nothing Then Return String.Empty
            Return BitConverter.ToString(bytes).Replace("-", String.Empty)
        End Function

        ''' <summary>
        ''' Accepts hex digits with or without spaces or dashes between the bytes.
        ''' </summary>
        Public Function HexStrToByteArray(ByVal hex As String) As Byte()
            If hex Is Nothing Then Return New Byte() {}
            Dim s As String = hex.Replace(" ", String.Empty).Replace("-", String.Empty)
            Dim res(s.Length \ 2 - 1) As Byte
            For i As Integer = 0 To res.Length - 1
                res(i) = Convert.ToByte(s.Substring(i * 2, 2), 16)
            Next
            Return res
        End Function

        Public Function HexStrToVisibleStr(ByVal hex As String) As String
            Return Encoding.ASCII.GetString(HexStrToByteArray(hex))
        End Function

        Public Function VisibleStrToHexStr(ByVal text As String) As String
            If text Is Nothing Then Return String.Empty
            Return ByteArrayToHexStr(Encoding.ASCII.GetBytes(text))
        End Function

        ''' <summary>
        ''' Decimal bytes separated by dots, e.g. "1.0.1.8.0.255".
        ''' </summary>
        Public Function DecStrToByteArray(ByVal text As String) As Byte()
            If String.IsNullOrEmpty(text) Then Return New Byte() {}
            Return text.Split("."c).Select(Function(p) Byte.Parse(p.Trim)).ToArray
        End Function

        Public Function ByteArrayToDecStr(ByVal bytes As Byte()) As String
            If bytes Is Nothing Then Return String.Empty
            Return String.Join(".", bytes.Select(Function(b) b.ToString))
        End Function

        ''' <summary>
        ''' A six-byte logical name as "A-B:C.D.E*F"; any other length as decimal bytes.
        ''' </summary>
        Public Function ByteArrayToObisNotation(ByVal bytes As Byte()) As String
            If bytes Is Nothing OrElse bytes.Length <> 6 Then Return ByteArrayToDecStr(bytes)
            Return String.Format("{0}-{1}:{2}.{3}.{4}*{5}", bytes(0), bytes(1), bytes(2), bytes(3), bytes(4), bytes(5))
        End Function

        ''' <summary>
        ''' Answer to the meter's challenge in the Landis+Gyr login. Nothing in the code tells the
        ''' vendor's function, so this is the plain HLS answer of DlmsChippering.Secure: the
        ''' challenge ciphered with AES-128 (ECB) under the password.
        ''' </summary>
        Public Function EncryptLandisGyrHighLevelAuthentication(ByVal key As Byte(), ByVal challenge As Byte()) As Byte()
            Return Secure.DlmsChippering.EncryptAesEcb(key, challenge)
        End Function

    End Module
End Namespace
