' Edits one device of a connection, either creating a new one or changing an existing one, and can
' step through the connection's devices without closing. The constructor records the connection
' node and an optional device node, Load fills the combos and then either resets the fields or
' copies the device into them, and every edit goes through modifica, which sets the dirty flag,
' checks the name and updates the navigation bar. applica writes the fields back to the device and
' tree, and while the driver is running it writes only the active flag and the description. Two
' shared fields carry the window position from one instance to the next.
Imports Landador.Controlli
Imports Landador.Database.Driver
Imports Landador.Extensions
Imports Landador.Utils
Imports System.Diagnostics.CodeAnalysis

Namespace Finestre
<SuppressMessage("Microsoft.Naming", "CA1726")>
Public Class frmDispositivi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nothing for a new device until the first applica builds one; afterwards it is the device
    ''' being shown, and it changes when scrolling.
    ''' </summary>
    Private mDispositivo As Driver.Dispositivo
    Private mConnessione As Driver.Connessione
    Private mNodoDispositivo As NodoDispositivo
    Private mNodoConnessione As NodoConnessione
    ''' <summary>
    ''' mNuova is true from construction until applica adds the device; mModificato and mIsOK are
    ''' written only by modifica and gate OK-saving and PageUp/PageDown.
    ''' </summary>
    Private mNuova, mModificato, mIsOK As Boolean
    Private mEP As New System.Windows.Forms.ErrorProvider
    ''' <summary>
    ''' -1 in both fields means no instance has closed yet; frm_Closing overwrites them and
    ''' posizionaFinestra reads them.
    ''' </summary>
    Private Shared mLeft As Integer = -1
    Private Shared mTop As Integer = -1

    Private ReadOnly Property LandadorApplication As IDatabaseApplication
        Get
            Return modMain.LandadorApplication
        End Get
    End Property

    Public ReadOnly Property Logger() As Landador.McLog.Log
        Get
            Return LandadorApplication.Logger
        End Get
    End Property

    Public ReadOnly Property DatabaseForm As IDatabaseMainForm
        Get
            ' Owner must implement IDatabaseMainForm, otherwise DirectCast throws
            ' InvalidCastException.
            Return DirectCast(Owner, IDatabaseMainForm)
        End Get
    End Property

    ''' <summary>
    ''' A Nothing device node puts the form in new-device mode; conn must not be Nothing because its
    ''' Connessione is read at once.
    ''' </summary>
    Public Sub New(ByVal conn As NodoConnessione, ByVal disp As NodoDispositivo)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        mNodoConnessione = conn
        mConnessione = mNodoConnessione.Connessione
        mNodoDispositivo = disp
        If disp IsNot Nothing Then
            mDispositivo = mNodoDispositivo.Dispositivo
        End If
        mNuova = disp Is Nothing
        posizionaFinestra()
    End Sub
    Public Sub New(ByVal conn As NodoConnessione)
        Me.New(conn, Nothing)
    End Sub

    Private Sub posizionaFinestra()
        ' The window is placed manually only once an earlier instance has saved a position;
        ' otherwise the designer's StartPosition applies.
        If mLeft <> -1 OrElse mTop <> -1 Then
            Me.StartPosition = FormStartPosition.Manual
            Me.Left = mLeft
            Me.Top = mTop
        End If
    End Sub

    Private Sub NavigationBar_ButtonOkClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonOkClick
        ' An invalid or unchanged form still closes with OK, but nothing is written to the device.
        If mModificato AndAlso mIsOK Then applica()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
    Private Sub NavigationBar_ButtonApplyClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonApplyClick
        applica()
    End Sub
    ''' <summary>
    ''' Chooses among three paths: with the driver running only active/description are written; a
    ''' new device is built, added to the connection list and tree and selected; an existing one
    ''' gets every field copied back. All paths then clear the dirty flag, mark the application
    ''' modified and refresh the node text.
    ''' </summary>
    Private Sub applica()
        If LandadorApplication.DriverAvviato Then
            applicaDriverAvviato()
        Else
            If mNuova Then
                mDispositivo = getNewDisp()
                mConnessione.Dispositivi.Add(mDispositivo)
                mNodoDispositivo = New NodoDispositivo(Owner, mDispositivo)
                mNodoConnessione.Nodes.Add(mNodoDispositivo)
                mNodoDispositivo.TreeView.SelectedNode = mNodoDispositivo
                ' From now on applica takes the edit branch and modifica checks the name only when
                ' it differs from the stored one.
                mNuova = False
            Else
                mDispositivo.Name = txtNome.Text
                ' Reuses the running-driver path to copy the active flag and description.
                applicaDriverAvviato()
                With mDispositivo
                    ' Captured before the overwrite below so a change of the bidirectional setting
                    ' can be detected.
                    Dim oldBU As Boolean = .BidirectionalUpdate
                    .SamplingTime = CType(cmbSamplingTime.SelectedValue, SyncTimer.Intervals)
                    .BidirectionalUpdate = chkBidirectionalUpdate.Checked
                    .BidirectionalUpdateInterval = CType(cmbBidirectionalUpdate.SelectedValue, SyncTimer.Intervals)

                    ' -----¿
                    ' ATTENZIONE: se si cambia il nome della variabile 
                    ' Timestamp, allora realizzare una funzione di convalida che non 
                    ' permetta l’impostazione di Timestamp sulle altre variabili,
                    ' inoltre cambiare controllo “buildTimestamp” del launcher
                    ' -----¿
                    If .BidirectionalUpdate <> oldBU Then
                        ' Turning bidirectional update off guarantees a Datetime variable named
                        ' Timestamp: if it is missing it is inserted at index 0, if it has another
                        ' type it is removed and a new one is inserted at 0, and if it is already
                        ' Datetime it stays where it is. Turning the option on removes nothing.
                        If .BidirectionalUpdate = False Then
                            Dim var As Driver.Variabile = .Variabili.GetFromName("Timestamp")
                            Dim newVar As Boolean = False
                            If var Is Nothing Then
                                newVar = True
                            ElseIf var.TipoDati <> DBTipoDato.Datetime Then
                                .Variabili.Remove(var)
                                newVar = True
                            End If
                            If newVar Then
                                var = New Driver.Variabile() With {.Name = "Timestamp", .TipoDati = DBTipoDato.Datetime}
                                .Variabili.Insert(0, var)
                            End If
                        End If
                    End If
                    ' Entry 0 of the trigger combo means no trigger variable, stored as an empty
                    ' string.
                    If cmbCampSuTrigger.SelectedIndex = 0 Then
                        .TriggerVar = String.Empty
                    Else
                        .TriggerVar = cmbCampSuTrigger.Text
                    End If
                    ' Index 0 leaves both flags false, 1 sets FallingEdge and 2 sets OnChange;
                    ' toFrm maps them back, testing FallingEdge first.
                    .FallingEdge = cmbTriggerMode.SelectedIndex = 1
                    .OnChange = cmbTriggerMode.SelectedIndex = 2
                End With
                DatabaseForm.AggiornaGrids(False)
            End If
        End If
        ' Resets the dirty flag and re-evaluates validity so the navigation buttons reflect the
        ' saved state.
        Me.modifica(False)
        LandadorApplication.Modificato = True
        mNodoDispositivo.UpdateName()
    End Sub

    ''' <summary>
    ''' Gives the bidirectional combo the sampling combo's left edge and its label the sampling
    ''' label's top, so whichever one chkBidirectionalUpdate shows fills the same place.
    ''' </summary>
    Private Sub init()
        cmbBidirectionalUpdate.Left = cmbSamplingTime.Left
        lblBidirectionalUpdateInterval.Top = lblSamplingTime.Top
        With Me.NavigationBar
            Me.AcceptButton = .btnOK
            Me.CancelButton = .btnCancel
            .PerformScroll = AddressOf Me.performScroll
        End With
    End Sub
    Private Sub rendering()
        ' Copies the owner's colour only when the owner uses something other than the default
        ' Control colour.
        If Me.Owner.BackColor <> SystemColors.Control Then
            Me.BackColor = Me.Owner.BackColor
        End If
    End Sub

    Private Sub form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = LandadorApplication.Icon
        init()
        rendering()
        ' The combos are filled before cancella or toFrm runs, because both set SelectedValue and
        ' SelectedIndex on them.
        Dim triggers As List(Of String) = mConnessione.Parent.Project.GetListOfTriggers
        ControlUtils.LoadComboBox(cmbCampSuTrigger, triggers.ToArray())

        Dim dt As DataTable = SyncTimer.GetIntervalsDataTable()
        ControlUtils.SetDataSourceCombo(cmbSamplingTime, dt)

        Dim dt2 As DataTable = getIntervalsDataTable()
        ControlUtils.SetDataSourceCombo(cmbBidirectionalUpdate, dt2)

        With cmbTriggerMode.Items
            .Add(Landador.Risorse.TestiDatabase.TriggerModeFS)
            .Add(Landador.Risorse.TestiDatabase.TriggerModeFD)
            .Add(Landador.Risorse.TestiDatabase.TriggerModeChange)
        End With

        If mNuova Then
            cancella()
        Else
            toFrm()
        End If
        Me.txtNome.Focus()
        ' While the driver runs only the active flag and the description stay editable, the same
        ' two fields applicaDriverAvviato writes.
        If LandadorApplication.DriverAvviato Then
            txtNome.Enabled = False
            cmbSamplingTime.Enabled = False
            cmbCampSuTrigger.Enabled = False
            cmbTriggerMode.Enabled = False
            chkBidirectionalUpdate.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Builds an ID/Name table of 22 intervals, 1 second to 30 minutes, for the bidirectional
    ''' combo. ID holds the integer value of the enum, so SelectedValue can be cast back to
    ''' SyncTimer.Intervals.
    ''' </summary>
    Private Shared Function getIntervalsDataTable() As DataTable
        Dim table = New DataTable()
        table.Columns.Add("ID", GetType(Integer))
        table.Columns.Add("Name", GetType(String))

        Dim intervalsList As New List(Of SyncTimer.Intervals)
        intervalsList.Add(SyncTimer.Intervals.Second1)
        intervalsList.Add(SyncTimer.Intervals.Second2)
        intervalsList.Add(SyncTimer.Intervals.Second3)
        intervalsList.Add(SyncTimer.Intervals.Second4)
        intervalsList.Add(SyncTimer.Intervals.Second5)
        intervalsList.Add(SyncTimer.Intervals.Second6)
        intervalsList.Add(SyncTimer.Intervals.Second10)
        intervalsList.Add(SyncTimer.Intervals.Second12)
        intervalsList.Add(SyncTimer.Intervals.Second15)
        intervalsList.Add(SyncTimer.Intervals.Second20)
        intervalsList.Add(SyncTimer.Intervals.Second30)
        intervalsList.Add(SyncTimer.Intervals.Minute1)
        intervalsList.Add(SyncTimer.Intervals.Minute2)
        intervalsList.Add(SyncTimer.Intervals.Minute3)
        intervalsList.Add(SyncTimer.Intervals.Minute4)
        intervalsList.Add(SyncTimer.Intervals.Minute5)
        intervalsList.Add(SyncTimer.Intervals.Minute6)
        intervalsList.Add(SyncTimer.Intervals.Minute10)
        intervalsList.Add(SyncTimer.Intervals.Minute12)
        intervalsList.Add(SyncTimer.Intervals.Minute15)
        intervalsList.Add(SyncTimer.Intervals.Minute20)
        intervalsList.Add(SyncTimer.Intervals.Minute30)

        For Each intervalValue As SyncTimer.Intervals In intervalsList
            Dim r As DataRow = table.NewRow()
            r(0) = CInt(intervalValue)
            r(1) = SyncTimer.IntervalsToString(intervalValue)
            table.Rows.Add(r)
        Next

        Return table
    End Function

    ''' <summary>
    ''' Reruns the name's pattern check on every keystroke, showing or clearing the error icon, then
    ''' marks the form dirty.
    ''' </summary>
    Private Sub eventiValidating(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNome.TextChanged
        Dim txt As Controlli.RegExTextBox2 = DirectCast(sender, Controlli.RegExTextBox2)
        If txt.IsValid Then
            mEP.SetError(txt, String.Empty)
        Else
            mEP.SetError(txt, txt.GetErrorMessage())
        End If
        modifica(True)
    End Sub

    Private Sub NavigationBar_ButtonHelpClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonHelpClick
        ' Tag must hold the help topic; if it is Nothing, ToString throws.
        LandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString(), Nothing)
    End Sub

    Private Sub textbox_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        DirectCast(sender, System.Windows.Forms.TextBox).SelectAll()
    End Sub

    Private Sub frm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Stored in the shared fields so the next instance opens at the same place.
        mLeft = Me.Left
        mTop = Me.Top
    End Sub

    ''' <summary>
    ''' Defaults for a new device: active, not bidirectional, 30 s sampling, 1 s bidirectional
    ''' interval, no trigger, first trigger mode.
    ''' </summary>
    Private Sub cancella()
        txtNome.Text = String.Empty
        chkActive.Checked = True
        chkBidirectionalUpdate.Checked = False
        cmbSamplingTime.SelectedValue = SyncTimer.Intervals.Second30
        cmbBidirectionalUpdate.SelectedValue = SyncTimer.Intervals.Second1
        cmbCampSuTrigger.SelectedIndex = 0
        txtDescrizione.Text = String.Empty
        cmbTriggerMode.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The only device fields written while the driver is running.
    ''' </summary>
    Private Sub applicaDriverAvviato()
        With mDispositivo
            .Attivo = chkActive.Checked
            .Description = txtDescrizione.Text
        End With
    End Sub

    ''' <summary>
    ''' Builds a device from the controls the same way the edit branch of applica does; a device
    ''' created without bidirectional update also gets its Datetime Timestamp variable.
    ''' </summary>
    Private Function getNewDisp() As Driver.Dispositivo
        Dim disp As New Driver.Dispositivo
        With disp
            .Name = txtNome.Text
            .Attivo = chkActive.Checked
            .SamplingTime = CType(cmbSamplingTime.SelectedValue, SyncTimer.Intervals)
            .BidirectionalUpdate = chkBidirectionalUpdate.Checked
            .BidirectionalUpdateInterval = CType(cmbBidirectionalUpdate.SelectedValue, SyncTimer.Intervals)
            .Description = txtDescrizione.Text
            If cmbCampSuTrigger.SelectedIndex = 0 Then
                .TriggerVar = String.Empty
            Else
                .TriggerVar = cmbCampSuTrigger.Text
            End If
            .FallingEdge = cmbTriggerMode.SelectedIndex = 1
            .OnChange = cmbTriggerMode.SelectedIndex = 2
        End With
        If Not disp.BidirectionalUpdate Then
            Dim var As Driver.Variabile = New Driver.Variabile() With {.Name = "Timestamp", .TipoDati = DBTipoDato.Datetime}
            disp.Variabili.Add(var)
        End If
        Return disp
    End Function

    ''' <summary>
    ''' Copies the device into the controls. Their change handlers fire and set the dirty flag, so
    ''' the final modifica(False) clears it again.
    ''' </summary>
    Private Sub toFrm()
        With mDispositivo
            txtNome.Text = .Name
            chkActive.Checked = .Attivo
            txtDescrizione.Text = .Description
            chkBidirectionalUpdate.Checked = .BidirectionalUpdate
            cmbSamplingTime.SelectedValue = .SamplingTime
            cmbBidirectionalUpdate.SelectedValue = .BidirectionalUpdateInterval
            ' A bidirectional device always shows no trigger, whatever TriggerVar holds, matching
            ' the combo that chkBidirectionalUpdate disables.
            If .BidirectionalUpdate OrElse .TriggerVar.IsEmptyOrWhiteSpace() Then
                cmbCampSuTrigger.SelectedIndex = 0
            Else
                cmbCampSuTrigger.Text = .TriggerVar
            End If
            If .FallingEdge Then
                cmbTriggerMode.SelectedIndex = 1
            ElseIf .OnChange Then
                cmbTriggerMode.SelectedIndex = 2
            Else
                cmbTriggerMode.SelectedIndex = 0
            End If
        End With
        modifica(False)
    End Sub
    ''' <summary>
    ''' Any edit to these controls marks the form dirty and revalidates it.
    ''' </summary>
    Private Sub controlChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSamplingTime.SelectedIndexChanged, chkActive.CheckedChanged, cmbBidirectionalUpdate.SelectedIndexChanged, cmbCampSuTrigger.SelectedIndexChanged, txtDescrizione.TextChanged, cmbTriggerMode.SelectedIndexChanged
        modifica(True)
    End Sub
    ''' <summary>
    ''' Shows the bidirectional interval in place of the sampling time, and disables the trigger
    ''' controls when bidirectional is on or the driver is running, resetting the trigger to none.
    ''' </summary>
    Private Sub chkBidirectionalUpdate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBidirectionalUpdate.CheckedChanged
        cmbBidirectionalUpdate.Visible = chkBidirectionalUpdate.Checked
        lblBidirectionalUpdateInterval.Visible = chkBidirectionalUpdate.Checked

        cmbSamplingTime.Visible = Not chkBidirectionalUpdate.Checked
        lblSamplingTime.Visible = Not chkBidirectionalUpdate.Checked

        cmbCampSuTrigger.Enabled = Not chkBidirectionalUpdate.Checked AndAlso Not LandadorApplication.DriverAvviato
        cmbTriggerMode.Enabled = cmbCampSuTrigger.Enabled
        If Not cmbCampSuTrigger.Enabled Then cmbCampSuTrigger.SelectedIndex = 0
        modifica(True)
    End Sub

    ''' <summary>
    ''' Does nothing without a connection. The name must pass its pattern and must not already be in
    ''' the connection. For an existing device, uniqueness is checked only when the text differs
    ''' from its stored name, so keeping its own name is allowed. Example: a new device named A in a
    ''' connection that already has A gives isOK False, so OK saves nothing.
    ''' </summary>
    Private Sub modifica(ByVal modificato As Boolean)
        If mConnessione IsNot Nothing Then
            mModificato = modificato
            Dim isOK As Boolean = Me.txtNome.IsValid
            If mNuova Then
                isOK = isOK AndAlso Not mConnessione.IsPresent(txtNome.Text)
            ElseIf mDispositivo IsNot Nothing AndAlso txtNome.Text <> mDispositivo.Name Then
                isOK = isOK AndAlso Not mConnessione.IsPresent(txtNome.Text)
            End If

            mIsOK = isOK
            NavigationBar.UpdateNavButtons(elementIndex, elementsCount, isOK, modificato)
        End If
    End Sub
    Public ReadOnly Property Dispositivo() As Driver.Dispositivo
        Get
            Return Me.mDispositivo
        End Get
    End Property
    Public ReadOnly Property NodoConnessione() As NodoConnessione
        Get
            Return Me.mNodoConnessione
        End Get
    End Property
    Public ReadOnly Property NodoDispositivo() As NodoDispositivo
        Get
            Return Me.mNodoDispositivo
        End Get
    End Property

    Private ReadOnly Property elementsCount() As Integer
        Get
            Return mConnessione.Dispositivi.Count
        End Get
    End Property
    ''' <summary>
    ''' -1 while the device is new and not yet in the list.
    ''' </summary>
    Private ReadOnly Property elementIndex() As Integer
        Get
            Return mConnessione.Dispositivi.IndexOf(mDispositivo)
        End Get
    End Property

    Private Sub frm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Keyboard paging works only while the form is valid, and stays within 0 to Count-1.
        If mIsOK Then
            If e.KeyCode = Keys.PageDown Then
                Dim cur As Integer = elementIndex
                If cur < elementsCount - 1 Then doScroll(cur + 1)
            ElseIf e.KeyCode = Keys.PageUp Then
                Dim cur As Integer = elementIndex
                If cur > 0 Then doScroll(cur - 1)
            End If
        End If
    End Sub
    Private Sub doScroll(ByVal index As Integer)
        ' Pending edits are applied before the next device replaces them. The tree node at index
        ' is assumed to match the list entry at the same index.
        If mModificato Then applica()
        mNodoDispositivo = DirectCast(mNodoConnessione.Nodes(index), NodoDispositivo)
        mDispositivo = mConnessione.Dispositivi(index)
        toFrm()
        txtNome.Select()
    End Sub
    ''' <summary>
    ''' No bounds check here: First is 0, Last is Count-1, and Next/Previous step from elementIndex,
    ''' so on a new device (index -1) Next goes to 0.
    ''' </summary>
    Private Sub performScroll(ByVal type As Landador.Controlli.NavigationBar.PerformScrollType)
        Select Case type
            Case Landador.Controlli.NavigationBar.PerformScrollType.First
                doScroll(0)
            Case Landador.Controlli.NavigationBar.PerformScrollType.Next
                doScroll(elementIndex + 1)
            Case Landador.Controlli.NavigationBar.PerformScrollType.Previous
                doScroll(elementIndex - 1)
            Case Landador.Controlli.NavigationBar.PerformScrollType.Last
                doScroll(elementsCount - 1)
        End Select
    End Sub
End Class
End Namespace
