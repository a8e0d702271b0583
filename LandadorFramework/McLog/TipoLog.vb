Namespace McLog

	''' <summary>
	''' Tipo di una riga di log.
	''' </summary>
	Public Enum TipoLog
		Info = 0
		Errore = 1
		Trace = 2
		Eccezione = 3
		Dati = 4
		Avviso = 5
	End Enum

	''' <summary>
	''' Riga di log di un componente (Message, Type) da riportare nel Log dell'applicazione.
	''' </summary>
	Public Class LogEventArgs
		Inherits EventArgs

		Public Sub New(ByVal message As String, ByVal type As TipoLog)
			Me.Message = message
			Me.Type = type
		End Sub

		Public ReadOnly Property Message As String
		Public ReadOnly Property Type As TipoLog
	End Class

End Namespace
