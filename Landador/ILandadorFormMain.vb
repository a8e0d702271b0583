' Contract for the main form: stop running, refresh its text and date format, and expose its log
' control.
Imports Landador.McLog

Public Interface ILandadorFormMain

#Region " Methods "

	Sub StopRunning()

	''' <summary>
	''' Update Text
	''' </summary>
	Sub SetText()

#End Region

#Region " Properties "
	ReadOnly Property LogControl As ILogControl
#End Region

	Sub UpdateDateTimeFormat()
End Interface
