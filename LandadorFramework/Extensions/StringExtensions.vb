Imports System.Runtime.CompilerServices
Imports System.Text

Namespace Extensions

	''' <summary>
	''' String and byte-array helpers. Each accepts a Nothing receiver where a caller may pass one.
	''' </summary>
	Public Module StringExtensions

		''' <summary>Latin-1: one character per byte, so GetString and GetBytes are inverses.</summary>
		Private ReadOnly mLatin1 As Encoding = Encoding.GetEncoding(28591)

		<Extension()>
		Public Function FormatWith(ByVal format As String, ByVal ParamArray args() As Object) As String
			Return String.Format(format, args)
		End Function

		<Extension()>
		Public Function IsEmptyOrWhiteSpace(ByVal s As String) As Boolean
			Return String.IsNullOrWhiteSpace(s)
		End Function

		<Extension()>
		Public Function IsNotEmptyOrWhiteSpace(ByVal s As String) As Boolean
			Return Not String.IsNullOrWhiteSpace(s)
		End Function

		''' <summary>Drops the last n characters; all of them when n reaches the length.</summary>
		<Extension()>
		Public Function RemoveRight(ByVal s As String, ByVal n As Integer) As String
			If s Is Nothing Then Return Nothing
			Return s.Substring(0, Math.Max(0, s.Length - n))
		End Function

		''' <summary>Drops the first n characters; all of them when n reaches the length.</summary>
		<Extension()>
		Public Function RemoveLeft(ByVal s As String, ByVal n As Integer) As String
			If s Is Nothing Then Return Nothing
			Return s.Substring(Math.Min(n, s.Length))
		End Function

		''' <summary>Splits on a whole separator string (not on each of its characters).</summary>
		<Extension()>
		Public Function SplitEx(ByVal s As String, ByVal separator As String, ByVal removeEmpty As Boolean) As String()
			If s Is Nothing Then Return New String() {}
			Return s.Split(New String() {separator}, If(removeEmpty, StringSplitOptions.RemoveEmptyEntries, StringSplitOptions.None))
		End Function

		''' <summary>
		''' "7E-A0-07", "7E A0 07" and "7EA007" all give {&amp;H7E, &amp;HA0, &amp;H07}. A character that is not
		''' hex, or an odd count of digits, throws FormatException.
		''' </summary>
		<Extension()>
		Public Function HexStringToBytes(ByVal s As String) As Byte()
			If s Is Nothing Then Return New Byte() {}
			Dim sb As New StringBuilder(s.Length)
			For Each c As Char In s
				If c <> "-"c AndAlso Not Char.IsWhiteSpace(c) Then sb.Append(c)
			Next
			Dim hex As String = sb.ToString
			If hex.Length Mod 2 <> 0 Then Throw New FormatException("Odd number of hex digits: " & s)
			Dim result(hex.Length \ 2 - 1) As Byte
			For i As Integer = 0 To result.Length - 1
				result(i) = Convert.ToByte(hex.Substring(2 * i, 2), 16)
			Next
			Return result
		End Function

		''' <summary>Upper-case hex pairs joined by separator ("" by default).</summary>
		<Extension()>
		Public Function BytesToHexString(ByVal bytes() As Byte, Optional ByVal separator As String = "") As String
			If bytes Is Nothing Then Return String.Empty
			Dim sb As New StringBuilder(bytes.Length * (2 + If(separator, String.Empty).Length))
			For i As Integer = 0 To bytes.Length - 1
				If i > 0 Then sb.Append(separator)
				sb.Append(bytes(i).ToString("X2"))
			Next
			Return sb.ToString
		End Function

		''' <summary>The bytes as text, one character per byte (Latin-1).</summary>
		<Extension()>
		Public Function GetString(ByVal bytes() As Byte) As String
			If bytes Is Nothing Then Return String.Empty
			Return mLatin1.GetString(bytes)
		End Function

		''' <summary>The text as bytes, one byte per character (Latin-1).</summary>
		<Extension()>
		Public Function GetBytes(ByVal s As String) As Byte()
			If s Is Nothing Then Return New Byte() {}
			Return mLatin1.GetBytes(s)
		End Function

	End Module

End Namespace
