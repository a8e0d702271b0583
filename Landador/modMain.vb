Imports System.ComponentModel

Imports Landador.Extensions
Imports Landador.McLog
Imports Landador.Driver
Imports Landador.Utility
Imports System.Configuration.Install
Imports System.Reflection
Imports Landador.Win32.Processes.ForceRead
Imports System.ServiceProcess
Imports Landador.Configurazione
Imports System.ServiceModel

Friend Module modMain

	Public ReadOnly Property LandadorApplication As New LandadorApplication

	Public Const NO_NAME As String = "__NO_NAME__"

	Private Function isProcessCommandLine() As Boolean

		Return False
	End Function

	<STAThread()>
	Sub Main()

		' UserInteractive is False when the process runs as a Windows service, so that case
		' skips the forms and goes to InitService. Mono always answers False: there only a start
		' by mono-service is the service.
		If Environment.UserInteractive OrElse (Type.GetType("Mono.Runtime") IsNot Nothing AndAlso
				Not Environment.GetCommandLineArgs()(0).EndsWith("mono-service.exe", StringComparison.OrdinalIgnoreCase)) Then

			' If run with command line parameters...
			If (isProcessCommandLine()) Then
				Exit Sub
			End If

			Try

				' This must run before any window is created, or it throws
				' InvalidOperationException.
				Application.SetCompatibleTextRenderingDefault(False)

				Dim clientApp As New My.MyApp

				clientApp.Run(Environment.GetCommandLineArgs())

			Catch ex As Exception

				' The logger may not exist yet if startup failed early. The null-conditional
				' call keeps a second exception from hiding this one.
				LandadorApplication.Logger?.WriteException(ex.ToString, True)

				MessageBox.Show(ex.ToString, "Dlms to Modbus", MessageBoxButtons.OK, MessageBoxIcon.Error)
			End Try

		Else

			LandadorApplication.InitService(True, True)

		End If

	End Sub

End Module
