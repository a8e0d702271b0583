Namespace McLog

	''' <summary>
	''' Cosa scrivere nel log e se scriverlo anche su file. Passa per il canale WCF
	''' (DataContractSerializer) e nelle Settings (XmlSerializer): costruttore senza parametri e
	''' proprietà pubbliche in lettura/scrittura.
	''' </summary>
	Public Class ImpostazioniLog
		Public Property Info As Boolean = True
		Public Property Errori As Boolean = True
		Public Property Trace As Boolean = False
		Public Property Eccezioni As Boolean = True
		Public Property Dati As Boolean = False
		Public Property Avvisi As Boolean = True
		''' <summary>Scrive le righe anche sul file NomeFile.</summary>
		Public Property SuFile As Boolean = False
		''' <summary>File di log; vuoto = Landador.log accanto al programma.</summary>
		Public Property NomeFile As String = String.Empty

		Public Sub New()
		End Sub

		Friend Function IsAbilitato(ByVal tipo As TipoLog) As Boolean
			Select Case tipo
				Case TipoLog.Info : Return Info
				Case TipoLog.Errore : Return Errori
				Case TipoLog.Trace : Return Trace
				Case TipoLog.Eccezione : Return Eccezioni
				Case TipoLog.Dati : Return Dati
				Case TipoLog.Avviso : Return Avvisi
			End Select
			Return False
		End Function

		Friend Function PercorsoFile() As String
			If String.IsNullOrEmpty(NomeFile) Then
				Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Landador.log")
			End If
			Return NomeFile
		End Function
	End Class

End Namespace
