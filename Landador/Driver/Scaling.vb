Namespace Driver
	''' <summary>
	''' Linear scaling of a variable: RowLow..RowHigh read from the meter map to
	''' ScaledLow..ScaledHigh shown and written. Disabled, or for a value that is not a number,
	''' values pass unchanged.
	''' </summary>
	Public Class Scaling
		Public Sub New()
		End Sub

		Public Sub New(ByVal parent As Variabile)
			Me.Parent = parent
		End Sub

		<Xml.Serialization.XmlIgnore()>
		Public Property Parent As Variabile
		Public Property Enabled As Boolean
		Public Property RowLow As Double = 0
		Public Property RowHigh As Double = 100
		Public Property ScaledLow As Double = 0
		Public Property ScaledHigh As Double = 100

		Public Function GetScaledValue(ByVal value As Object) As Object
			If Not isScalable(value) Then Return value
			Return ScaledLow + (CDbl(value) - RowLow) * (ScaledHigh - ScaledLow) / (RowHigh - RowLow)
		End Function

		Public Function GetRowValue(ByVal value As Object) As Object
			If Not isScalable(value) Then Return value
			Return RowLow + (CDbl(value) - ScaledLow) * (RowHigh - RowLow) / (ScaledHigh - ScaledLow)
		End Function

		Private Function isScalable(ByVal value As Object) As Boolean
			Return Enabled AndAlso value IsNot Nothing AndAlso Not TypeOf value Is Boolean AndAlso IsNumeric(value)
		End Function
	End Class
End Namespace
