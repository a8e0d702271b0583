Imports System.Runtime.CompilerServices

Namespace Extensions

	''' <summary>
	''' Value helpers for the standard input controls: SetValue keeps the value inside the
	''' control's range instead of throwing.
	''' </summary>
	Public Module ControlExtensions

		<Extension()>
		Public Function IntegerValue(ByVal nud As NumericUpDown) As Integer
			Return CInt(nud.Value)
		End Function

		<Extension()>
		Public Sub SetValue(ByVal nud As NumericUpDown, ByVal value As Integer)
			nud.Value = Math.Min(nud.Maximum, Math.Max(nud.Minimum, CDec(value)))
		End Sub

		<Extension()>
		Public Sub SetValue(ByVal dtp As DateTimePicker, ByVal value As Date)
			If value < dtp.MinDate Then
				value = dtp.MinDate
			ElseIf value > dtp.MaxDate Then
				value = dtp.MaxDate
			End If
			dtp.Value = value
		End Sub

	End Module

End Namespace
