''' <summary>
''' Languages of the user interface. English and Inglese are one language under two names: the
''' settings default to English while the main window tests for Inglese.
''' </summary>
Public Enum Languages
	Italiano = 0
	Inglese = 1
	English = Inglese
End Enum
