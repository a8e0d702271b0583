Namespace My

	''' <summary>
	''' The windowed start of the program: initialises the application and hands the main window
	''' over to it and to the Windows Forms application base.
	''' </summary>
	Friend Class MyApp
		Inherits ApplicationServices.WindowsFormsApplicationBase

		Public Sub New()
			MyBase.New(ApplicationServices.AuthenticationMode.Windows)
			EnableVisualStyles = True
			ShutdownStyle = ApplicationServices.ShutdownMode.AfterMainFormCloses
		End Sub

		Protected Overrides Sub OnCreateMainForm()
			modMain.LandadorApplication.Init(False, False)
			Dim form As New Finestre.frmMain(modMain.LandadorApplication)
			modMain.LandadorApplication.FormMain = form
			MainForm = form
		End Sub

	End Class

End Namespace
