' Provides a dialog that edits a device's IEC communication options and date/time display formats.
' On load it fills the combo box choices, takes the owner's background color, then copies the
' device's current values into the controls. Any control change marks the form as modified and
' refreshes the navigation bar buttons. OK writes values back only when modified, Apply always
' writes them, and after any write-back Modificato reports True to the caller.
Imports Landador.Extensions
Imports Landador.Utils

Namespace Finestre
Friend Class frmOpzioniIEC
    Private mLandadorApplication As LandadorApplication
    Private mDispositivo As Driver.Dispositivo
    Private mModificato As Boolean
    ''' <summary>
    ''' Set by every write-back and never cleared, so it still reads True if later edits are
    ''' abandoned.
    ''' </summary>
    Private mModificatoGlobale As Boolean
    Private mEP As New ErrorProvider()

    Public Sub New(ByVal ma As LandadorApplication, ByVal dispositivo As Driver.Dispositivo)
        MyBase.New()
        InitializeComponent()
        mLandadorApplication = ma
        mDispositivo = dispositivo
    End Sub

    Private Sub form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = AssemblyVersion.Icon
        ' init must precede toForm, because toForm assigns SelectedIndex on combos whose items
        ' init adds.
        init()
        rendering()
        toForm()
    End Sub

    Private Sub rendering()
        If Owner.BackColor <> SystemColors.Control Then Me.BackColor = Owner.BackColor
    End Sub

    Private Sub init()
        ' Item index equals the displayed count, so SelectedIndex maps straight to RetryOnLRCError
        ' (index 3 shows "3"); a stored value outside 0 to 8 makes toForm's assignment fail.
        For i As Integer = 0 To 8
            cmbMaxRetriesOnLRCError.Items.Add(i.ToString)
        Next i
        ' Index 0 is W5 and index 1 is W1; toForm and fromForm rely on this order.
        With cmbComandoScritturaIEC.Items
            .Add("W5")
            .Add("W1")
        End With
        With mLandadorApplication.Config
            ControlUtils.LoadComboBox(Me.cmbData, .Constants.DateFormat, 0)
            ControlUtils.LoadComboBox(Me.cmbTime, .Constants.TimeFormat, 0)
            ControlUtils.LoadComboBox(Me.cmbTimeShort, .Constants.TimeFormatShort, 0)
            ControlUtils.LoadComboBox(Me.cmbDateTimeFormat, .Constants.DatetimeFormat, 0)
            ControlUtils.LoadComboBox(Me.cmbDateTimeFormatShort, .Constants.DateTimeFormatShort, 0)
        End With
    End Sub

    Private Sub toForm()
        With mDispositivo
            cmbData.Text = .DateFormat
            cmbTime.Text = .TimeFormat
            cmbTimeShort.Text = .TimeFormatShort
            cmbDateTimeFormat.Text = .DateTimeFormat
            cmbDateTimeFormatShort.Text = .DateTimeFormatShort
            cmbMaxRetriesOnLRCError.SelectedIndex = .RetryOnLRCError
            txtSleepAfterSetMode.Value = .SleepAfterSetMode
            txtDelayBetweenMessages.Value = .DelayBetweenMessages

            If .IecWriteCommandW1 Then
                cmbComandoScritturaIEC.SelectedIndex = 1
            Else
                cmbComandoScritturaIEC.SelectedIndex = 0
            End If


        End With
        ' Filling the controls fires the change handlers, which mark the form modified; resetting
        ' here makes a freshly loaded form count as unchanged.
        modifica(False)
    End Sub

    Private Sub fromForm()
        With mDispositivo
            .DateFormat = cmbData.Text
            .TimeFormat = cmbTime.Text
            .TimeFormatShort = cmbTimeShort.Text
            .DateTimeFormat = cmbDateTimeFormat.Text
            .DateTimeFormatShort = cmbDateTimeFormatShort.Text
            .RetryOnLRCError = cmbMaxRetriesOnLRCError.SelectedIndex
            .SleepAfterSetMode = txtSleepAfterSetMode.IntegerValue()
            .DelayBetweenMessages = txtDelayBetweenMessages.IntegerValue()
            ' W1 stores True, W5 stores False.
            .IecWriteCommandW1 = (cmbComandoScritturaIEC.SelectedIndex = 1)
        End With
        modifica(False)
        ' Records that the device was written, for the caller reading Modificato.
        mModificatoGlobale = True
    End Sub

    Private Sub controlChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        cmbMaxRetriesOnLRCError.SelectedIndexChanged, _
        txtSleepAfterSetMode.ValueChanged, _
        txtDelayBetweenMessages.ValueChanged, _
        cmbComandoScritturaIEC.SelectedIndexChanged, _
        cmbData.TextChanged, _
        cmbTime.TextChanged, _
        cmbTimeShort.TextChanged, _
        cmbDateTimeFormat.TextChanged, _
        cmbDateTimeFormatShort.TextChanged

        Me.modifica(True)
    End Sub

    Private Sub modifica(ByVal statoModificato As Boolean)
        mModificato = statoModificato
        Dim en As Boolean = True
        ' The first argument is always True; only the modified flag varies.
        NavigationBar.UpdateNavButtons(en, statoModificato)
    End Sub


#Region "Gestione NavigationBar"

    Private Sub NavigationBar_ButtonHelpClick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles NavigationBar.ButtonHelpClick
        mLandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString(), Nothing)
    End Sub
    Private Sub NavigationBar_ButtonOkClick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles NavigationBar.ButtonOkClick

        ' With no pending edits the form closes without writing, leaving mModificatoGlobale as it
        ' was.
        If mModificato Then fromForm()
        Me.Close()

    End Sub
    Private Sub NavigationBar_ButtonApplyClick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles NavigationBar.ButtonApplyClick
        ' Writes even when nothing changed, so Modificato becomes True anyway.
        fromForm()
    End Sub
#End Region

    ''' <summary>
    ''' Meant to be read after the dialog closes, to learn whether the device was written at least
    ''' once.
    ''' </summary>
    Public ReadOnly Property Modificato() As Boolean
        Get
            Return mModificatoGlobale
        End Get
    End Property
End Class
End Namespace
