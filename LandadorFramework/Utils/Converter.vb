Namespace Utils

	''' <summary>
	''' Builds values from their parts, the low part first (Bytes_To_UShort(lo, hi)), and reads or
	''' sets single bits (bit 0 is the least significant).
	''' </summary>
	Public NotInheritable Class Converter

		Private Sub New()
		End Sub

		Public Shared Function Bytes_To_UShort(ByVal lo As Byte, ByVal hi As Byte) As UShort
			' The high byte moves to bits 8 to 15, so lo &H34 with hi &H12 gives &H1234.
			Return CUShort((CInt(hi) << 8) Or lo)
		End Function

		Public Shared Function Bytes_To_Short(ByVal lo As Byte, ByVal hi As Byte) As Short
			Dim v As Integer = (CInt(hi) << 8) Or lo
			' Sums above 32767 are negative in two's complement, so 65536 is taken off first: lo
			' &HFF with hi &HFF gives 65535 and then -1, where CShort(65535) would throw.
			Return CShort(If(v > Short.MaxValue, v - 65536, v))
		End Function

		Public Shared Function Shorts_To_UInteger(ByVal lo As Short, ByVal hi As Short) As UInteger
			' Each half is masked to 16 bits so that a negative Short brings no sign bits: lo -1
			' with hi 0 gives &HFFFF.
			Return (CUInt(CInt(hi) And &HFFFF) << 16) Or CUInt(CInt(lo) And &HFFFF)
		End Function

		Public Shared Function Shorts_To_Integer(ByVal lo As Short, ByVal hi As Short) As Integer
			' hi keeps its sign as the top half, so hi -1 with lo 0 gives -65536.
			Return (CInt(hi) << 16) Or (CInt(lo) And &HFFFF)
		End Function

		Public Shared Function GetBit(ByVal value As Byte, ByVal bit As Integer) As Boolean
			' A shift of a Byte uses only the low three bits of the count, so bit 9 reads bit 1.
			Return ((value >> bit) And 1) = 1
		End Function

		Public Shared Function GetBit(ByVal value As Integer, ByVal bit As Integer) As Boolean
			Return ((value >> bit) And 1) = 1
		End Function

		Public Shared Function GetBit(ByVal value As UInteger, ByVal bit As Integer) As Boolean
			Return ((value >> bit) And 1UI) = 1UI
		End Function

		Public Shared Sub SetBit(ByRef value As Byte, ByVal bit As Integer, ByVal state As Boolean)
			If state Then
				' bit must be 0 to 7: with bit 8 the result reaches 256 and CByte throws
				' OverflowException.
				value = CByte(value Or (1 << bit))
			Else
				value = CByte(value And Not (1 << bit) And &HFF)
			End If
		End Sub

	End Class

End Namespace
