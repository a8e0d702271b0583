Imports System.Windows.Forms

''' <summary>J1: the program's start, as My.MyApp joins it (Init, then the main window).</summary>
<Collection("App")>
Public Class AppTests

	<Fact>
	Public Sub MainWindowOpensWithANewProject()
		Dim app = TestHost.App()
		Using form As New Landador.Finestre.frmMain(app)
			app.FormMain = form
			form.Show()
			Application.DoEvents()
			Assert.Equal(Landador.modMain.NO_NAME, app.Progetto.File)
			Assert.Equal(0, app.Progetto.Connessioni.Count)
			Assert.True(form.MainMenuStrip IsNot Nothing OrElse form.Controls.OfType(Of MenuStrip).Any)
			Assert.False(app.License.LicenzaOK())
			form.Close()
		End Using
	End Sub

End Class
