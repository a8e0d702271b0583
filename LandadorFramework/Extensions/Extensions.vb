Imports System.Runtime.CompilerServices

Namespace Extensions

	''' <summary>
	''' Byte and bit helpers for the protocol code (bit 0 is the least significant) and date
	''' rounding.
	''' </summary>
	Public Module Extensions

		<Extension()>
		Public Function LoByte(ByVal value As UShort) As Byte
			Return CByte(value And &HFFUS)
		End Function

		<Extension()>
		Public Function HiByte(ByVal value As UShort) As Byte
			Return CByte(value >> 8)
		End Function

		<Extension()>
		Public Function LoByte(ByVal value As Short) As Byte
			Return CByte(CInt(value) And &HFF)
		End Function

		<Extension()>
		Public Function HiByte(ByVal value As Short) As Byte
			Return CByte((CInt(value) >> 8) And &HFF)
		End Function

		<Extension()>
		Public Function LoShort(ByVal value As Integer) As Short
			Dim v As Integer = value And &HFFFF
			Return CShort(If(v > Short.MaxValue, v - 65536, v))
		End Function

		<Extension()>
		Public Function HiShort(ByVal value As Integer) As Short
			Return CShort(value >> 16)
		End Function

		<Extension()>
		Public Function LoShort(ByVal value As UInteger) As UShort
			Return CUShort(value And &HFFFFUI)
		End Function

		<Extension()>
		Public Function HiShort(ByVal value As UInteger) As UShort
			Return CUShort(value >> 16)
		End Function

		''' <summary>Same 8 bits read as signed: 255 gives -1.</summary>
		<Extension()>
		Public Function ToSByte(ByVal value As Byte) As SByte
			Return CSByte(If(value > 127, CInt(value) - 256, CInt(value)))
		End Function

		''' <summary>Same 8 bits read as unsigned: -1 gives 255.</summary>
		<Extension()>
		Public Function ToByte(ByVal value As SByte) As Byte
			Return CByte(CInt(value) And &HFF)
		End Function

		''' <summary>Same 16 bits read as unsigned: -1 gives 65535.</summary>
		<Extension()>
		Public Function ToUShort(ByVal value As Short) As UShort
			Return CUShort(CInt(value) And &HFFFF)
		End Function

		''' <summary>Same 32 bits read as unsigned: -1 gives &amp;HFFFFFFFF.</summary>
		<Extension()>
		Public Function ToUInteger(ByVal value As Integer) As UInteger
			Return CUInt(CLng(value) And &HFFFFFFFFL)
		End Function

		<Extension()>
		Public Function Bit(ByVal value As UInteger, ByVal index As Integer) As Boolean
			Return ((value >> index) And 1UI) = 1UI
		End Function

		''' <summary>Sets or clears one bit of the variable (or property) it is called on.</summary>
		<Extension()>
		Public Sub SetBit(ByRef value As Integer, ByVal index As Integer, ByVal state As Boolean)
			If state Then
				value = value Or (1 << index)
			Else
				value = value And Not (1 << index)
			End If
		End Sub

		<Extension()>
		Public Function StartOfMonth(ByVal d As Date) As Date
			Return New Date(d.Year, d.Month, 1, 0, 0, 0, d.Kind)
		End Function

		<Extension()>
		Public Function StartOfDay(ByVal d As Date) As Date
			Return d.Date
		End Function

		<Extension()>
		Public Function WithoutSeconds(ByVal d As Date) As Date
			Return New Date(d.Year, d.Month, d.Day, d.Hour, d.Minute, 0, d.Kind)
		End Function

	End Module

End Namespace
