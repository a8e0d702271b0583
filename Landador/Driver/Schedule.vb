' Describes when a recurring job runs: a list of clock times, day filters by weekday and by day of
' month, and optional repetition flags. IsTimeScheduled decides whether a given moment matches.
' NextTimeScheduled walks forward day by day from now, calling it to find the next match. The text
' properties turn the same lists into display strings. The weekday list must hold seven entries
' (Monday first, Sunday last) and the month-day list 31, which the Boolean constructor sets up.
Imports System.Xml.Serialization
Imports Landador.Extensions
Imports Landador.Risorse

Namespace Driver
    Public Class Schedule
        Public Const NumDaysOfWeek As Integer = 7
        Public Const NumDaysOfMonth As Integer = 31

#Region " Constructor "

        ''' <summary>
        ''' Leaves Times, WeekDay and MonthDay empty; the day lists must be filled before
        ''' IsTimeScheduled or the text properties are used.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' With init set, every weekday is enabled and all 31 month days are disabled.
        ''' </summary>
        Public Sub New(ByVal init As Boolean)
            Me.New()
            If init Then
                mWeekDay.AddRange(New Boolean() {True, True, True, True, True, True, True})
                For counter As Integer = 0 To 30
                    mMonthDay.Add(False)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Searches today and the next 30 days. For each day, entries of Times are tried in list
        ''' order, and the first one later than now that IsTimeScheduled accepts is returned, so
        ''' order matters when times are unsorted. Only the date part of the starting value is used.
        ''' If nothing matches, a fixed fallback value is returned.
        ''' </summary>
        Public Function NextTimeScheduled() As DateTime
            Dim time As DateTime = GetTimeHHmm(Now)
            For dayCounter As Integer = 1 To NumDaysOfMonth
                For Each timeToCheck As DateTime In mTimes
                    time = New DateTime(time.Year, time.Month, time.Day, timeToCheck.Hour, timeToCheck.Minute, 0)
                    If time > Now AndAlso IsTimeScheduled(time) Then
                        Return time
                    End If
                Next
                ' Moves to midnight of the next day; AddDays handles month and year rollover.
                time = New DateTime(time.Year, time.Month, time.Day, 0, 0, 0).AddDays(1)
            Next
            Return New DateTime(2000, 1, 1)
        End Function

        ''' <summary>
        ''' A time matches when its hour and minute equal one of Times (seconds are ignored) and
        ''' either its weekday or its day of month is enabled. Example: Times holds 06:30 and time
        ''' is a Sunday at 06:30:45; Sunday maps to index 6, so WeekDay(6) = True schedules it even
        ''' if MonthDay is all False.
        ''' </summary>
        Public Function IsTimeScheduled(ByVal time As DateTime) As Boolean
            Dim timeEnabled As Boolean = False
            For Each timeDefined As DateTime In mTimes
                If timeDefined.Hour = time.Hour AndAlso timeDefined.Minute = time.Minute Then
                    timeEnabled = True : Exit For
                End If
            Next

            If timeEnabled Then
                timeEnabled = False
                Dim weekDayIndex As Integer
                ' DayOfWeek numbers Sunday as 0, so it is moved to the end: Monday (1) becomes
                ' index 0 and Sunday index 6.
                If time.DayOfWeek = DayOfWeek.Sunday Then
                    weekDayIndex = 6
                Else
                    weekDayIndex = time.DayOfWeek - 1
                End If

                If mWeekDay(weekDayIndex) Then timeEnabled = True
                If mMonthDay(time.Day - 1) Then timeEnabled = True
            End If

            Return timeEnabled
        End Function

#End Region

