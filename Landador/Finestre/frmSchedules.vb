' Shows the project's schedules in a FlexGrid bound through bsSchedule, and lets the user add,
' edit or delete them. Adding and editing open a frmSchedule dialog; afterwards, and after
' deletions, the binding source is reset so the grid rereads the collection. When the form closes,
' its bounds are stored in shared fields, and the constructor of the next instance reapplies them.
Imports Landador.Driver
Namespace Finestre
Friend Class frmSchedules

#Region "Declaration"

    Private mLandadorApplication As LandadorApplication
    Private mSchedules As Schedules
    Private mEP As New ErrorProvider()
    ''' <summary>
    ''' These four values are shared by all instances. A value of -1 means no bounds have been saved
    ''' yet.
    ''' </summary>
    Private Shared mLeft As Integer = -1
    Private Shared mTop As Integer = -1
    Private Shared mWidth As Integer = -1
    Private Shared mHeight As Integer = -1

#End Region

#Region "Constuctor"

    Public Sub New(ByVal ma As LandadorApplication)
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent()
        Me.mLandadorApplication = ma
        Me.mSchedules = mLandadorApplication.Progetto.Schedules
        posizionaFinestra()

    End Sub
    Private Sub posizionaFinestra()
        ' frm_Closing is the only place that sets these values, and it always sets all four
        ' together, so until a form has closed the default start position applies.
        If mLeft <> -1 AndAlso mTop <> -1 AndAlso mWidth <> -1 AndAlso mHeight <> -1 Then
            ' Manual placement is needed so the form's start position does not override the saved
            ' location when the form is shown.
            StartPosition = FormStartPosition.Manual
            SetBounds(mLeft, mTop, mWidth, mHeight)
        End If
    End Sub

#End Region

#Region "Gestione Bottoni"

    Private Sub btnNuovo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNuovo.Click
        Dim scheduleSetData As New frmSchedule(mLandadorApplication)
        scheduleSetData.ShowDialog(Me)
        ' The dialog may have added a schedule, so the grid must reread the list; False means only
        ' the values changed, not the schema.
        bsSchedule.ResetBindings(False)
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChiudi.Click
        Me.Close()
    End Sub
    Private Sub btnElimina_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnElimina.Click
        Dim cr As C1.Win.FlexGrid.CellRange = grid.Selection
        If cr.IsValid Then
            If MessageBox.Show(Risorse.TestiApp.EliminareSchedule, "Dlms to Modbus", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub
            ' The loop goes from the bottom selected row up to the top one. For example, a
            ' selection of rows 2 to 4 removes the schedules of rows 4, 3 and 2, in that order.
            For indice As Integer = cr.BottomRow To cr.TopRow Step -1
                Dim s As Schedule = grid.Rows(indice).DataSource
                mSchedules.Remove(s)
            Next
            ' Marks the project as changed.
            mLandadorApplication.Modificato = True
            bsSchedule.ResetBindings(False)
        End If
    End Sub
    Private Sub eventiRicalcola(ByVal sender As Object, ByVal e As System.EventArgs) Handles grid.Enter
        ' Delete is enabled only while the grid has a valid selection when it gains focus.
        Me.btnElimina.Enabled = grid.Selection.IsValid
    End Sub

#End Region

#Region "Routine per visualizzazione della form"

    Private Sub init()

        ' The product is a Double that is converted back to Integer, so a header row 20 pixels
        ' high becomes 24.
        Dim altezzaRow As Integer = grid.Rows(0).HeightDisplay * 1.2
        grid.Rows(0).HeightDisplay = altezzaRow

    End Sub
    Private Sub rendering()
        ' The form copies the owner's background colour only when the owner has changed it from
        ' the default Control colour.
        If Not (Me.Owner.BackColor = SystemColors.Control) Then Me.BackColor = Me.Owner.BackColor
    End Sub
    Private Sub form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Icon = AssemblyVersion.Icon

        init()
        rendering()
        setGridCaptionName()

        bsSchedule.DataSource = mLandadorApplication.Progetto.Schedules

    End Sub
    Private Sub setGridCaptionName()

        With grid
            .Cols("Name").Caption = Risorse.TestiComuni.Nome
            .Cols("WeekDayToString").Caption = Risorse.TestiApp.GiorniSettimana
            .Cols("MonthDayToString").Caption = Risorse.TestiApp.GiorniMese
            .Cols("TimesToString").Caption = Risorse.TestiApp.Ore
            .Cols("RepetitionToString").Caption = Risorse.TestiApp.Ripetizioni
            .Cols("Description").Caption = Risorse.TestiComuni.Descrizione
        End With

    End Sub
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        mLandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString, Nothing)
    End Sub
    Private Sub frm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Dim b As Rectangle = Me.Bounds
        ' When the window is minimized or maximized, the normal-state bounds are saved instead of
        ' the current ones.
        If Me.WindowState <> FormWindowState.Normal Then b = Me.RestoreBounds
        mLeft = b.Left
        mTop = b.Top
        mWidth = b.Width
        mHeight = b.Height

    End Sub

#End Region

#Region "Lettura End Device"

    Private Sub grd_BeforeDoubleClick(ByVal sender As Object, ByVal e As C1.Win.FlexGrid.BeforeMouseDownEventArgs) Handles grid.BeforeDoubleClick

        Dim grd As C1.Win.FlexGrid.C1FlexGrid = sender
        Dim hi As C1.Win.FlexGrid.HitTestInfo = grd.HitTest(e.X, e.Y)
        If hi.Type = C1.Win.FlexGrid.HitTestTypeEnum.Cell Then
            ' Cancelling the event suppresses the grid's own double-click handling, so
            ' double-clicking a cell opens the edit dialog instead.
            e.Cancel = True
            If grd Is grid Then
                schedulePropertyFromRow(hi.Row)
            End If
        End If

    End Sub
    Private Sub schedulePropertyFromRow(ByVal row As Integer)

        ' The bound row's DataSource is the Schedule itself, and that Schedule is passed to the
        ' dialog to be edited.
        Dim schedule As Schedule = grid.Rows(row).DataSource

        Dim scheduleSetData As New frmSchedule(mLandadorApplication, schedule)
        scheduleSetData.ShowDialog(Me)
        bsSchedule.ResetBindings(False)

    End Sub

#End Region

End Class
End Namespace
