Namespace McLog

	''' <summary>
	''' Riquadro che mostra le righe del Log.
	''' </summary>
	Public Interface ILogControl
		Property ColumnsWidth As List(Of Integer)
		Property HeaderBackColor As Color
		''' <summary>Aggiunge una riga (da qualsiasi thread), tenendone al più maxItems.</summary>
		Sub AddLine(ByVal timestamp As String, ByVal tipo As TipoLog, ByVal message As String, ByVal maxItems As Integer)
	End Interface

End Namespace
