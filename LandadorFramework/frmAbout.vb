''' <summary>
''' Finestra "Informazioni su", costruita nel codice. FileInfo è il file dei termini di licenza
''' mostrato nel riquadro in basso.
''' </summary>
Public Class frmAbout
	Inherits Form

	Public Property LogoImage As Image
	Public Property Web As String
	Public Property Email As String
	Public Property ApplicationName As String
	Public Property Version As String
	Public Property Company As String
	Public Property Copyright As String
	Public Property ByLandador As Boolean
	Public Property FileInfo As String

	''' <summary>
	''' The controls are built again on each call, so properties set between two calls show up, and
	''' ShowDialog returns only when the dialog is closed.
	''' </summary>
	Public Sub ShowAbout(ByVal owner As IWin32Window)
		costruisci()
		ShowDialog(owner)
	End Sub

	Private Sub costruisci()
		' Clearing first keeps a second ShowAbout from stacking a new set of controls on the old
		' one.
		Controls.Clear()
		Text = ApplicationName
		FormBorderStyle = FormBorderStyle.FixedDialog
		MaximizeBox = False
		MinimizeBox = False
		ShowInTaskbar = False
		StartPosition = FormStartPosition.CenterParent
		ClientSize = New Size(480, 380)

		Dim x As Integer = 12
		If LogoImage IsNot Nothing Then
			Controls.Add(New PictureBox With {.Image = LogoImage, .SizeMode = PictureBoxSizeMode.Zoom, .Bounds = New Rectangle(12, 12, 128, 128)})
			' With a logo, the text column starts right of the 128-pixel picture; each width is
			' 468 - x, so the right edge stays 12 pixels inside the 480-pixel client area.
			x = 152
		End If
		Dim righe As New List(Of String) From {ApplicationName, Version, Company, Copyright}
		If ByLandador Then righe.Add("by Landador")
		' Empty or Nothing entries are dropped, so a missing Version or Company leaves no blank
		' line.
		Controls.Add(New Label With {.Bounds = New Rectangle(x, 12, 468 - x, 84), .Text = String.Join(vbNewLine, righe.Where(Function(r) Not String.IsNullOrEmpty(r)))})
		aggiungiLink(x, 100, Web, Web)
		' aggiungiLink returns before using the target when Email is empty, so Nothing is never
		' opened.
		aggiungiLink(x, 120, Email, If(String.IsNullOrEmpty(Email), Nothing, "mailto:" & Email))

		Dim rtb As New RichTextBox With {.Bounds = New Rectangle(12, 148, 456, 188), .ReadOnly = True}
		If Not String.IsNullOrEmpty(FileInfo) AndAlso IO.File.Exists(FileInfo) Then
			' Only an ".rtf" extension, in any letter case, is loaded as rich text; other files
			' are shown as plain text, and a missing or unset file leaves the box empty.
			If IO.Path.GetExtension(FileInfo).Equals(".rtf", StringComparison.OrdinalIgnoreCase) Then
				rtb.LoadFile(FileInfo)
			Else
				rtb.Text = IO.File.ReadAllText(FileInfo)
			End If
		End If
		Controls.Add(rtb)
		Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Bounds = New Rectangle(393, 344, 75, 26)}
		Controls.Add(ok)
		' The OK button carries DialogResult.OK, so Enter or a click closes the dialog.
		AcceptButton = ok
	End Sub

	Private Sub aggiungiLink(ByVal x As Integer, ByVal y As Integer, ByVal testo As String, ByVal destinazione As String)
		If String.IsNullOrEmpty(testo) Then Return
		Dim l As New LinkLabel With {.Text = testo, .Bounds = New Rectangle(x, y, 468 - x, 18)}
		' The lambda keeps this call's destinazione, so each link opens its own target through
		' HTMLHelp.Apri with this form.
		AddHandler l.LinkClicked, Sub(s, e) HTMLHelp.Apri(destinazione, Me)
		Controls.Add(l)
	End Sub

End Class
