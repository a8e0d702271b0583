Namespace Update

	''' <summary>
	''' Controllo aggiornamenti: legge l'ultima versione del prodotto da UpdateAddress e la mostra
	''' accanto a quella in uso.
	''' </summary>
	Public Class CheckUpdate

		''' <summary>
		''' Indirizzo del file con l'ultima versione; {0} è il codice del prodotto. Il programma lo
		''' imposta dalle sue impostazioni.
		''' </summary>
		Public Shared Property UpdateAddress As String = "http://127.0.0.1:8090/{0}/version.txt"

		Public Shared Property TimeoutMs As Integer = 5000

		''' <summary>Legge l'ultima versione del prodotto (prima riga del file).</summary>
		Public Shared Function GetLatestVersion(ByVal productId As Integer) As Version
			Dim req As Net.WebRequest = Net.WebRequest.Create(String.Format(UpdateAddress, productId))
			req.Timeout = TimeoutMs
			Using resp As Net.WebResponse = req.GetResponse(), r As New IO.StreamReader(resp.GetResponseStream())
				Return New Version(r.ReadLine().Trim())
			End Using
		End Function

		Public Shared Sub ShowUpdateForm(ByVal productId As Integer, ByVal owner As IWin32Window)
			Dim asm As Reflection.Assembly = If(Reflection.Assembly.GetEntryAssembly(), Reflection.Assembly.GetCallingAssembly())
			Dim corrente As Version = asm.GetName().Version
			Dim esito As String
			Dim ultima As String
			Cursor.Current = Cursors.WaitCursor
			Try
				Dim v As Version = GetLatestVersion(productId)
				ultima = v.ToString()
				esito = If(v > corrente, "A newer version is available.", "This version is up to date.")
			Catch ex As Exception
				ultima = "?"
				esito = "Check failed: " & ex.Message
			Finally
				Cursor.Current = Cursors.Default
			End Try

			Using f As New Form With {.Text = "Update", .FormBorderStyle = FormBorderStyle.FixedDialog,
				.MaximizeBox = False, .MinimizeBox = False, .ShowInTaskbar = False,
				.StartPosition = FormStartPosition.CenterParent, .ClientSize = New Size(360, 130)}
				Dim lbl As New Label With {.Bounds = New Rectangle(12, 12, 336, 74),
					.Text = "Current version: " & corrente.ToString() & vbNewLine &
							"Newest version: " & ultima & vbNewLine & vbNewLine & esito}
				Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Bounds = New Rectangle(273, 94, 75, 26)}
				f.Controls.AddRange(New Control() {lbl, ok})
				f.AcceptButton = ok
				f.ShowDialog(owner)
			End Using
		End Sub

	End Class

End Namespace
