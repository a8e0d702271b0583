Option Explicit On
Option Strict On
Option Infer Off

Namespace DriverIO

	''' <summary>
	''' Hayes AT commands for a modem on the channel. Each command method returns the text to
	''' send (the caller adds CR LF where the modem needs it) and remembers it as the pending
	''' Command until ResetCommand.
	''' </summary>
	Public Class Modem

		Public Enum ModemCommands
			None
			Init
			Dial
			Escape
			HangUp
		End Enum

		Public Enum ModemStatus
			Timeout
			NoCarrier
			NoAnswer
			NoDialtone
			[Error]
			Busy
		End Enum

		Public Enum EchoFlags
			EchoOff
			EchoOn
		End Enum

		''' <summary>
		''' Default leaves the modem's setting as it is.
		''' </summary>
		Public Enum SpeakerFlags
			[Default]
		End Enum

		Public Enum VolumeFlags
			[Default]
		End Enum

		Private mCommand As ModemCommands = ModemCommands.None
		Private mLastCommand As String = String.Empty

		''' <summary>
		''' False dials with a plain ATD (no T).
		''' </summary>
		Public Property ToneDialing As Boolean = True
		Public Property DialTimeout As Integer

		Public ReadOnly Property Command As ModemCommands
			Get
				Return mCommand
			End Get
		End Property

		Public ReadOnly Property LastCommand As String
			Get
				Return mLastCommand
			End Get
		End Property

		''' <summary>
		''' E.g. ATE1DT0123456 for echo on and tone dialling.
		''' </summary>
		Public Function Dial(ByVal number As String, ByVal echo As EchoFlags, ByVal speaker As SpeakerFlags, ByVal volume As VolumeFlags) As String
			Dim text As String = "AT"
			If echo = EchoFlags.EchoOn Then text &= "E1" Else text &= "E0"
			text &= "D"
			If ToneDialing Then text &= "T"
			Return setCommand(ModemCommands.Dial, text & number)
		End Function

		''' <summary>
		''' Back to command mode; sent alone, without CR LF.
		''' </summary>
		Public Function Escape() As String
			Return setCommand(ModemCommands.Escape, "+++")
		End Function

		Public Function HangUp() As String
			Return setCommand(ModemCommands.HangUp, "ATH")
		End Function

		Public Sub ResetCommand()
			mCommand = ModemCommands.None
		End Sub

		Private Function setCommand(ByVal command As ModemCommands, ByVal text As String) As String
			mCommand = command
			mLastCommand = text
			Return text
		End Function

	End Class

End Namespace