#Region " Dati "

        Private ReadOnly Property LandadorApplication() As LandadorApplication
            Get
                Return modMain.LandadorApplication
            End Get
        End Property
        Private ReadOnly Property Logger() As McLog.Log
            Get
                Return modMain.LandadorApplication.Logger
            End Get
        End Property


        ''' <summary>
        ''' Owning collection; it is excluded from XML serialization, so it is not restored on
        ''' deserialization and has to be set again.
        ''' </summary>
        Private mParent As Schedules = Nothing
        <XmlIgnore()> _
        Public Property Parent() As Schedules
            Get
                Return mParent
            End Get
            Set(ByVal value As Schedules)
                mParent = value
            End Set
        End Property

        Private mName As String
        Public Property Name() As String
            Get
                Return mName
            End Get
            Set(ByVal value As String)
                mName = value
            End Set
        End Property

        Private mID As Integer = 0
        Public Property ID() As Integer
            Get
                Return mID
            End Get
            Set(ByVal value As Integer)
                mID = value
            End Set
        End Property

        Private mDescription As String
        Public Property Description() As String
            Get
                Return mDescription
            End Get
            Set(ByVal value As String)
                mDescription = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return Name
        End Function

        Private mTimes As New List(Of DateTime)
        Public ReadOnly Property Times() As List(Of DateTime)
            Get
                Return mTimes
            End Get
        End Property

        Private mWeekDay As New List(Of Boolean)
        Public ReadOnly Property WeekDay() As List(Of Boolean)
            Get
                Return mWeekDay
            End Get
        End Property
        Private mMonthDay As New List(Of Boolean)
        Public ReadOnly Property MonthDay() As List(Of Boolean)
            Get
                Return mMonthDay
            End Get
        End Property

        ''' <summary>
        ''' Returns the all-days text when every weekday is set. Otherwise it joins short names of
        ''' the enabled days, passing 1 for Monday through 7 for Sunday. Each entry is followed by
        ''' the two-character ", " that RemoveRight(2) takes off.
        ''' </summary>
        Public ReadOnly Property WeekDayToString() As String
            Get
                Dim weekDayDescription As String = String.Empty
                If AllDays Then
                    Return TestiApp.AllDays
                End If
                For dayCounter As Integer = 0 To 6
                    If mWeekDay(dayCounter) Then
                        weekDayDescription &= DayToStringShort(dayCounter + 1) & ", "
                    End If
                Next
                weekDayDescription = weekDayDescription.RemoveRight(2)
                Return weekDayDescription
            End Get
        End Property

        ''' <summary>
        ''' The AllDays check looks at weekdays, so when all seven are set this returns the all-days
        ''' text whatever MonthDay holds. Otherwise enabled month days are listed 1-based, e.g.
        ''' indexes 0 and 14 give "1, 15".
        ''' </summary>
        Public ReadOnly Property MonthDayToString() As String
            Get
                Dim monthDayDescription As String = String.Empty
                If AllDays Then
                    Return TestiApp.AllDays
                End If
                For dayCounter As Integer = 0 To 30
                    If mMonthDay(dayCounter) Then
                        monthDayDescription &= (dayCounter + 1).ToString & ", "
                    End If
                Next
                monthDayDescription = monthDayDescription.RemoveRight(2)
                Return monthDayDescription
            End Get
        End Property

        ''' <summary>
        ''' Times are listed in stored order using HourFormat; an empty list yields the shared
        ''' "none" text.
        ''' </summary>
        Public ReadOnly Property TimesToString() As String
            Get
                Dim timesDescription As String = String.Empty
                If mTimes.Count = 0 Then Return TestiCommon.Nessuna
                For timeCounter As Integer = 0 To mTimes.Count - 1
                    timesDescription &= mTimes.Item(timeCounter).ToString(HourFormat) & ", "
                Next
                timesDescription = timesDescription.RemoveRight(2)
                Return timesDescription
            End Get
        End Property

        ''' <summary>
        ''' True only when all of the first seven weekday flags are set; the list needs at least
        ''' seven entries.
        ''' </summary>
        Public ReadOnly Property AllDays() As Boolean
            Get
                For counter As Integer = 0 To 6
                    If Not mWeekDay(counter) Then
                        Return False
                    End If
                Next
                Return True
            End Get
        End Property

        Private mAlwaysEnabled As Boolean
        Public Property AlwaysEnabled() As Boolean
            Get
                Return mAlwaysEnabled
            End Get
            Set(ByVal value As Boolean)
                mAlwaysEnabled = value
            End Set
        End Property
        Private mIntervalloMinutiEnabled As Boolean
        Public Property IntervalloMinutiEnabled() As Boolean
            Get
                Return mIntervalloMinutiEnabled
            End Get
            Set(ByVal value As Boolean)
                mIntervalloMinutiEnabled = value
            End Set
        End Property
        Private mIntervalloMinuti As Integer
        Public Property IntervalloMinuti() As Integer
            Get
                Return mIntervalloMinuti
            End Get
            Set(ByVal value As Integer)
                mIntervalloMinuti = value
            End Set
        End Property
        ''' <summary>
        ''' Either part may be missing. With both flags set and IntervalloMinuti 15, the result is
        ''' the always text, then " - ", then the every-X-minutes text filled with 15. With neither
        ''' flag set, it is empty.
        ''' </summary>
        Public ReadOnly Property RepetitionToString() As String
            Get
                Dim res As String = String.Empty
                If mAlwaysEnabled Then
                    res = TestiApp.Sempre
                End If
                If mIntervalloMinutiEnabled Then
                    If res.IsNotEmptyOrWhiteSpace Then res &= " - "
                    res &= TestiApp.OgniXminuti.FormatWith(mIntervalloMinuti)
                End If
                Return res
            End Get
        End Property

#End Region

    End Class
End Namespace
