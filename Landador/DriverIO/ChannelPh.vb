Option Explicit On
Option Strict On
Option Infer Off

Imports System.Threading

Namespace DriverIO

	''' <summary>
	''' Base of the physical channels. Connect opens the line on a worker thread, then calls
	''' ConnectedCallback (ErrorCallback on failure). Receive, and SendAndReceive after sending, read
	''' the reply on a worker thread: it is complete when CheckIncomingData returns Completed, when
	''' FixedResponseLength bytes are in, or, with neither set, when no byte follows for
	''' ReadIntervalTimeout ms. No byte for Timeout ms calls TimeoutCallback. State is back to Idle
	''' before any callback runs, so a callback may send again.
	''' </summary>
	Public MustInherit Class ChannelPh

		Private Const PollInterval As Integer = 10

		Private mErrorCallback As MsgEventHandler
		Private mTimeoutCallback As EventHandler
		Private mState As ConnectionStates = ConnectionStates.Idle
		Private mTimeout As Integer = 1000
		' Disconnect and every new read advance it; a worker that sees it changed ends silently.
		Private mGeneration As Integer

		Public Property ConnectedCallback As EventHandler
		Public Property LogCallback As LogEventHandler
		Public Property DataReceivedCallback As DataEventHandler
		Public Property CheckIncomingData As Func(Of Byte(), Integer)
		Public Property ReadIntervalTimeout As Integer = 30
		Public Property FixedResponseLength As Integer = Integer.MinValue

		''' <summary>
		''' Nothing removes every handler; any other value joins those already set, so a data link
		''' that attached its own handler still sees the error before its owner's handler runs.
		''' </summary>
		Public Property ErrorCallback As MsgEventHandler
			Get
				Return mErrorCallback
			End Get
			Set(ByVal value As MsgEventHandler)
				If value Is Nothing Then
					mErrorCallback = Nothing
				Else
					mErrorCallback = CType([Delegate].Combine(mErrorCallback, value), MsgEventHandler)
				End If
			End Set
		End Property

		''' <summary>
		''' Joins handlers like ErrorCallback.
		''' </summary>
		Public Property TimeoutCallback As EventHandler
			Get
				Return mTimeoutCallback
			End Get
			Set(ByVal value As EventHandler)
				If value Is Nothing Then
					mTimeoutCallback = Nothing
				Else
					mTimeoutCallback = CType([Delegate].Combine(mTimeoutCallback, value), EventHandler)
				End If
			End Set
		End Property

		Public ReadOnly Property State As ConnectionStates
			Get
				Return mState
			End Get
		End Property

		Public Sub SetTimeout(ByVal milliseconds As Integer)
			mTimeout = milliseconds
		End Sub

		Protected MustOverride Sub OpenChannel()
		Protected MustOverride Sub CloseChannel()
		Protected MustOverride Sub WriteChannel(ByVal bytes() As Byte)
		''' <summary>
		''' Reads what has arrived, waiting at most timeout ms; 0 when nothing came.
		''' </summary>
		Protected MustOverride Function ReadChannel(ByVal buffer() As Byte, ByVal timeout As Integer) As Integer

		Public Sub Connect()
			Dim generation As Integer = Interlocked.Increment(mGeneration)
			startWorker(Sub() connectWorker(generation))
		End Sub

		Public Sub Disconnect()
			Interlocked.Increment(mGeneration)
			mState = ConnectionStates.Idle
			CloseChannel()
		End Sub

		''' <summary>
		''' Sends without waiting for a reply. A failure goes to ErrorCallback and gives False.
		''' </summary>
		Public Overridable Function Send(ByVal bytes() As Byte) As Boolean
			Try
				OnLog(bytes, True)
				WriteChannel(bytes)
				Return True
			Catch ex As Exception
				mState = ConnectionStates.Idle
				OnError(ex.Message)
				Return False
			End Try
		End Function

		Public Sub SendAndReceive(ByVal bytes() As Byte)
			mState = ConnectionStates.Sending
			If Send(bytes) Then Receive()
		End Sub

		Public Sub SendAndReceive(ByVal text As String)
			SendAndReceive(System.Text.Encoding.ASCII.GetBytes(text))
		End Sub

		Public Sub Receive()
			mState = ConnectionStates.Sending
			Dim generation As Integer = Interlocked.Increment(mGeneration)
			startWorker(Sub() receiveWorker(generation))
		End Sub

		''' <summary>
		''' Sets bit 7 of each byte so that every byte holds an even number of ones (7 data bits,
		''' even parity).
		''' </summary>
		Public Shared Sub ParityEven(ByVal bytes() As Byte)
			For i As Integer = 0 To bytes.Length - 1
				Dim value As Integer = bytes(i) And &H7F
				Dim ones As Integer = 0
				Dim rest As Integer = value
				While rest <> 0
					ones += rest And 1
					rest >>= 1
				End While
				If (ones And 1) = 1 Then value = value Or &H80
				bytes(i) = CByte(value)
			Next
		End Sub

		''' <summary>
		''' Clears bit 7 of each byte.
		''' </summary>
		Public Shared Sub ParityRemove(ByVal bytes() As Byte)
			For i As Integer = 0 To bytes.Length - 1
				bytes(i) = CByte(bytes(i) And &H7F)
			Next
		End Sub

		''' <summary>
		''' Logs a complete reply and hands it to DataReceivedCallback.
		''' </summary>
		Protected Overridable Sub OnData(ByVal bytes() As Byte)
			OnLog(bytes, False)
			Dim callback As DataEventHandler = DataReceivedCallback
			If callback IsNot Nothing Then callback(Me, New DataEventArgs(bytes))
		End Sub

		Protected Sub OnError(ByVal message As String)
			Dim callback As MsgEventHandler = mErrorCallback
			If callback IsNot Nothing Then callback(Me, New MsgEventArgs(message))
		End Sub

		Private Sub OnLog(ByVal bytes() As Byte, ByVal send As Boolean)
			Dim callback As LogEventHandler = LogCallback
			If callback IsNot Nothing Then callback(Me, New LogEventArgs(bytes, send))
		End Sub

		Private Shared Sub startWorker(ByVal work As ThreadStart)
			Dim t As New Thread(work)
			t.IsBackground = True
			t.Start()
		End Sub

		Private Function isCurrent(ByVal generation As Integer) As Boolean
			Return Volatile.Read(mGeneration) = generation
		End Function

		Private Sub connectWorker(ByVal generation As Integer)
			Try
				OpenChannel()
			Catch ex As Exception
				If isCurrent(generation) Then OnError(ex.Message)
				Return
			End Try
			If Not isCurrent(generation) Then
				' Disconnect came while the line was opening.
				CloseChannel()
				Return
			End If
			mState = ConnectionStates.Idle
			Dim callback As EventHandler = ConnectedCallback
			If callback IsNot Nothing Then callback(Me, EventArgs.Empty)
		End Sub

		Private Sub receiveWorker(ByVal generation As Integer)
			Dim received As New List(Of Byte)
			Dim chunk(4095) As Byte
			' time since the last byte (or since the start)
			Dim quiet As Stopwatch = Stopwatch.StartNew()
			Dim complete As Boolean = False
			Try
				Do
					Dim count As Integer = ReadChannel(chunk, PollInterval)
					If Not isCurrent(generation) Then Return
					If count > 0 Then
						For i As Integer = 0 To count - 1
							received.Add(chunk(i))
						Next
						quiet.Restart()
						complete = isComplete(received)
					ElseIf received.Count > 0 AndAlso CheckIncomingData Is Nothing AndAlso FixedResponseLength <= 0 Then
						complete = quiet.ElapsedMilliseconds >= ReadIntervalTimeout
					End If
				Loop Until complete OrElse quiet.ElapsedMilliseconds >= mTimeout
			Catch ex As Exception
				If isCurrent(generation) Then
					mState = ConnectionStates.Idle
					OnError(ex.Message)
				End If
				Return
			End Try
			mState = ConnectionStates.Idle
			If complete Then
				OnData(received.ToArray)
			Else
				Dim callback As EventHandler = mTimeoutCallback
				If callback IsNot Nothing Then callback(Me, EventArgs.Empty)
			End If
		End Sub

		Private Function isComplete(ByVal received As List(Of Byte)) As Boolean
			If FixedResponseLength > 0 Then Return received.Count >= FixedResponseLength
			Dim check As Func(Of Byte(), Integer) = CheckIncomingData
			If check Is Nothing Then Return False
			Return check(received.ToArray) = CheckIncomingDataResult.Completed
		End Function

	End Class

End Namespace
