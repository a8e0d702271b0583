Option Explicit On
Option Strict On
Option Infer Off

Imports System.Configuration
Imports System.IO.Ports

Namespace DriverIO

	Public NotInheritable Class RS232

		Private Sub New()
		End Sub

		''' <summary>
		''' Device of COM port n: the appSettings key "COMn" when set (e.g. a pseudo-terminal
		''' linked to a TCP port), else COMn on Windows and /dev/ttyS(n-1) elsewhere.
		''' </summary>
		Public Shared Function PortName(ByVal port As Integer) As String
			Dim name As String = ConfigurationManager.AppSettings("COM" & port.ToString)
			If Not String.IsNullOrEmpty(name) Then Return name
			If Environment.OSVersion.Platform = PlatformID.Win32NT Then Return "COM" & port.ToString
			Return "/dev/ttyS" & (port - 1).ToString
		End Function

		''' <summary>
		''' True when the port's device can be opened now (as ChannelSerialPortAPI opens it).
		''' </summary>
		Public Shared Function IsPortAvailable(ByVal port As Integer) As Boolean
			Dim name As String = PortName(port)
			Try
				Using sp As New SerialPort(name)
					sp.Open()
				End Using
				Return True
			Catch ex As IO.IOException When Environment.OSVersion.Platform = PlatformID.Unix
				Try
					Using New PseudoTerminal(name)
					End Using
					Return True
				Catch
					Return False
				End Try
			Catch ex As Exception
				Return False
			End Try
		End Function

	End Class

End Namespace
