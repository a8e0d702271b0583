Imports System.Globalization
Imports System.Threading

''' <summary>
''' A timer that fires on the wall clock's multiples of its interval (an interval of 15 s fires at
''' :00, :15, :30, :45 of every minute), on a pool thread. Elapsed carries the
''' System.Timers.ElapsedEventArgs of the firing. Creates no control.
''' </summary>
Public Class SyncTimer

	''' <summary>The intervals in seconds; each divides an hour, so the multiples fall the same every hour.</summary>
	Public Enum Intervals
		Second1 = 1
		Second2 = 2
		Second3 = 3
		Second4 = 4
		Second5 = 5
		Second6 = 6
		Second10 = 10
		Second12 = 12
		Second15 = 15
		Second20 = 20
		Second30 = 30
		Minute1 = 60
		Minute2 = 120
		Minute3 = 180
		Minute4 = 240
		Minute5 = 300
		Minute6 = 360
		Minute10 = 600
		Minute12 = 720
		Minute15 = 900
		Minute20 = 1200
		Minute30 = 1800
	End Enum

	Public Event Elapsed(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs)

	Private ReadOnly mLock As New Object
	Private ReadOnly mTimer As New Timers.Timer With {.AutoReset = False}
	Private mInterval As Intervals = Intervals.Second1
	Private mEnabled As Boolean
	''' <summary>The multiple the armed timer aims at.</summary>
	Private mNext As Date

	Public Sub New()
		AddHandler mTimer.Elapsed, AddressOf timerElapsed
	End Sub

	Public Property Interval As Intervals
		Get
			Return mInterval
		End Get
		Set(ByVal value As Intervals)
			SyncLock mLock
				mInterval = value
				If mEnabled Then arm(Now)
			End SyncLock
		End Set
	End Property

	Public Property Enabled As Boolean
		Get
			Return mEnabled
		End Get
		Set(ByVal value As Boolean)
			SyncLock mLock
				mEnabled = value
				If value Then
					arm(Now)
				Else
					mTimer.Stop()
				End If
			End SyncLock
		End Set
	End Property

	''' <summary>The first multiple of the interval after now.</summary>
	Friend Shared Function NextTime(ByVal now As Date, ByVal interval As Intervals) As Date
		Dim ticks As Long = CLng(interval) * TimeSpan.TicksPerSecond
		Return New Date((now.Ticks \ ticks + 1) * ticks, now.Kind)
	End Function

	Private Sub arm(ByVal now As Date)
		mNext = NextTime(now, mInterval)
		mTimer.Stop()
		mTimer.Interval = Math.Max(1.0, (mNext - now).TotalMilliseconds)
		mTimer.Start()
	End Sub

	Private Sub timerElapsed(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs)
		SyncLock mLock
			If Not mEnabled Then Return
			Dim n As Date = e.SignalTime
			If n < mNext Then
				' Woke before the multiple: wait the rest.
				mTimer.Interval = Math.Max(1.0, (mNext - n).TotalMilliseconds)
				mTimer.Start()
				Return
			End If
			arm(n)
		End SyncLock
		RaiseEvent Elapsed(Me, e)
	End Sub

	''' <summary>Every interval: ID (the value in seconds) and Name (IntervalsToString).</summary>
	Public Shared Function GetIntervalsDataTable() As DataTable
		Dim table As New DataTable("Intervals")
		table.Columns.Add("ID", GetType(Integer))
		table.Columns.Add("Name", GetType(String))
		For Each i As Intervals In [Enum].GetValues(GetType(Intervals))
			table.Rows.Add(CInt(i), IntervalsToString(i))
		Next
		Return table
	End Function

	''' <summary>"30 seconds", "1 minute" (Italian "30 secondi", "1 minuto" under an Italian UI culture).</summary>
	Public Shared Function IntervalsToString(ByVal interval As Intervals) As String
		Dim it As Boolean = Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName = "it"
		Dim seconds As Integer = CInt(interval)
		If seconds Mod 60 = 0 Then
			Dim m As Integer = seconds \ 60
			Return m & " " & If(it, If(m = 1, "minuto", "minuti"), If(m = 1, "minute", "minutes"))
		End If
		Return seconds & " " & If(it, If(seconds = 1, "secondo", "secondi"), If(seconds = 1, "second", "seconds"))
	End Function

End Class
