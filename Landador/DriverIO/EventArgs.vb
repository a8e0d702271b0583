Option Explicit On
Option Strict On
Option Infer Off

Namespace DriverIO

	''' <summary>
	''' ChannelPh passes itself as sender. A MsgEventHandler carries the exception message of a
	''' failed open, send or read.
	''' </summary>
	Public Delegate Sub MsgEventHandler(ByVal sender As Object, ByVal e As MsgEventArgs)
	Public Delegate Sub LogMsgEventHandler(ByVal sender As Object, ByVal e As LogMsgEventArgs)
	Public Delegate Sub DataEventHandler(ByVal sender As Object, ByVal e As DataEventArgs)
	Public Delegate Sub LogEventHandler(ByVal sender As Object, ByVal e As LogEventArgs)

	Public Class MsgEventArgs
		Inherits EventArgs

		Private ReadOnly mMessage As String

		Public Sub New(ByVal message As String)
			mMessage = message
		End Sub

		Public ReadOnly Property Message() As String
			Get
				Return mMessage
			End Get
		End Property
	End Class

	''' <summary>
	''' Received bytes; Message gives them as ASCII text.
	''' </summary>
	Public Class DataEventArgs
		Inherits EventArgs

		Private ReadOnly mBytes() As Byte

		Public Sub New(ByVal bytes() As Byte)
			' The array is kept by reference, not copied, so a handler that changes Bytes changes
			' what later handlers and the log see.
			mBytes = bytes
		End Sub

		Public ReadOnly Property Bytes() As Byte()
			Get
				Return mBytes
			End Get
		End Property

		Public ReadOnly Property Message() As String
			Get
				' Decoded again on each call; bytes above 127 come out as '?', so binary replies
				' should be read through Bytes.
				Return System.Text.Encoding.ASCII.GetString(mBytes)
			End Get
		End Property
	End Class

	''' <summary>
	''' Bytes that went out (Send = True) or came in on a channel.
	''' </summary>
	Public Class LogEventArgs
		Inherits EventArgs

		Private ReadOnly mBytes() As Byte
		Private ReadOnly mSend As Boolean

		''' <summary>
		''' ChannelPh logs True just before writing the request and False for each complete reply,
		''' with the same array it then hands on.
		''' </summary>
		Public Sub New(ByVal bytes() As Byte, ByVal send As Boolean)
			mBytes = bytes
			mSend = send
		End Sub

		Public ReadOnly Property Bytes() As Byte()
			Get
				Return mBytes
			End Get
		End Property

		Public ReadOnly Property Send() As Boolean
			Get
				Return mSend
			End Get
		End Property
	End Class

	Public Class LogMsgEventArgs
		Inherits EventArgs

		Private ReadOnly mMessage As String
		Private ReadOnly mSend As Boolean

		''' <summary>
		''' Same Send meaning as LogEventArgs, but it carries text instead of raw bytes.
		''' </summary>
		Public Sub New(ByVal message As String, ByVal send As Boolean)
			mMessage = message
			mSend = send
		End Sub

		Public ReadOnly Property Message() As String
			Get
				Return mMessage
			End Get
		End Property

		Public ReadOnly Property Send() As Boolean
			Get
				Return mSend
			End Get
		End Property
	End Class

End Namespace
