' Edits one Driver.Schedule of the project in a dialog, or creates a new one when no schedule is
' passed in. toForm loads a schedule into the controls and fromForm writes the controls back.
' applica either adds the new schedule to the project's Schedules collection or updates the
' current one, then marks the application as modified. Every edit calls modifica, which sets the
' dirty flag, checks the name and enables the OK, Apply and navigation buttons. The navigator
' buttons and PageUp/PageDown move to other schedules through permormScroll, which first applies
' any pending edits.
Option Strict Off
Option Explicit On
Imports System.ComponentModel
Imports Landador.RegularExpressions
Imports Landador.Data
Imports Landador.Controlli
Imports Landador.Extensions
Imports Landador.Risorse
Namespace Finestre
Friend Class frmSchedule
	Private mLandadorApplication As LandadorApplication
    Private mSchedule As Driver.Schedule
    Private mSchedules As Driver.Schedules
    ''' <summary>
    ''' True while the schedule has not yet been added to mSchedules; applica clears it after the
    ''' first add, so later applies update that same object.
    ''' </summary>
    Private mNuova As Boolean
	''' <summary>
	''' Dirty flag set only through modifica; OK and scrolling apply changes only when it is True.
	''' </summary>
	Private mModificato As Boolean
	''' <summary>
	''' Result of the last name check in modifica; it gates OK's apply and keyboard navigation.
	''' </summary>
	Private mIsOK As Boolean
	Private mEP As ErrorProvider = New ErrorProvider
	'Coordinate della finestra
	Private Shared mLeft As Integer = -1
    ''' <summary>
    ''' Shared with mLeft so the last position survives closing the form; -1 in both means no
    ''' instance has closed yet.
    ''' </summary>
    Private Shared mTop As Integer = -1

    Public Sub New(ByVal ma As LandadorApplication, ByVal schedule As Driver.Schedule)
        MyBase.New()

        InitializeComponent()

        mLandadorApplication = ma
        mSchedules = mLandadorApplication.Progetto.Schedules
        mSchedule = schedule
        ' A Nothing schedule puts the form in "new" mode; mSchedule stays Nothing until the first
        ' applica.
        mNuova = (schedule Is Nothing)

        posizionaFinestra()
    End Sub

    Public Sub New(ByVal ma As LandadorApplication)
        Me.New(ma, Nothing)
    End Sub

	Private Sub posizionaFinestra()
		'La finestra è apparsa in precedenza
		If (mLeft <> -1 OrElse mTop <> -1) Then
			Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
			Me.Left = mLeft
			Me.Top = mTop
		End If
	End Sub
	
	Private Sub btnAnnulla_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
		
	End Sub
	
	Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
		' When nothing changed or the name is invalid, the dialog still closes with OK but writes
		' nothing.
		If mModificato AndAlso mIsOK Then
            applica()
        End If
		
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

    Private Sub btnApplica_Click(sender As Object, e As EventArgs) Handles btnApplica.Click
        applica()
    End Sub

    Private Sub applica()
        If mNuova Then
            ' Built, filled and added in this order, so the collection only ever receives a fully
            ' populated schedule.
            mSchedule = New Driver.Schedule(True)
            fromForm(mSchedule)
            mSchedules.Add(mSchedule)
            mNuova = False
        Else
            fromForm(mSchedule)
        End If

        ' Resets the dirty flag, which also disables Apply until the next edit.
        modifica(False)
        mLandadorApplication.Modificato = True
    End Sub

	Private Sub rendering()
        ' The owner's background is copied only when the owner uses a colour other than the
        ' default control colour.
        If Me.Owner.BackColor <> SystemColors.Control Then
            Me.BackColor = Me.Owner.BackColor
        End If
	End Sub
	
    Private Sub form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Icon = Landador.AssemblyVersion.Icon
        rendering()

        tpTime.CustomFormat = modHelper.HourFormat
        lbTimes.FormatString = modHelper.HourFormat

        ' Seven weekday items and 31 month-day items give the 0-6 and 0-30 indices that fromForm,
        ' toForm and chkAllDays_CheckedChanged rely on.
        For i As Integer = 1 To 7
            lbWeekDay.Items.Add(modHelper.DayToString(i))
        Next i

        For i As Integer = 1 To 31
            lbMonthDay.Items.Add(i.ToString)
        Next

        If mNuova Then
            cancella()
        Else
            toForm(mSchedule)
        End If

        txtNome.Focus()
    End Sub

    Private Sub frm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Navigation is blocked while the name is invalid, because scrolling applies the current
        ' edits first.
        If Not mIsOK Then Exit Sub

        If e.KeyCode = Keys.PageDown Then
            Dim pos As Integer = mSchedules.IndexOf(mSchedule)
            If pos < mSchedules.Count - 1 Then permormScroll(pos + 1)

        ElseIf e.KeyCode = Keys.PageUp Then
            Dim pos As Integer = mSchedules.IndexOf(mSchedule)
            If pos > 0 Then permormScroll(pos - 1)
        End If
    End Sub

    Private Sub permormScroll(ByVal index As Integer)
        ' For a new schedule this adds it to mSchedules before the form moves to another one.
        If mModificato Then
            applica()
        End If

        mSchedule = mSchedules(index)
        ' toForm ends with modifica(False), so the newly loaded schedule starts out unmodified.
        toForm(mSchedule)
    End Sub

    Private Sub eventiValidating(ByVal sender As Object, ByVal e As EventArgs) Handles txtNome.TextChanged
        Dim rtb As RegExTextBox2 = CType(sender, RegExTextBox2)

        ' Shows or clears the ErrorProvider message next to the name box, then revalidates through
        ' modifica.
        If rtb.IsValid Then
            mEP.SetError(rtb, String.Empty)
        Else
            mEP.SetError(rtb, rtb.GetErrorMessage)
        End If

        modifica(True)
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        mLandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString, Nothing)
    End Sub

    Private Sub frm_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        mLeft = Me.Left
        mTop = Me.Top
    End Sub

    Private Sub cancella()
        txtNome.Text = String.Empty
        txtDescrizione.Text = String.Empty

        chkAllDays.Checked = True
        ' A new schedule starts with a single time, 01:00 on 1 Jan 2000, normalized through
        ' GetTime2000.
        lbTimes.Items.Add(modHelper.GetTime2000(New Date(2000, 1, 1, 1, 0, 0)))

        ' The defaults set above raise change events; this resets the dirty flag so they do not
        ' count as edits.
        modifica(False)
    End Sub

    Private Sub fromForm(schedule As Driver.Schedule)
        With schedule
            .Name = txtNome.Text
            .Description = txtDescrizione.Text

            For i As Integer = 0 To 6
                .WeekDay(i) = lbWeekDay.GetItemChecked(i)
            Next

            For i As Integer = 0 To 30
                .MonthDay(i) = lbMonthDay.GetItemChecked(i)
            Next

            ' Rebuilt from the list box rather than merged, so times removed in the form also
            ' disappear from the schedule.
            .Times.Clear()

            For i As Integer = 0 To lbTimes.Items.Count - 1
                Dim data As Date = CType(lbTimes.Items(i), Date)
                .Times.Add(modHelper.GetTime2000(data))
            Next
            .Times.Sort()

            .AlwaysEnabled = chkSempre.Checked
            .IntervalloMinutiEnabled = chkIntervalloMinuti.Checked
            .IntervalloMinuti = txtIntervalloMinuti.IntegerValue

        End With
    End Sub

    Private Sub toForm(schedule As Driver.Schedule)
        With schedule
            txtNome.Text = .Name
            lblID.Text = .ID.ToString
            txtDescrizione.Text = .Description

            ' Clearing first makes the later True assignment always raise CheckedChanged. If the
            ' box was already checked, unchecking clears the weekdays, and checking again
            ' re-checks all seven and clears the month days. When AllDays is False, the handler
            ' enables the lists and the loops then set each item.
            chkAllDays.Checked = False
            If .AllDays Then
                chkAllDays.Checked = True
            Else
                For i As Integer = 0 To 6
                    lbWeekDay.SetItemChecked(i, .WeekDay(i))
                Next

                For i As Integer = 0 To 30
                    lbMonthDay.SetItemChecked(i, .MonthDay(i))
                Next
            End If


            lbTimes.Items.Clear()
            ' Sorts the schedule's own list in place before filling the list box.
            .Times.Sort()
            For i As Integer = 0 To .Times.Count - 1
                lbTimes.Items.Add(modHelper.GetTime2000(.Times(i)))
            Next

            chkSempre.Checked = .AlwaysEnabled
            chkIntervalloMinuti.Checked = .IntervalloMinutiEnabled
            txtIntervalloMinuti.SetValue(.IntervalloMinuti)
        End With

        modifica(False)
        selectText(Me.ActiveControl)
    End Sub
	
	Private Sub controlChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescrizione.TextChanged, txtIntervalloMinuti.TextChanged, chkSempre.CheckedChanged, chkIntervalloMinuti.CheckedChanged
		modifica(True)
	End Sub
	
    Private Sub modifica(ByVal val As Boolean)
        'IDE Trap
        If mLandadorApplication Is Nothing Then Exit Sub

        mModificato = val

        Dim ok As Boolean = txtNome.IsValid

        ' A new schedule's name, or an existing one's changed name, must make IsPresent return
        ' False. An unchanged name is not checked, so a schedule is not rejected for its own name.
        If mNuova Then
            ok = ok AndAlso Not mSchedules.IsPresent(txtNome.Text)

        ElseIf mSchedule IsNot Nothing Then
            If txtNome.Text <> mSchedule.Name Then
                ok = ok AndAlso Not mSchedules.IsPresent(txtNome.Text)
            End If
        End If

        mIsOK = ok
        ' Apply needs both a valid name and a pending change; for example, a valid name with val
        ' False leaves OK enabled and Apply disabled.
        btnOK.Enabled = ok : btnApplica.Enabled = If(ok = True, val, ok)

        If mSchedule IsNot Nothing Then
            Dim ie As Integer = elementIndex
            Dim ec As Integer = elementsCount

            ' For the first of three schedules, ie is 0 and ec is 3, so the label shows 1, then
            ' TestiApp.Di, then 3. First and Prev are disabled at index 0, and Next and Last at
            ' index ec - 1.
            lblPosition.Text = (ie + 1) & TestiApp.Di & ec
            Me.btnFirst.Enabled = (ok AndAlso ie > 0)
            Me.btnPrev.Enabled = (ok AndAlso ie > 0)
            Me.btnLast.Enabled = (ok AndAlso ie < ec - 1)
            Me.btnNext.Enabled = (ok AndAlso ie < ec - 1)
        End If
    End Sub

    Private Sub selectText(ByVal c As Object)
        If c Is Nothing Then Exit Sub

        ' Compares exact types, so subclasses of these controls other than RegExTextBox2 are not
        ' selected.
        If c.GetType Is GetType(TextBox) OrElse c.GetType Is GetType(RegExTextBox2) Then
            CType(c, TextBox).SelectAll()
        ElseIf c.GetType Is GetType(NumericUpDown) Then
            Dim nud As NumericUpDown = CType(c, NumericUpDown)
            nud.Select(0, nud.Text.Length)
        End If
    End Sub

    ' ### Funzioni di gestione del Navigatore. ###
    Private ReadOnly Property elementsCount As Integer
        Get
            Return mSchedules.Count
        End Get
    End Property

    Private ReadOnly Property elementIndex As Integer
        Get
            Return mSchedules.IndexOf(mSchedule)
        End Get
    End Property

    Private Sub btnFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirst.Click
        permormScroll(0)
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        permormScroll(elementIndex + 1)
    End Sub

    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
        permormScroll(elementIndex - 1)
    End Sub

    Private Sub btnLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLast.Click
        permormScroll(elementsCount - 1)
    End Sub

    Private Sub chkAllDays_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllDays.CheckedChanged
        lbWeekDay.Enabled = Not chkAllDays.Checked
        lbMonthDay.Enabled = Not chkAllDays.Checked

        ' "All days" means all seven weekdays checked and no month day checked; unchecking it
        ' clears only the weekdays.
        If chkAllDays.Checked Then
            For i As Integer = 0 To 6
                lbWeekDay.SetItemChecked(i, True)
            Next

            For i As Integer = 0 To 30
                lbMonthDay.SetItemChecked(i, False)
            Next
        Else
            For i As Integer = 0 To 6
                lbWeekDay.SetItemChecked(i, False)
            Next
        End If
    End Sub

    Private Sub btnAddTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddTime.Click
        lbTimes.Items.Add(modHelper.GetTime2000(tpTime.Value))
        modifica(True)
    End Sub

    Private Sub btnAddTime1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddTime1.Click
        addTimes(modHelper.GetTime2000(tpTime1.Value), 1)
    End Sub

    Private Sub btnAddTime3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddTime3.Click
        addTimes(modHelper.GetTime2000(tpTime3.Value), 3)
    End Sub

    Private Sub btnAddTime6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddTime6.Click
        addTimes(modHelper.GetTime2000(tpTime6.Value), 6)
    End Sub

    Private Sub addTimes(ByVal time As DateTime, ByVal val As Integer)
        ' For 14:25 from the picker: case 1 subtracts 14 hours and adds 00:25 through 23:25 (24
        ' items). Case 3 uses hour 14 Mod 3 = 2 and adds 02:25, 05:25 and so on up to 23:25 (8
        ' items). Case 6 uses 2 and adds 02:25, 08:25, 14:25 and 20:25. Cases 3 and 6 rebuild the
        ' date on 1 Jan 2000 with zero seconds, while case 1 keeps the normalized value. Any other
        ' val adds nothing.
        Select Case val
            Case 1
                time = time.AddHours(-time.Hour)
                For i As Integer = 0 To 23
                    lbTimes.Items.Add(time.AddHours(i))
                Next

            Case 3
                time = New Date(2000, 1, 1, time.Hour Mod 3, time.Minute, 0)
                For i As Integer = 0 To 7
                    lbTimes.Items.Add(time.AddHours(i * 3))
                Next

            Case 6
                time = New Date(2000, 1, 1, time.Hour Mod 6, time.Minute, 0)
                For i As Integer = 0 To 3
                    lbTimes.Items.Add(time.AddHours(i * 6))
                Next
        End Select

        modifica(True)
    End Sub

    Private Sub btnDeleteTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteTime.Click
        If lbTimes.SelectedIndex <> -1 Then
            ' Keeps the selection at the same position after removal, or moves it to the new last
            ' item when the last one was deleted.
            Dim newPos As Integer = lbTimes.SelectedIndex

            lbTimes.Items.RemoveAt(lbTimes.SelectedIndex)
            If lbTimes.Items.Count > 0 Then
                If newPos >= lbTimes.Items.Count Then newPos = lbTimes.Items.Count - 1
                lbTimes.SelectedIndex = newPos
            End If

            modifica(True)
        End If
    End Sub

    Private Sub lbTimes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbTimes.SelectedIndexChanged
        If Me.lbTimes.SelectedIndex >= 0 Then
            ' Items hold Date values; copying the selected one into all four pickers makes the add
            ' buttons start from it.
            Me.tpTime.Value = lbTimes.Items(lbTimes.SelectedIndex)
            tpTime1.Value = Me.tpTime.Value
            tpTime3.Value = Me.tpTime.Value
            tpTime6.Value = Me.tpTime.Value
        End If
    End Sub

    Private Sub txtRetry_ValueChanged(sender As Object, e As EventArgs)
        modifica(True)
    End Sub

    ''' <summary>
    ''' Overload for the ItemCheck event of the day lists, which passes ItemCheckEventArgs instead
    ''' of EventArgs.
    ''' </summary>
    Private Sub controlChanged(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles lbWeekDay.ItemCheck, lbMonthDay.ItemCheck
        modifica(True)
    End Sub
End Class
End Namespace
