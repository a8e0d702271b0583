' Provides the editor for a single device under a connection, used both to create a new device
' (when no device node is passed) and to edit an existing one. On load, init fills the combos,
' formats and tooltips, then either cancella sets defaults or toForm copies the device into the
' controls. applica writes the edits back. With the driver stopped, it builds or updates the
' Dispositivo, adds it to the connection and tree, and refreshes the main grids. With the driver
' running, only a few runtime fields are copied and most controls are locked. The window position
' is saved on closing and restored by posizionaFinestra.
Imports Landador.Finestre.frmMain
Imports Landador.Driver
Imports Landador.Extensions
Imports Landador.Utils.ControlUtils
Imports Landador.Utility.StringUtility
Imports log4netManaged
Imports Landador.Extensions.ControlExtensions
Imports C1.Win.FlexGrid
Imports System.ComponentModel
Imports System.ServiceProcess
Imports Landador.Controlli
Imports Landador.DlmsDS
Imports Landador.Utils
Imports System.Net.Sockets


Namespace Finestre
Partial Friend Class frmDispositivi
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Shows each RegExTextBox2's validation message next to it; eventiValidating clears it by
   ''' setting an empty string when the text becomes valid.
   ''' </summary>
   Private mEP As ErrorProvider = New ErrorProvider
   Private mTask As DeviceTask = DeviceTask.None
   ''' <summary>
   ''' cancella resets this to the SN-referencing defaults for a new device.
   ''' </summary>
   Private mConformance As Driver.Cosem.Conformance = New Driver.Cosem.Conformance(24)

   Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing Then
         components?.Dispose()
      End If
      MyBase.Dispose(disposing)
   End Sub

   ''' <summary>
   ''' conn must not be Nothing because its Connessione is read immediately; a Nothing disp marks
   ''' the form as creating a new device.
   ''' </summary>
   Public Sub New(ma As LandadorApplication, conn As NodoConnessione, disp As NodoDispositivo)
      InitializeComponent()
      mLandadorApplication = ma
      mNodoConnessione = conn
      mConnessione = mNodoConnessione.Connessione
      mNodoDispositivo = disp
      If Not disp Is Nothing Then
         mDispositivo = mNodoDispositivo.Dispositivo
      End If
      mNuova = disp Is Nothing
      ' Called before Load so that StartPosition.Manual takes effect when the form is first shown.
      posizionaFinestra()
   End Sub

   Public Sub New(ma As LandadorApplication, conn As NodoConnessione)
      Me.New(ma, conn, Nothing)
   End Sub

   Private Sub posizionaFinestra()
      ' -1 in both coordinates means no saved position; if either one is set, both Left and Top
      ' are applied.
      If mLeft <> -1 OrElse mTop <> -1 Then
         Me.StartPosition = FormStartPosition.Manual
         Me.Left = mLeft
         Me.Top = mTop
      End If
   End Sub

   Private Sub NavigationBar_ButtonHelpClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonHelpClick
      mLandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString(), Nothing)
   End Sub

   Private Sub NavigationBar_ButtonOkClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonOkClick
      ' OK writes only when something changed and the input is valid, but it closes either way;
      ' Apply writes unconditionally.
      If mModificato AndAlso mIsOK Then
         applica()
      End If
      Me.Close()
   End Sub

   Private Sub NavigationBar_ButtonApplyClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonApplyClick
      applica()
   End Sub

   Private Sub applica()
      If mLandadorApplication.DriverAvviato Then
         ' Return leaves the whole method, so a new device can't be created while the driver runs,
         ' and the button, flag and tree updates below are skipped.
         If mDispositivo Is Nothing Then Return
         applicaDriverAvviato()
      Else
         If mNuova Then
            ' Creating the object, adding it to the connection and tree, and selecting it happens
            ' once; clearing mNuova makes later applies update the same object.
            mDispositivo = New Dispositivo()
            fromForm(mDispositivo)
            mConnessione.Dispositivi.Add(mDispositivo)
            mNodoDispositivo = New NodoDispositivo(mDispositivo)
            mNodoConnessione.Nodes.Add(mNodoDispositivo)
            mNodoDispositivo.TreeView.SelectedNode = mNodoDispositivo
            mNuova = False
         Else
            fromForm(mDispositivo)
         End If

         ' Runs on every stopped-driver apply of an A1700 device, after fromForm has set the
         ' device type.
         If mDispositivo.IsA1700 Then
            mConnessione.AddA1700Variables(mDispositivo)
         End If
      End If
      ' cancella disables these for a new device. They become usable once the device exists.
      btnOpzioniIEC.Enabled = True
      btnOpzioniDLMS.Enabled = True
      ' Clears this form's dirty state and marks the whole application as modified, so the project
      ' needs saving.
      modifica(False)
      mLandadorApplication.Modificato = True
      mNodoDispositivo.UpdateName()
      mLandadorApplication.FormMain.AggiornaGrids()
   End Sub

   Private Sub init()
      ' form_Load later indexes this list at positions 0 to 3.
      mCtlDDP = GetControlList(Of ctlDownloadDlmsProfile)(tpProfileDLMS, CtlDownloadDlmsProfile0)
      With cmbProtocol.Items
         ' Items are added in ProtocolType order so cancella can assign an enum value directly as
         ' SelectedIndex.
         .Add(Driver.ProtocolType.IEC.ToString())
         .Add(Driver.ProtocolType.DLMS.ToString())
      End With
      Dim cfg As Risorse.Configuration = mLandadorApplication.Config
      SetDataSourceCombo(cmbHdlcAddressSize, cfg.AddressSize)
      SetDataSourceCombo(cmbReferencing, cfg.ReferencingType)
      SetDataSourceCombo(cmbAuthentication, cfg.AuthenticationType)
      SetDataSourceCombo(cmbMeterType, cfg.MeterType)


      ' The -1 "none" row comes first, so index 0 in both schedule combos means no schedule;
      ' cancella relies on this. Both combos share this one table.
      mScheduleTable = New IdDescDataTable()
      mScheduleTable.AddIdDescRow(-1, Risorse.TestiApp.Nessuno)
      With mLandadorApplication.Progetto
         For Each s As Schedule In .Schedules
            mScheduleTable.AddIdDescRow(s.ID, s.Name)
         Next
      End With
      SetDataSourceCombo(cmbSchedulazione, mScheduleTable)
      SetDataSourceCombo(cmbSchedulazioneDLMS, mScheduleTable)

      Dim dtfm As Utility.DateTimeFormats = mLandadorApplication.Progetto.OpzioniProgetto.DateTimeFormat
      dtDownloadProfile1FromDate.CustomFormat = dtfm.DateTime
      dtDownloadProfile2FromDate.CustomFormat = dtfm.DateTime
      dtHistoricalDataIECFrom.CustomFormat = dtfm.DateTime

      dtDownloadProfile1FromTime.CustomFormat = dtfm.TimeHM
      dtDownloadProfile2FromTime.CustomFormat = dtfm.TimeHM


      txtTimeout.AddMinMaxToToolTip(TT, 0, 32000)
      txtWatchTime.AddMinMaxToToolTip(TT, 1, 600)
      ' Upper bound 7*24*60 = 10080.
      txtRefreshTime.AddMinMaxToToolTip(TT, 0, 7 * 24 * 60)

      cmbReadout.SelectedIndex = 0

      NavigationBar.PerformScroll = AddressOf performScroll
   End Sub

   Private Sub rendering()
      ' Inherits the owner's colour only when it differs from the default system control colour.
      If Not Owner.BackColor = SystemColors.Control Then
         Me.BackColor = Owner.BackColor
      End If
   End Sub

   Private Sub form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      Me.Icon = AssemblyVersion.Icon

      init()
      rendering()

      If mNuova Then
         cancella()
      Else
         toForm(mDispositivo)
      End If
      txtNome.Focus()

      ' The fields still enabled are those that applicaDriverAvviato copies: timeout, watch time,
      ' description, active flag and refresh time.
      If mLandadorApplication.DriverAvviato Then
         txtNome.Enabled = False
         txtIndirizzoIEC.Enabled = False
         chkStartAt300.Enabled = False
         chkReadout.Enabled = False
         cmbReadoutNum.Enabled = False
         cmbProtocol.Enabled = False
         chkStartWithIEC.Enabled = False
         chkModeA.Enabled = False
         chkWaitReadout.Enabled = False
         chkSendNullString.Enabled = False
         cmbMeterType.Enabled = False
         chkModemEnabled.Enabled = False
         txtModemTelephon.Enabled = False
         txtModemMaxTime.Enabled = False
         chkUseATD.Enabled = False

         chkEnableDownloadProfile1.Enabled = False
         dtDownloadProfile1FromDate.Enabled = False
         dtDownloadProfile1FromTime.Enabled = False
         chkEnableDownloadProfile2.Enabled = False
         dtDownloadProfile2FromDate.Enabled = False
         dtDownloadProfile2FromTime.Enabled = False
         txtNumeroRighe.Enabled = False
         txtNumeroRigheIEC.Enabled = False
         cmbSchedulazione.Enabled = False
         cmbSchedulazioneDLMS.Enabled = False
         chkSaveHistoricalDataIEC.Enabled = False
         dtHistoricalDataIECFrom.Enabled = False
         For i As Int32 = 0 To 3
            mCtlDDP(i).Enabled = False
         Next
      End If

      btnTestDebug.Visible = mLandadorApplication.TestDebug
   End Sub


   ''' <summary>
   ''' Shared by three text boxes; the cast assumes every sender is a RegExTextBox2.
   ''' </summary>
   Private Sub eventiValidating(ByVal sender As Object, ByVal e As EventArgs) Handles txtNome.TextChanged, _
      txtModemTelephon.TextChanged, txtAuthenticationValue.TextChanged

      Dim txt As RegExTextBox2 = CType(sender, RegExTextBox2)
      If txt.IsValid Then
         mEP.SetError(txt, String.Empty)
      Else
         mEP.SetError(txt, txt.GetErrorMessage())
      End If

      ' An empty phone number unchecks and locks the modem option, so it can't stay enabled
      ' without a number.
      If sender Is txtModemTelephon Then
         If txtModemTelephon.Text.Length = 0 Then
            chkModemEnabled.Checked = False
            chkModemEnabled.Enabled = False
         Else
            chkModemEnabled.Enabled = True
         End If
      End If
      ' Any text change marks the form modified, even if the text is invalid.
      modifica(True)
   End Sub


   Private Sub textbox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
      txtDescrizione.Enter, txtTimeout.Enter, txtWatchTime.Enter, txtRefreshTime.Enter, txtIndirizzoIEC.Enter
      selectText(sender)
   End Sub

   Private Sub frm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
      ' Kept so the next instance opens where this one was closed.
      mLeft = Me.Left
      mTop = Me.Top
   End Sub

   Private Sub cancella()
      ' New devices don't show the profile tab.
      tc.HideTabPage(tpProfile)

      txtNome.Text = String.Empty
      chkAttivo.Checked = True
      txtDescrizione.Text = String.Empty

      txtIndirizzoIEC.Text = String.Empty

      txtPasswordW5.Text = String.Empty
      txtPasswordLogin.Text = String.Empty

      ' Default DLMS addressing: client 16, logical address 1, physical address 0, with address
      ' size set by value 1 rather than by index.
      txtClientAddress.Value = 16
      cmbHdlcAddressSize.SelectedValue = 1
      txtHdlcLogicalAddress.Value = 1
      txtHdlcPhysicalAddress.Value = 0
      cmbReferencing.SelectedIndex = 0
      cmbAuthentication.SelectedIndex = 0

      txtAuthenticationValue.Text = "12345678"
      ' Matches the referencing combo reset to its first entry just above.
      mConformance.SetDefaultValue(Driver.Cosem.ReferencingType.SN)
      chkResponseOnSetMode.Checked = False

      cmbProtocol.SelectedIndex = Driver.ProtocolType.IEC
      chkStartWithIEC.Checked = True
      chkModeA.Checked = False
      chkWaitReadout.Checked = False
      chkSendNullString.Checked = False
      cmbMeterType.SelectedIndex = 0
      txtTimeout.Text = "1000"
      txtWatchTime.Text = "30"

      chkAttivo.Checked = True
      txtRefreshTime.Text = "30"

      chkReadout.Checked = False
      cmbReadoutNum.SelectedIndex = 0

      ' IEC defaults to 300 baud, 7 data bits, even parity, 1 stop bit; DLMS below uses 9600 baud,
      ' 8 data bits, no parity, 1 stop bit.
      Dim sp As SerialParameters = New SerialParameters
      sp.BaudRate = 300
      sp.DataBits = 7
      sp.Parity = DriverIO.ParityEnum.Even
      sp.StopBits = DriverIO.StopBitEnum.One
      ctlSerialParametersIEC.SerialParameters = sp

      sp = New SerialParameters
      sp.BaudRate = 9600
      sp.DataBits = 8
      sp.Parity = DriverIO.ParityEnum.None
      sp.StopBits = DriverIO.StopBitEnum.One
      ctlSerialParametersDLMS.SerialParameters = sp

      ' Setting index 0 on an empty combo would throw, so -1 is used when there are no items.
      If cmbClockVar.Items.Count = 0 Then
         cmbClockVar.SelectedIndex = -1
      Else
         cmbClockVar.SelectedIndex = 0
      End If

      ' Option dialogs need an existing device; applica re-enables them.
      btnOpzioniIEC.Enabled = False
      btnOpzioniDLMS.Enabled = False
      cmbSchedulazione.SelectedIndex = 0
      ' Start of the previous month; for example, any day in March gives 1 February, which is used
      ' as both the date and the time seed.
      Dim d As Date = Now().StartOfMonth().AddMonths(-1)
      chkEnableDownloadProfile1.Checked = False
      dtDownloadProfile1FromDate.SetValue(d)
      dtDownloadProfile1FromTime.SetValue(d)
      chkEnableDownloadProfile2.Checked = False
      dtDownloadProfile2FromDate.SetValue(d)
      dtDownloadProfile2FromTime.SetValue(d)
   End Sub

   ''' <summary>
   ''' Decimal.ToInt32 truncates toward zero, so fractional numeric values lose their fraction.
   ''' </summary>
   Private Sub applicaDriverAvviato()
      With mDispositivo
         .Timeout = Decimal.ToInt32(txtTimeout.Value)
         .WatchTime = Decimal.ToInt32(txtWatchTime.Value)
         .Description = txtDescrizione.Text
         .Attivo = chkAttivo.Checked
         .RefreshTime = Decimal.ToInt32(txtRefreshTime.Value)
      End With
   End Sub
End Class
End Namespace
