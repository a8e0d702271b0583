''' <summary>
''' Shared string constants: two single-character markers and four OBIS code strings for IEC date,
''' time and billing readings.
''' </summary>
Public Class Costanti

	Public Const IndicatoreOraSolare As String = "x"
	Public Const Virgola As String = ","

	Public Const IecDateObis As String = "0.9.2"
	Public Const IecTimeObis As String = "0.9.1"

	Public Const IecBillingCounterObis As String = "0.1.0"
	Public Const IecBillingTimestampObis As String = "0.1.2"

End Class
