Option Explicit On
Option Strict On
Option Infer Off

Namespace DriverIO

	''' <summary>
	''' Sending: a request waits for its reply (or for the timeout); Idle: nothing is pending.
	''' </summary>
	Public Enum ConnectionStates
		Idle
		Sending
	End Enum

	''' <summary>
	''' The order follows the Config.Parity combo (index = value).
	''' </summary>
	Public Enum ParityEnum
		None
		Even
	End Enum

	Public Enum StopBitEnum
		One
		Two
	End Enum

	Public Enum FlowControlEnum
		None
		RtsCts
	End Enum

	''' <summary>
	''' Results of a CheckIncomingData function: a reply ends only on Completed.
	''' </summary>
	Public Enum CheckIncomingDataResult
		NotEnoughData = -1
		Completed = -2
	End Enum

End Namespace
