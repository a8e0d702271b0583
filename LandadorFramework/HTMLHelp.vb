''' <summary>
''' Guida in linea: apre la pagina &lt;Cartella&gt;/&lt;topic&gt; con il browser del sistema.
''' </summary>
Public Class HTMLHelp

	''' <summary>Cartella delle pagine della guida.</summary>
	Public Property Cartella As String

	Public Sub New()
		Me.New(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Help"))
	End Sub

	Public Sub New(ByVal cartella As String)
		Me.Cartella = cartella
	End Sub

	Public Sub VisualizzaTopic(ByVal topic As String, ByVal owner As IWin32Window)
		' I topic usano "\" come separatore (es. "Database\Database.htm").
		Dim relativo As String = topic.Replace("\"c, IO.Path.DirectorySeparatorChar).Replace("/"c, IO.Path.DirectorySeparatorChar)
		Apri(IO.Path.Combine(Cartella, relativo), owner)
	End Sub

	''' <summary>Apre un file o un indirizzo con il programma predefinito del sistema.</summary>
	Friend Shared Sub Apri(ByVal target As String, ByVal owner As IWin32Window)
		Try
			If Environment.OSVersion.Platform = PlatformID.Unix OrElse Environment.OSVersion.Platform = PlatformID.MacOSX Then
				Process.Start(New ProcessStartInfo("xdg-open", """" & target & """") With {.UseShellExecute = False})
			Else
				Process.Start(target)
			End If
		Catch ex As Exception
			MessageBox.Show(owner, target & vbNewLine & ex.Message, "Help", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

End Class
