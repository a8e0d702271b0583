Option Explicit On
Option Strict On
Option Infer Off

Namespace DriverIO

	''' <summary>
	''' Holds a host and port fixed at construction and read back through two properties. Neither
	''' value is checked, so any host string is kept.
	''' </summary>
	Public Class TCPParameters

		Private ReadOnly mHost As String
		Private ReadOnly mPort As Integer

		Public Sub New(ByVal host As String, ByVal port As Integer)
			mHost = host
			mPort = port
		End Sub

		Public ReadOnly Property Host() As String
			Get
				Return mHost
			End Get
		End Property

		Public ReadOnly Property Port() As Integer
			Get
				Return mPort
			End Get
		End Property

	End Class

End Namespace
