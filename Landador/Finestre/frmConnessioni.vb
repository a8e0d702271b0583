' Dialog for creating or editing one connection of the current project, and for stepping through
' the project's connections one at a time. The form loads a connection into its controls with
' toForm, or blank defaults with cancella. Every change calls modifica, which revalidates the form
' and refreshes the navigation bar buttons. applica writes the controls back to the connection
' through fromForm, or through applicaDriverAvviato while the driver runs. A new connection is
' added to the project and the main tree on its first apply. doScroll applies pending edits before
' loading the connection at another index.
Imports Landador.Driver
Imports Landador.Utils
Imports Landador.Extensions
Imports Landador.Controlli

Namespace Finestre
Friend Class frmConnessioni

    Private mLandadorApplication As Landador.LandadorApplication
    Private mConnessione As Landador.Driver.Connessione
    Private mNodoConnessione As NodoConnessione
    ''' <summary>
    ''' True while the form holds a connection not yet added to the project; it is cleared once the
    ''' first apply has created it.
    ''' </summary>
    Private mNuova As Boolean
    Private mModificato As Boolean
    Private mIsOK As Boolean
    ''' <summary>
    ''' Suppresses modifica while the constructor runs, so change events raised during
    ''' InitializeComponent do not touch state that is not yet set up.
    ''' </summary>
    Private mStartup As Boolean = True
    Private Const MAX_PORT_NUM As Integer = 64
    Private mEP As ErrorProvider = New ErrorProvider
    Private mConnessioni As List(Of Connessione)
    ''' <summary>
    ''' Shared across instances, so each new dialog reopens where the last one was closed; -1 means
    ''' no dialog has been closed yet.
    ''' </summary>
    Private Shared mLeft As Integer = -1
    Private Shared mTop As Integer = -1

    Public Sub New(ma As Landador.LandadorApplication, conn As NodoConnessione)
        MyBase.New()
        InitializeComponent()
        mLandadorApplication = ma
        mConnessioni = mLandadorApplication.Progetto.Connessioni
        mNodoConnessione = conn
        If Not (conn Is Nothing) Then
            mConnessione = mNodoConnessione.Connessione
        End If
        mNuova = conn Is Nothing
        posizionaFinestra()
        mStartup = False
    End Sub

    Public Sub New(ma As Landador.LandadorApplication)
        Me.New(ma, Nothing)
    End Sub

    Private Sub posizionaFinestra()
        ' Either coordinate set means a previous close stored both, so the default start position
        ' is replaced by the saved one.
        If (mLeft <> -1) OrElse (mTop <> -1) Then
            Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            Me.Left = mLeft
            Me.Top = mTop
        End If
    End Sub

    Private Sub NavigationBar_ButtonHelpClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonHelpClick
        If CType(cmbTipoConnessione.SelectedValue, Integer) = TipiConnessione.ConnCOM Then
            mLandadorApplication.HTMLHelp.VisualizzaTopic("ConnessioniR.htm", Nothing)
        Else
            mLandadorApplication.HTMLHelp.VisualizzaTopic("Connessioni.htm", Nothing)
        End If
    End Sub

    Private Sub NavigationBar_ButtonOkClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonOkClick
        ' OK applies only when something changed and modifica judged the form valid; otherwise the
        ' edits are discarded by closing.
        If mModificato AndAlso mIsOK Then applica()
        Me.Close()
    End Sub

    Private Sub NavigationBar_ButtonApplyClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonApplyClick
        applica()
    End Sub

    Private Sub applica()
        ' While the driver runs, the project's connection list is never grown and only the fields
        ' listed in applicaDriverAvviato are written.
        If mLandadorApplication.DriverAvviato Then
            applicaDriverAvviato()
        Else
            If mNuova Then
                'Aggiunta di una connessione
                mConnessione = New Landador.Driver.Connessione
                fromForm(mConnessione)
                ' The connection goes into the project list before its tree node is created, so
                ' elementIndex and the list-based navigation can find it at once.
                mLandadorApplication.Progetto.Connessioni.Add(mConnessione)
                mNodoConnessione = New NodoConnessione(mConnessione)
                mLandadorApplication.FormMain.TV.Nodes.Add(mNodoConnessione)
                mLandadorApplication.FormMain.TV.SelectedNode = mNodoConnessione
                mNuova = False
            Else
                'Modifica di una connessione. Non e' mai in modalita' running in quanto la modifica e'
                'permessa solo quando il driver e' fermo
                fromForm(mConnessione)
            End If
        End If
        ' Resets the modified flag and revalidates, so the navigation bar shows the applied state.
        Me.modifica(False)
        mLandadorApplication.Modificato = True
        mNodoConnessione.UpdateName()
        mLandadorApplication.FormMain.bsConnessione.ResetBindings(False)
    End Sub

    Private Sub cmbTipoConnessione_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTipoConnessione.SelectedIndexChanged
        'Gestione in caso di cambio di tipo connessione della possibilita' di inserire 
        'una porta TCP/IP come numero di porta e un host remoto a cui connettersi
        If Me.cmbTipoConnessione.SelectedValue Is Nothing Then Exit Sub
        Dim tc As Landador.Driver.TipiConnessione = DirectCast(Me.cmbTipoConnessione.SelectedValue, Landador.Driver.TipiConnessione)

        Dim isCom As Boolean = (tc = Landador.Driver.TipiConnessione.ConnCOM)
        Me.lblPortaCOM.Visible = isCom
        Me.cmbPortaCOM.Visible = isCom
        Me.lblRemoteHost.Visible = Not isCom
        Me.lblRemotePort.Visible = Not isCom
        Me.txtRemoteHost.Visible = Not isCom
        Me.txtRemotePort.Visible = Not isCom
        ' Selecting WrapperTCP overwrites the remote port with 4059, replacing whatever port the
        ' user had typed.
        If tc = Landador.Driver.TipiConnessione.WrapperTCP Then Me.txtRemotePort.Value = 4059
    End Sub

    Private Sub init()
        'Compensazione versione runtime che nasconde
        'le label Porta Remota e Host Remoto se l'equivalente
        'colonna COM si trova sopra
        lblRemoteHost.Top = lblPortaCOM.Top
        txtRemoteHost.Top = cmbPortaCOM.Top
        lblRemotePort.Top = lblPortaCOM.Top
        txtRemotePort.Top = cmbPortaCOM.Top
        'Aggiunta dei limiti per i controlli numerici nei tooltip
        txtWatchTime.AddMinMaxToToolTip(TT, 1, 600)
        txtReadIntervalTimeout.AddMinMaxToToolTip(TT, 1, 1000)

        ' Hands the navigation bar the callback it uses for first, previous, next and last
        ' buttons.
        Me.NavigationBar.PerformScroll = AddressOf performScroll
    End Sub

    Private Sub rendering()
        ' Takes the owner's background only when the owner uses a non-default colour; the form
        ' must have an owner here.
        If Me.Owner.BackColor <> System.Drawing.SystemColors.Control Then
            Me.BackColor = Me.Owner.BackColor
        End If
    End Sub

    Private Sub frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = Landador.AssemblyVersion.Icon
        init()
        rendering()
        ' The type combo must be filled before cancella or toForm set its selection.
        ControlUtils.SetDataSourceCombo(Me.cmbTipoConnessione, mLandadorApplication.Config.TipoConnessione)
        If mNuova Then
            cancella()
        Else
            toForm(mConnessione)
        End If
        Me.txtNome.Focus()

        Dim p As Integer
        If mLandadorApplication.DriverAvviato Then
            'Mentre il driver e' running le uniche cose modificabili sono l'attivazione,
            'il delay tra device, la descrizione e i watchtime
            txtNome.Enabled = False
            cmbTipoConnessione.Enabled = False
            cmbPortaCOM.Enabled = False
            txtRemoteHost.Enabled = False
            txtRemotePort.Enabled = False
        Else
            'Riempimento COMBO delle porte
            For p = 1 To 8
                If Landador.DriverIO.RS232.IsPortAvailable(p) Then Me.cmbPortaCOM.Items.Add(p)
            Next
            Me.cmbTipoConnessione.Enabled = Me.cmbTipoConnessione.Items.Count > 1
            Me.Show()
            ' Ports 9 to MAX_PORT_NUM are probed after Show, pumping messages between probes so
            ' the visible form stays responsive.
            For p = 9 To MAX_PORT_NUM
                'il ciclo seguente impiega molto, quindi diamo 
                'il controllo al sistema
                System.Windows.Forms.Application.DoEvents()
                If Landador.DriverIO.RS232.IsPortAvailable(p) Then Me.cmbPortaCOM.Items.Add(p)
            Next
        End If
    End Sub

    Private Sub eventiValidating(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNome.TextChanged, txtRemoteHost.TextChanged
        Dim rb As RegExTextBox2 = TryCast(sender, RegExTextBox2)
        If Not (rb Is Nothing) Then
            If rb.IsValid Then
                ' An empty message clears the error icon on that box.
                mEP.SetError(rb, String.Empty)
            Else
                mEP.SetError(rb, rb.GetErrorMessage())
            End If
        End If

        Me.modifica(True)
    End Sub

    Private Sub textbox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNome.Enter, txtDescrizione.Enter, txtRemoteHost.Enter, txtWatchTime.Enter, txtReadIntervalTimeout.Enter, txtRemotePort.Enter
        Me.selectText(sender)
    End Sub

    Private Sub frm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Stores the position so posizionaFinestra can reuse it for the next instance.
        mLeft = Me.Left
        mTop = Me.Top
    End Sub

    Private Sub cancella()
        ' These assignments raise change events, so modifica runs and validates the blank form.
        Me.cmbPortaCOM.Text = "1"
        Me.txtNome.Text = String.Empty
        Me.chkAttivo.Checked = True
        Me.txtDescrizione.Text = String.Empty
        Me.txtWatchTime.Value = 30
        ' Picks the second connection type when there is one: with 3 types the index is 1, with 1
        ' type it is 0, and with none it is -1 (no selection).
        Me.cmbTipoConnessione.SelectedIndex = Math.Min(1, Me.cmbTipoConnessione.Items.Count - 1)
        Me.txtRemoteHost.Text = "xxx.xxx.xxx.xxx"
        Me.txtRemotePort.Text = "8000"
    End Sub

    'Valido in runtime solo per modificare alcune cose
    Private Sub applicaDriverAvviato()
        With mConnessione
            .Attivo = Me.chkAttivo.Checked
            .WatchTime = Decimal.ToInt32(Me.txtWatchTime.Value)
            .DelayBetweenDevices = Decimal.ToInt32(Me.txtDelayBetweenDevices.Value)
            .Description = Me.txtDescrizione.Text
            .ReadIntervalTimeout = Decimal.ToInt32(Me.txtReadIntervalTimeout.Value)
        End With
    End Sub

    Private Sub fromForm(connessione As Landador.Driver.Connessione)
        connessione.Name = Me.txtNome.Text
        connessione.Attivo = Me.chkAttivo.Checked
        connessione.TipoConnessione = CType(Me.cmbTipoConnessione.SelectedValue, Landador.Driver.TipiConnessione)
        connessione.WatchTime = Decimal.ToInt32(Me.txtWatchTime.Value)
        connessione.DelayBetweenDevices = Decimal.ToInt32(Me.txtDelayBetweenDevices.Value)
        Dim portaCOM As Integer
        ' If the COM text is not a whole number, the connection keeps its previous PortaCOM.
        If Int32.TryParse(cmbPortaCOM.Text, portaCOM) Then connessione.PortaCOM = portaCOM
        connessione.HostRemoto = Me.txtRemoteHost.Text
        connessione.PortaRemota = Decimal.ToInt32(Me.txtRemotePort.Value)
        connessione.Description = txtDescrizione.Text
        connessione.ReadIntervalTimeout = Decimal.ToInt32(Me.txtReadIntervalTimeout.Value)
    End Sub

    Private Sub toForm(connessione As Landador.Driver.Connessione)
        With connessione
            Me.cmbPortaCOM.Text = .PortaCOM.ToString
            Me.txtNome.Text = .Name
            Me.chkAttivo.Checked = .Attivo
            Me.txtDescrizione.Text = .Description
            Me.txtWatchTime.Value = .WatchTime
            Me.txtDelayBetweenDevices.Value = .DelayBetweenDevices
            Me.cmbTipoConnessione.SelectedValue = .TipoConnessione
            Me.txtReadIntervalTimeout.Value = .ReadIntervalTimeout
            Me.txtRemoteHost.Text = .HostRemoto
            Me.txtRemotePort.Value = .PortaRemota
        End With
        ' Loading fires change events that mark the form modified; this call clears that flag
        ' while still validating the loaded values.
        Me.modifica(False)
        selectText(Me.ActiveControl)
    End Sub

    Private Sub modifica(ByVal modificato As Boolean)
        ' Runs only after construction has finished.
        If mStartup Then Exit Sub
        mModificato = modificato
        Dim isOK As Boolean = (Me.txtNome.IsValid)
        Dim PC As Integer
        ' The COM port is checked only while the COM controls are visible, that is, for COM
        ' connections; a non-numeric entry such as "COMx" fails.
        If (Me.cmbPortaCOM.Visible) Then If Not Int32.TryParse(Me.cmbPortaCOM.Text, PC) Then isOK = False
        If (Me.txtRemoteHost.Visible) Then isOK = isOK AndAlso Me.txtRemoteHost.IsValid
        ' Names must be unique in the project. An existing connection renamed from "A" to "B" is
        ' checked against the project, but keeping "A" skips the check, so it does not collide
        ' with itself.
        If mNuova Then
            isOK = isOK AndAlso Not (mLandadorApplication.Progetto.IsPresent(txtNome.Text))
        ElseIf txtNome.Text <> mConnessione.Name Then
            isOK = isOK AndAlso Not (mLandadorApplication.Progetto.IsPresent(txtNome.Text))
        End If
        mIsOK = isOK
        Me.NavigationBar.UpdateNavButtons(elementIndex, elementsCount, isOK, modificato)
    End Sub

    Private Sub controlChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAttivo.CheckedChanged, txtDelayBetweenDevices.ValueChanged, txtDescrizione.TextChanged, cmbTipoConnessione.SelectedIndexChanged, cmbPortaCOM.TextChanged, cmbPortaCOM.SelectedIndexChanged, txtWatchTime.ValueChanged, txtReadIntervalTimeout.ValueChanged, txtRemotePort.ValueChanged
        Me.modifica(True)
    End Sub

    Private Sub selectText(c As Object)
        If c Is Nothing Then Exit Sub
        ' Exact type comparison: only these two types get SelectAll; a derived type matches
        ' neither branch.
        If (c.GetType() Is GetType(System.Windows.Forms.TextBox)) OrElse (c.GetType() Is GetType(RegExTextBox2)) Then
            CType(c, TextBox).SelectAll()
        ElseIf (c.GetType() Is GetType(System.Windows.Forms.NumericUpDown)) Then
            Dim nud As NumericUpDown = CType(c, NumericUpDown)
            nud.Select(0, nud.Text.Length)
        End If
    End Sub
    Private ReadOnly Property elementsCount As Integer
        Get
            ' Count and index feed UpdateNavButtons; a connection not yet in the list gives index
            ' -1.
            Return mConnessioni.Count
        End Get
    End Property

    Private ReadOnly Property elementIndex As Integer
        Get
            Return mConnessioni.IndexOf(mConnessione)
        End Get
    End Property

    Private Sub frm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Paging is blocked while the form is invalid, so an invalid edit is never carried over by
        ' doScroll.
        If Not mIsOK Then Exit Sub
        If e.KeyCode = Keys.PageDown Then
            Dim curIndex As Integer = mConnessioni.IndexOf(mConnessione)
            ' Stops at the ends: with 3 connections, PageDown from index 2 does nothing and PageUp
            ' from index 0 does nothing.
            If curIndex < mConnessioni.Count - 1 Then doScroll(curIndex + 1)
        ElseIf e.KeyCode = Keys.PageUp Then
            Dim curIndex As Integer = mConnessioni.IndexOf(mConnessione)
            If curIndex > 0 Then doScroll(curIndex - 1)
        End If
    End Sub

    Private Sub doScroll(index As Integer)
        ' Pending edits on the current connection are saved before another one replaces it in the
        ' form.
        If mModificato Then applica()
        ' Assumes the tree's root nodes are in the same order as the project's connection list, so
        ' one index selects both.
        mNodoConnessione = CType(mNodoConnessione.TreeView.Nodes(index), NodoConnessione)
        mConnessione = mConnessioni(index)
        toForm(mConnessione)
    End Sub

    Private Sub performScroll(type As Landador.Controlli.NavigationBar.PerformScrollType)
        ' Next and Previous move relative to elementIndex without bounds checks here; the range
        ' depends on which buttons UpdateNavButtons enabled.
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
