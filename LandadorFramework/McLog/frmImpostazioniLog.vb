Namespace McLog

	''' <summary>
	''' Finestra delle impostazioni del Log, costruita nel codice.
	''' </summary>
	Friend Class frmImpostazioniLog
		Inherits Form

		''' <summary>
		''' Holds six checkboxes whose indexes follow the TipoLog values 0 to 5 (Info, Errore,
		''' Trace, Eccezione, Dati, Avviso); Risultato reads them back by those same indexes.
		''' </summary>
		Private ReadOnly mTipi As CheckBox()
		Private ReadOnly chkSuFile As New CheckBox
		Private ReadOnly txtFile As New TextBox
		Private ReadOnly mHelp As HTMLHelp
		Private ReadOnly mHelpPrefix As String

		''' <summary>
		''' visibili needs at least six entries, and entry i shows or hides the box for type i. A
		''' hidden box keeps the value from imp, so Risultato returns that value unchanged.
		''' </summary>
		Public Sub New(ByVal imp As ImpostazioniLog, ByVal help As HTMLHelp, ByVal helpPrefix As String, ByVal visibili As Boolean())
			mHelp = help
			mHelpPrefix = helpPrefix
			Text = "Log"
			FormBorderStyle = FormBorderStyle.FixedDialog
			MaximizeBox = False
			MinimizeBox = False
			ShowInTaskbar = False
			StartPosition = FormStartPosition.CenterParent
			ClientSize = New Size(380, 300)

			Dim nomi As String() = {"Info", "Errors", "Trace", "Exceptions", "Data", "Warnings"}
			Dim valori As Boolean() = {imp.Info, imp.Errori, imp.Trace, imp.Eccezioni, imp.Dati, imp.Avvisi}
			mTipi = New CheckBox(5) {}
			Dim y As Integer = 12
			' Only visible boxes move y down by 26, so hidden boxes leave no gap. With four
			' visible boxes, y ends at 12 + 4*26 = 116.
			For i As Integer = 0 To 5
				mTipi(i) = New CheckBox With {.Text = nomi(i), .Checked = valori(i), .Visible = visibili(i),
											  .Location = New Point(16, y), .AutoSize = True}
				Controls.Add(mTipi(i))
				If visibili(i) Then y += 26
			Next

			chkSuFile.Text = "Write to file"
			chkSuFile.Checked = imp.SuFile
			chkSuFile.AutoSize = True
			chkSuFile.Location = New Point(16, y + 8)
			txtFile.Text = imp.NomeFile
			txtFile.SetBounds(16, y + 34, 310, 22)
			Dim btnSfoglia As New Button With {.Text = "...", .Bounds = New Rectangle(332, y + 33, 32, 24)}
			AddHandler btnSfoglia.Click, AddressOf sfoglia
			Controls.AddRange(New Control() {chkSuFile, txtFile, btnSfoglia})

			' The file row ends at y+56 (text box at y+34, 22 high), so adding 76 leaves room
			' below it for the button row.
			y += 76
			Dim btnOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Bounds = New Rectangle(120, y, 75, 26)}
			Dim btnAnnulla As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Bounds = New Rectangle(204, y, 75, 26)}
			' The help button is disabled when no HTMLHelp is given, so aiuto never runs with a
			' Nothing mHelp.
			Dim btnHelp As New Button With {.Text = "?", .Bounds = New Rectangle(288, y, 75, 26), .Enabled = help IsNot Nothing}
			AddHandler btnHelp.Click, AddressOf aiuto
			Controls.AddRange(New Control() {btnOk, btnAnnulla, btnHelp})
			AcceptButton = btnOk
			CancelButton = btnAnnulla
			' The dialog height is recomputed from y, so it shrinks when fewer types are visible.
			ClientSize = New Size(380, y + 38)
		End Sub

		''' <summary>Le impostazioni scelte; i tipi nascosti restano come erano.</summary>
		Public ReadOnly Property Risultato As ImpostazioniLog
			Get
				Return New ImpostazioniLog With {.Info = mTipi(0).Checked, .Errori = mTipi(1).Checked,
					.Trace = mTipi(2).Checked, .Eccezioni = mTipi(3).Checked, .Dati = mTipi(4).Checked,
					.Avvisi = mTipi(5).Checked, .SuFile = chkSuFile.Checked, .NomeFile = txtFile.Text.Trim()}
			End Get
		End Property

		Private Sub sfoglia(ByVal sender As Object, ByVal e As EventArgs)
			' The second filter entry shows all files. An existing file can be chosen without an
			' overwrite warning.
			Using d As New SaveFileDialog With {.Filter = "Log (*.log)|*.log|*.*|*.*", .OverwritePrompt = False, .FileName = txtFile.Text}
				If d.ShowDialog(Me) = DialogResult.OK Then txtFile.Text = d.FileName
			End Using
		End Sub

		Private Sub aiuto(ByVal sender As Object, ByVal e As EventArgs)
			' The help topic name is always the given prefix followed by "Log.htm".
			mHelp.VisualizzaTopic(mHelpPrefix & "Log.htm", Me)
		End Sub

	End Class

End Namespace
