Namespace Driver
	Friend Module DriverCommon
		''' <summary>
		''' Longitudinal redundancy check of IEC 62056-21: XOR of every byte of the text.
		''' </summary>
		Public Function LRC(ByVal text As String) As Byte
			Dim res As Byte = 0
			For Each b As Byte In System.Text.Encoding.ASCII.GetBytes(text)
				res = res Xor b
			Next
			Return res
		End Function
	End Module
End Namespace
