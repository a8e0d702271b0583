Imports System
Imports System.Text.RegularExpressions
Namespace Driver
Public Class Schedules : Inherits System.Collections.Generic.List(Of Schedule)
	Private mProject As Project

	Sub New(ByVal project As Project)
		mProject = project
	End Sub

	''' <summary>
	''' Runs before every Add and Insert. A positive ID already used by a listed schedule is
	''' cleared, and ID 0 then becomes one above the highest ID: with IDs 1 and 4 present the new
	''' one gets 5, and with an empty list it gets 1. A negative ID is kept as it is.
	''' </summary>
	Private Sub setID(ByVal item As Schedule)

		'se l'ID è gia presente allora 0
		If item.ID > 0 Then
			'se c'è un altro schedule con lo stesso ID allora item.ID = 0
			For Each Schedule As Schedule In Me
				If item.ID = Schedule.ID Then
					item.ID = 0
					Exit For
				End If
			Next
		End If

		If item.ID = 0 Then
			Dim nextID As Integer = 1 'nuovo ID più grande di 1 rispetto all'ID più grande
			For Each schedule As Schedule In Me
				If nextID <= schedule.ID Then
					nextID = schedule.ID + 1
				End If
			Next

			'imposto il nuovo ID.
			item.ID = nextID
		End If

		'giorni settimana
		If item.WeekDay.Count <> Schedule.NumDaysOfWeek Then
			' Any weekday list that is not exactly 7 long is replaced by seven True values, so the
			' schedule runs every day.
			item.WeekDay.Clear()
			item.WeekDay.AddRange(New Boolean() {True, True, True, True, True, True, True})
		End If
		If item.MonthDay.Count <> Schedule.NumDaysOfMonth Then
			' Likewise, any month-day list that is not exactly 31 long becomes 31 False values.
			item.MonthDay.Clear()
			For i As Integer = 0 To 30
				item.MonthDay.Add(False)
			Next
		End If

	End Sub

	Public Overloads Sub Add(ByVal item As Schedule)
		setID(item)
		MyBase.Add(item)
		item.Parent = Me
	End Sub
	Public Overloads Sub Insert(ByVal index As Integer, ByVal item As Schedule)
		setID(item)
		MyBase.Insert(index, item)
		item.Parent = Me
	End Sub

	Public Overloads Sub Remove(ByVal item As Schedule)
		If Me.Contains(item) Then
			MyBase.Remove(item)
			item.Parent = Nothing
		End If
	End Sub

	Public Shadows Sub RemoveAll()
		' Goes backwards so each removal does not shift the indexes still to visit.
		For i As Integer = Me.Count - 1 To 0 Step -1
			Remove(Me.Item(i))
		Next
	End Sub

	Public ReadOnly Property Project() As Project
		Get
			Return mProject
		End Get
	End Property

	''' <summary>
	''' Returns the first schedule with that exact name, or Nothing.
	''' </summary>
	Public Function GetSchedule(ByVal name As String) As Schedule
		For Each schedule As Schedule In Me
			If schedule.Name = name Then Return schedule
		Next
		Return Nothing
	End Function

	Public Function IsPresent(ByVal name As String) As Boolean
		For Each schedule As Schedule In Me
			If schedule.Name = name Then Return True
		Next
		Return False
	End Function

	Public Function GetUniqueName(ByVal name As String) As String
		'controlla che non sia gia' presente
		If Not IsPresent(name) Then Return name

		'se il tag finisce con uno o piu' numeri suggerisco il primo successivo libero
		Dim regex As New Regex("\d+$")
		Dim match As System.Text.RegularExpressions.Match = regex.Match(name)
		' At most five digits keeps CInt within Integer range. The zero-padded format keeps the
		' width: "Sched09" gives "Sched10", and "Sched99" gives "Sched100".
		If match.Success And match.Length < 6 Then
			Dim basename As String = name.Substring(0, name.Length - match.Length)
			Dim num As Integer = CInt(match.Value) + 1
			Dim format As String = New String("0"c, match.Length)
			Do While IsPresent(basename & num.ToString(format)) 'faccio finche' non trovo il primo numero disponibile
				num += 1
			Loop
			Return basename & num.ToString(format)

		Else
			'aggiungo "_1" o il primo successivo disponibile (es. "_2", ecc)
			Dim num As Integer = 1
			' Names without a trailing number, or with six or more digits, get "_1", "_2" and so
			' on; "Sched" gives "Sched_1".
			Do While IsPresent(name & "_" & num)
				num += 1
			Loop

			'suggerisco il primo nome disponibile
			Return name & "_" & num
		End If

	End Function

	Public Function GetSchedule(ByVal id As Integer) As Schedule
		For Each schedule As Schedule In Me
			If schedule.ID = id Then Return schedule
		Next
		Return Nothing
	End Function

	Public Function IsPresent(ByVal id As Integer) As Boolean
		Return (GetSchedule(id) IsNot Nothing)
	End Function

End Class
End Namespace
