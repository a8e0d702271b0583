Namespace McLog

	''' <summary>
	''' Log dell'applicazione: ogni riga va nel riquadro LogControl (se c'è) e, se le impostazioni lo
	''' chiedono, in coda al file di log.
	''' </summary>
	Public Class Log
		Implements IDisposable

		Private ReadOnly mLockFile As New Object
		Private mImpostazioni As New ImpostazioniLog
		Private mWriter As IO.StreamWriter
		Private mFileAperto As String

		Public Property LogControl As ILogControl
		Public Property MaxControlItem As Integer = 1000
		Public Property DateTimeFormat As String = "dd/MM/yyyy HH:mm:ss.fff"

		Public Property Impostazioni As ImpostazioniLog
			Get
				Return mImpostazioni
			End Get
			Set(ByVal value As ImpostazioniLog)
				If value Is Nothing Then value = New ImpostazioniLog
				mImpostazioni = value
			End Set
		End Property

		Public Sub WriteInfo(ByVal msg As String, ByVal verificaImpostazioni As Boolean)
			Write(msg, TipoLog.Info, verificaImpostazioni)
		End Sub

		Public Sub WriteError(ByVal msg As String, ByVal verificaImpostazioni As Boolean)
			Write(msg, TipoLog.Errore, verificaImpostazioni)
		End Sub

		Public Sub WriteTrace(ByVal msg As String, ByVal verificaImpostazioni As Boolean)
			Write(msg, TipoLog.Trace, verificaImpostazioni)
		End Sub

		Public Sub WriteException(ByVal msg As String, ByVal verificaImpostazioni As Boolean)
			Write(msg, TipoLog.Eccezione, verificaImpostazioni)
		End Sub

		Public Sub WriteDati(ByVal msg As String, ByVal verificaImpostazioni As Boolean)
			Write(msg, TipoLog.Dati, verificaImpostazioni)
		End Sub

		Public Sub WriteAvviso(ByVal msg As String, ByVal verificaImpostazioni As Boolean)
			Write(msg, TipoLog.Avviso, verificaImpostazioni)
		End Sub

		''' <summary>
		''' Scrive una riga. Con verificaImpostazioni la riga è scritta solo se Impostazioni abilita
		''' il suo tipo; senza, è scritta sempre.
		''' </summary>
		Public Sub Write(ByVal msg As String, ByVal tipo As TipoLog, ByVal verificaImpostazioni As Boolean)
			Dim imp As ImpostazioniLog = mImpostazioni
			If verificaImpostazioni AndAlso Not imp.IsAbilitato(tipo) Then Return
			Dim ora As String = Date.Now.ToString(DateTimeFormat)
			Dim ctl As ILogControl = LogControl
			If ctl IsNot Nothing Then
				ctl.AddLine(ora, tipo, msg, MaxControlItem)
			End If
			If imp.SuFile Then
				scriviFile(imp.PercorsoFile(), ora & vbTab & tipo.ToString() & vbTab & msg)
			End If
		End Sub

		Private Sub scriviFile(ByVal file As String, ByVal riga As String)
			SyncLock mLockFile
				Try
					If mWriter Is Nothing OrElse file <> mFileAperto Then
						chiudiFile()
						mWriter = New IO.StreamWriter(New IO.FileStream(file, IO.FileMode.Append, IO.FileAccess.Write, IO.FileShare.ReadWrite))
						mWriter.AutoFlush = True
						mFileAperto = file
					End If
					mWriter.WriteLine(riga)
				Catch ex As Exception
					' Il log non deve fermare l'applicazione: il file non scrivibile si ritenta alla riga dopo.
					chiudiFile()
				End Try
			End SyncLock
		End Sub

		Private Sub chiudiFile()
			If mWriter IsNot Nothing Then
				Try
					mWriter.Dispose()
				Catch
				End Try
				mWriter = Nothing
				mFileAperto = Nothing
			End If
		End Sub

		Public Sub Flush()
			SyncLock mLockFile
				If mWriter IsNot Nothing Then mWriter.Flush()
			End SyncLock
		End Sub

		''' <summary>
		''' Finestra Strumenti > Debug: quali tipi di riga scrivere (i sei Boolean dicono quali
		''' caselle mostrare) e se scriverle anche su file.
		''' </summary>
		Public Sub ShowSettingForm(ByVal owner As IWin32Window, ByVal help As HTMLHelp,
								   ByVal info As Boolean, ByVal errori As Boolean, ByVal trace As Boolean,
								   ByVal eccezioni As Boolean, ByVal dati As Boolean, ByVal avvisi As Boolean,
								   ByVal helpPrefix As String)
			Using f As New frmImpostazioniLog(mImpostazioni, help, helpPrefix, {info, errori, trace, eccezioni, dati, avvisi})
				If f.ShowDialog(owner) = DialogResult.OK Then
					Impostazioni = f.Risultato
				End If
			End Using
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			SyncLock mLockFile
				chiudiFile()
			End SyncLock
		End Sub

	End Class

End Namespace
