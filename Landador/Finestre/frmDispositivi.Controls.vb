' Moves a device's settings back and forth between this form's controls and a Dispositivo object,
' keeps the form's modified and valid state current, and closes the form with a chosen task for
' the caller to run. toForm fills the combo lists and then the controls from the device. It then
' replays the protocol handler and clears the modified flag through modifica(False). fromForm
' writes the controls back into a device. Almost every control event leads to modifica(True),
' which recomputes mIsOK from the name check and decides which action buttons are enabled. Action
' buttons set mTask and close with OK, and PageUp/PageDown or the navigation bar save pending
' edits before loading another device of the same connection.
Imports Landador.Driver
Imports Landador.Driver.Cosem
Imports Landador.Driver.CosemIC
Imports Landador.Win32
Imports System.Windows.Forms
Imports Landador.Utility
Imports Landador.Controlli
Imports Landador.Risorse
Imports Landador.Extensions

Namespace Finestre
Partial Friend Class frmDispositivi
    Inherits System.Windows.Forms.Form


#Region "Form"

    ''' <summary>
    ''' Copies every control into the given device. Referencing, Authentication and ProtocolType are
    ''' stored straight from SelectedIndex, so the item order of those combos has to match the enum
    ''' values. The method ends by refreshing tab visibility, which reads mDispositivo rather than
    ''' the parameter.
    ''' </summary>
    Private Sub fromForm(ByVal dispositivo As Dispositivo)

        With dispositivo
            .Name = txtNome.Text
            .Attivo = chkAttivo.Checked

            .IndirizzoIEC = txtIndirizzoIEC.Text
            .PasswordW5 = txtPasswordW5.Text
            .PasswordLogin = txtPasswordLogin.Text

            .ModemEnabled = chkModemEnabled.Checked
            .ModemTimeout = txtModemMaxTime.IntegerValue
            .ModemTelephon = txtModemTelephon.Text
            .ModemUseATD = chkUseATD.Checked

            .HdlcClientAddress = txtClientAddress.IntegerValue
            .HdlcAddressSize = cmbHdlcAddressSize.SelectedValue
            .HdlcLogicalAddress = txtHdlcLogicalAddress.IntegerValue
            .HdlcPhysicalAddress = txtHdlcPhysicalAddress.IntegerValue

            .Referencing = cmbReferencing.SelectedIndex
            .Authentication = cmbAuthentication.SelectedIndex

            ' Any authentication other than none leaves Security as it already was; it is not
            ' changed here.
            If .Authentication = AuthenticationType.NO_SECURITY Then
                ' se non c'è autenticazione posso dire anche che la security è None
                .Security = Landador.Driver.Cosem.Security.None
            End If
            .AuthenticationValue = txtAuthenticationValue.Text

            ' The device is given the form's own mConformance object, which the DLMS options
            ' dialog and the referencing combo work on.
            .Conformance = mConformance

            .ResponseOnSetMode = chkResponseOnSetMode.Checked

            .ProtocolType = cmbProtocol.SelectedIndex

            .StartWithIEC = chkStartWithIEC.Checked
            .Timeout = txtTimeout.IntegerValue
            .WatchTime = txtWatchTime.IntegerValue
            .StartAt300 = chkStartAt300.Checked
            .ModeA = chkModeA.Checked
            .WaitReadout = chkWaitReadout.Checked
            .SendNullString = chkSendNullString.Checked
            ' DirectCast needs SelectedValue to be a boxed MeterType; any other value type throws
            ' InvalidCastException.
            .MeterType = DirectCast(cmbMeterType.SelectedValue, MeterType)
            .Attivo = chkAttivo.Checked
            .ReadReadout2 = chkReadout2.Checked
            .ReadReadout3 = chkReadout3.Checked
            .Description = txtDescrizione.Text
            .RefreshTime = txtRefreshTime.IntegerValue

            .Readout = chkReadout.Checked
            ' toForm selects this combo with ReadoutNum.ToString, so the items are strings and
            ' this assignment relies on VB's implicit conversion back to the numeric property.
            .ReadoutNum = cmbReadoutNum.SelectedItem

            ctlSerialParametersIEC.ControlToClass(.IecSerialParameters)
            ctlSerialParametersDLMS.ControlToClass(.DlmsSerialParameters)

            ' Index -1 (no item) and index 0 ("none") are stored as an empty clock variable name.
            If cmbClockVar.SelectedIndex <= 0 Then
                .ClockVariableName = String.Empty
            Else
                .ClockVariableName = cmbClockVar.Text
            End If
            .ClockDiffMin = txtClockDiffMin.IntegerValue
            .ClockDiffMax = txtClockDiffMax.IntegerValue
            .EnableClockDiffMax = chkEnableClockDiffMax.Checked

            ' Each protocol has its own schedule combo, and only the one for the chosen protocol
            ' is saved; an empty selection is stored as -1.
            If .ProtocolType = ProtocolType.DLMS Then
                If cmbSchedulazioneDLMS.SelectedValue Is Nothing Then
                    .ScheduleID = -1
                Else
                    .ScheduleID = DirectCast(cmbSchedulazioneDLMS.SelectedValue, Integer)
                End If
            Else
                If cmbSchedulazione.SelectedValue Is Nothing Then
                    .ScheduleID = -1
                Else
                    .ScheduleID = DirectCast(cmbSchedulazione.SelectedValue, Integer)
                End If
            End If
            .EnableDownloadProfile1 = chkEnableDownloadProfile1.Checked
            ' GetDateTime joins the separate date picker and time picker into one value.
            .DownloadProfile1From = modHelper.GetDateTime(dtDownloadProfile1FromDate, dtDownloadProfile1FromTime)
            .EnableDownloadProfile2 = chkEnableDownloadProfile2.Checked
            .DownloadProfile2From = modHelper.GetDateTime(dtDownloadProfile2FromDate, dtDownloadProfile2FromTime)
            .SaveHistoricalDataIEC = chkSaveHistoricalDataIEC.Checked
            ' Only the day is kept for the IEC historical data start, because StartOfDay drops the
            ' time.
            .HistoricalDataIECFrom = dtHistoricalDataIECFrom.Value.StartOfDay
            .RowNumProfileVariables = txtNumeroRigheIEC.IntegerValue
            .CreateOnlyProfileVariables = chkCreateOnlyProfileVariables.Checked
            ' Called before the loop below reads items 0 to 3 of DownloadDlmsProfiles, because the
            ' loop relies on those four entries being there.
            .CheckDownloadDlmsProfiles()
            For i As Integer = 0 To 3
                ' The four DLMS profile rows are written only when mDispositivo is set, because
                ' the profile list is read from it.
                If Not mDispositivo Is Nothing Then
                    With .DownloadDlmsProfiles.Item(i)
                        .Enabled = mCtlDDP(i).chkLpDlmsEnable.Checked
                        ' Combo index 0 is the "none" item that toForm adds, so combo index k maps
                        ' to GenericProfileList(k - 1); for example, index 3 picks list item 2. No
                        ' selection or "none" stores an empty OctetString.
                        If mCtlDDP(i).cmbLpDlmsProfile.SelectedIndex <= 0 Then
                            .LogicalName = New OctetString
                        Else
                            Dim profile As ProfGeneric
                            profile = mDispositivo.GenericProfileList(mCtlDDP(i).cmbLpDlmsProfile.SelectedIndex - 1)
                            .LogicalName = profile.LogicalName
                        End If

                        .DownloadFrom = modHelper.GetDateTime(mCtlDDP(i).dtpLpDlmsData, mCtlDDP(i).dtpLpDlmsOra)
                        .DownloadByEntry = mCtlDDP(i).chkScaricaUltimeEntry.Checked
                        .NumberOfEntry = mCtlDDP(i).txtNumeroEntry.IntegerValue

                    End With
                End If
            Next

        End With
        enableTpProfile()
    End Sub

    ''' <summary>
    ''' Rebuilds the clock variable and profile combos before setting any values, because the
    ''' selections made later depend on those items already being there.
    ''' </summary>
    Private Sub toForm(ByVal dispositivo As Dispositivo)

        With dispositivo
            ' Item 0 is the "none" text and the variable names follow in order, which matches
            ' fromForm's rule that index 0 or below means no clock variable.
            cmbClockVar.Items.Clear()
            cmbClockVar.Items.Add(TestiCommon.Nessuna)
            If Not mDispositivo Is Nothing Then
                For Each var As Variabile In dispositivo.Variabili
                    cmbClockVar.Items.Add(var.Name)
                Next
            End If

            For i As Integer = 0 To 3
                mCtlDDP(i).cmbLpDlmsProfile.Items.Clear()
                mCtlDDP(i).cmbLpDlmsProfile.Items.Add(TestiApp.Nessuno)
                If Not mDispositivo Is Nothing Then
                    For Each profile As ProfGeneric In dispositivo.GenericProfileList
                        mCtlDDP(i).cmbLpDlmsProfile.Items.Add(profile.ToString)
                    Next
                End If
                ' Resets each row to "none" so that a row with no matching profile does not keep
                ' the selection of the device shown before.
                mCtlDDP(i).cmbLpDlmsProfile.SelectedIndex = 0
            Next

            txtNome.Text = .Name
            chkAttivo.Checked = .Attivo

            txtDescrizione.Text = .Description

            chkModemEnabled.Checked = .ModemEnabled
            txtModemMaxTime.Value = .ModemTimeout
            txtModemTelephon.Text = .ModemTelephon
            chkUseATD.Checked = .ModemUseATD

            txtIndirizzoIEC.Text = .IndirizzoIEC
            txtPasswordW5.Text = .PasswordW5
            txtPasswordLogin.Text = .PasswordLogin

            txtClientAddress.SetValue(.HdlcClientAddress)
            cmbHdlcAddressSize.SelectedValue = .HdlcAddressSize
            txtHdlcLogicalAddress.SetValue(.HdlcLogicalAddress)
            txtHdlcPhysicalAddress.SetValue(.HdlcPhysicalAddress)

            cmbReferencing.SelectedValue = .Referencing
            cmbAuthentication.SelectedValue = .Authentication
            txtAuthenticationValue.Text = .AuthenticationValue

            ' Copies bit by bit over the shorter of the two bit lists, so mConformance stays the
            ' same object and keeps its own length; with 24 and 20 bits, only bits 0 to 19 are
            ' copied.
            For i As Integer = 0 To Math.Min(.Conformance.Bits.Count, mConformance.Bits.Count) - 1

                mConformance.Bits(i) = .Conformance.Bits(i)

            Next

            chkResponseOnSetMode.Checked = .ResponseOnSetMode

            ' Changing the index can fire cmbProtocol_SelectedIndexChanged and mark the form
            ' modified; the modifica(False) at the end clears that again.
            cmbProtocol.SelectedIndex = .ProtocolType

            chkStartWithIEC.Checked = .StartWithIEC
            txtTimeout.SetValue(.Timeout)
            txtWatchTime.SetValue(.WatchTime)
            chkStartAt300.Checked = .StartAt300
            chkModeA.Checked = .ModeA
            chkWaitReadout.Checked = .WaitReadout
            chkSendNullString.Checked = .SendNullString
            cmbMeterType.SelectedValue = .MeterType
            chkAttivo.Checked = .Attivo
            chkReadout2.Checked = .ReadReadout2
            chkReadout3.Checked = .ReadReadout3

            txtRefreshTime.SetValue(.RefreshTime)
            chkReadout.Checked = .Readout
            cmbReadoutNum.SelectedItem = .ReadoutNum.ToString
            ctlSerialParametersIEC.SerialParameters = .IecSerialParameters
            ctlSerialParametersDLMS.SerialParameters = .DlmsSerialParameters
            If .ClockVariableName.IsEmptyOrWhiteSpace Then
                cmbClockVar.SelectedIndex = 0
            Else
                ' Selecting by text relies on the stored name being one of the variable names
                ' added above.
                cmbClockVar.Text = .ClockVariableName
            End If
            txtClockDiffMin.SetValue(.ClockDiffMin)
            txtClockDiffMax.SetValue(.ClockDiffMax)
            chkEnableClockDiffMax.Checked = .EnableClockDiffMax
            ' Both schedule combos get the same ID. If cmbSchedulazione has no item with that ID,
            ' both fall back to their first item, and only cmbSchedulazione is checked for this.
            cmbSchedulazione.SelectedValue = .ScheduleID
            cmbSchedulazioneDLMS.SelectedValue = .ScheduleID
            If cmbSchedulazione.SelectedValue Is Nothing Then
                cmbSchedulazione.SelectedIndex = 0
                cmbSchedulazioneDLMS.SelectedIndex = 0
            End If

            chkEnableDownloadProfile1.Checked = .EnableDownloadProfile1
            ' The same DateTime goes into both the date picker and the time picker; each shows its
            ' own part, and fromForm joins them again with GetDateTime.
            dtDownloadProfile1FromDate.SetValue(.DownloadProfile1From)
            dtDownloadProfile1FromTime.SetValue(.DownloadProfile1From)
            chkEnableDownloadProfile2.Checked = .EnableDownloadProfile2
            dtDownloadProfile2FromDate.SetValue(.DownloadProfile2From)
            dtDownloadProfile2FromTime.SetValue(.DownloadProfile2From)
            chkSaveHistoricalDataIEC.Checked = .SaveHistoricalDataIEC
            dtHistoricalDataIECFrom.SetValue(.HistoricalDataIECFrom)
            txtNumeroRigheIEC.SetValue(.RowNumProfileVariables)

            chkCreateOnlyProfileVariables.Checked = .CreateOnlyProfileVariables

            .CheckDownloadDlmsProfiles()
            For i As Integer = 0 To 3
                If Not mDispositivo Is Nothing Then
                    With dispositivo.DownloadDlmsProfiles.Item(i)

                        mCtlDDP(i).cmbLpDlmsProfile.SelectedIndex = 0
                        ' Matches the stored logical name against the profile list by string form.
                        ' The index is j + 1 because of the "none" item, and if several profiles
                        ' match, the last one is selected.
                        For j As Integer = 0 To mDispositivo.GenericProfileList.Count - 1
                            If mDispositivo.GenericProfileList(j).LogicalName.ToString = .LogicalName.ToString Then
                                mCtlDDP(i).cmbLpDlmsProfile.SelectedIndex = j + 1
                            End If
                        Next
                        mCtlDDP(i).chkLpDlmsEnable.Checked = .Enabled
                        mCtlDDP(i).dtpLpDlmsData.SetValue(.DownloadFrom)
                        mCtlDDP(i).dtpLpDlmsOra.SetValue(.DownloadFrom)
                        mCtlDDP(i).chkScaricaUltimeEntry.Checked = .DownloadByEntry
                        mCtlDDP(i).txtNumeroEntry.SetValue(.NumberOfEntry)

                    End With
                End If
            Next
        End With

        ' GESTISCE le proprietà readonly in base al protocollo
        cmbProtocol_SelectedIndexChanged(Nothing, Nothing)

        ' resetta lo stato della form in modo da non abilitare il pulsante applica
        modifica(False)

        ' Highlights the content of the focused control so that typing replaces the value instead
        ' of adding to it.
        selectText(ActiveControl)

        enableTpProfile()
    End Sub


    ''' <summary>
    ''' Shows the IEC profile tab only while profile download is enabled, and the DLMS profile tab
    ''' only for the DLMS protocol. Both checks read the device object, so they follow the last
    ''' values saved through fromForm, not edits that have not been applied yet.
    ''' </summary>
    Private Sub enableTpProfile()
        If mDispositivo.IsDownlaodProfileEnabled Then
            tc.ShowTabPage(tpProfile)
        Else
            tc.HideTabPage(tpProfile)
        End If

        If mDispositivo.ProtocolType = ProtocolType.DLMS Then
            tc.ShowTabPage(tpProfileDLMS)
        Else
            tc.HideTabPage(tpProfileDLMS)
        End If
    End Sub


#End Region


#Region "Events"

    ''' <summary>
    ''' Shared handler that only marks the form as modified; a new control must be added to this
    ''' Handles list, or editing it will not enable saving or block the action buttons.
    ''' </summary>
    Private Sub controlChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles _
    txtDescrizione.TextChanged, _
    txtTimeout.ValueChanged, _
    txtWatchTime.ValueChanged, _
    chkAttivo.CheckedChanged, _
    txtRefreshTime.ValueChanged, _
    txtIndirizzoIEC.TextChanged, _
    chkStartAt300.CheckedChanged, _
    chkReadout.CheckedChanged, _
    chkStartWithIEC.CheckedChanged, _
    chkResponseOnSetMode.CheckedChanged, _
    txtClientAddress.ValueChanged, _
    txtHdlcPhysicalAddress.ValueChanged, _
    txtHdlcLogicalAddress.ValueChanged, _
    txtPasswordW5.TextChanged, _
    txtPasswordLogin.TextChanged, _
    chkWaitReadout.CheckedChanged, _
    chkSendNullString.CheckedChanged, _
    txtModemMaxTime.ValueChanged, _
    txtClockDiffMin.ValueChanged, _
    ctlSerialParametersDLMS.TextChanged, _
    ctlSerialParametersIEC.TextChanged, _
    cmbClockVar.SelectedIndexChanged, _
    txtClockDiffMax.ValueChanged, _
    chkEnableDownloadProfile2.CheckedChanged, _
    dtDownloadProfile2FromTime.ValueChanged, _
    dtDownloadProfile2FromDate.ValueChanged, _
    chkEnableDownloadProfile1.CheckedChanged, _
    dtDownloadProfile1FromTime.ValueChanged, _
    dtDownloadProfile1FromDate.ValueChanged, _
    chkSaveHistoricalDataIEC.CheckedChanged, _
    dtHistoricalDataIECFrom.ValueChanged, _
    CtlDownloadDlmsProfile0.TextChanged, _
    CtlDownloadDlmsProfile1.TextChanged, _
    CtlDownloadDlmsProfile2.TextChanged, _
    CtlDownloadDlmsProfile3.TextChanged, _
    chkReadout3.CheckedChanged, _
    chkReadout2.CheckedChanged, _
    cmbReadoutNum.SelectedIndexChanged, _
    chkCreateOnlyProfileVariables.CheckedChanged, _
    chkUseATD.CheckedChanged

        modifica(True)

    End Sub


    ''' <summary>
    ''' Modem use and starting at 300 baud exclude each other: turning the modem on clears
    ''' chkStartAt300 and locks it, and turning it off unlocks it.
    ''' </summary>
    Private Sub chkModemEnabled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkModemEnabled.CheckedChanged
        If chkModemEnabled.Checked Then
            chkStartAt300.Checked = False
        End If
        chkStartAt300.Enabled = Not chkModemEnabled.Checked
        modifica(True)
    End Sub

    ''' <summary>
    ''' The maximum clock difference can be edited only while its limit is switched on.
    ''' </summary>
    Private Sub chkEnableClockDiffMax_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableClockDiffMax.CheckedChanged
        txtClockDiffMax.Enabled = chkEnableClockDiffMax.Checked
        modifica(True)
    End Sub


    Private Sub cmbMeterType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMeterType.SelectedIndexChanged
        modifica(True)
        checkIsMetcomIEC()
    End Sub


    ''' <summary>
    ''' Any index above 0 counts as DLMS. This turns on the start-with-IEC option and the DLMS
    ''' serial settings, turns off the IEC-only options, and forces Mode A off, which also runs
    ''' chkModeA_CheckedChanged.
    ''' </summary>
    Private Sub cmbProtocol_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbProtocol.SelectedIndexChanged
        modifica(True)
        ' True for any protocol other than index 0 (IEC).
        Dim isDlms As Boolean = (cmbProtocol.SelectedIndex > 0)
        chkStartWithIEC.Enabled = isDlms
        ctlSerialParametersDLMS.Enabled = isDlms

        chkReadout.Enabled = Not isDlms
        chkModeA.Enabled = Not isDlms
        chkWaitReadout.Enabled = Not isDlms
        If isDlms Then
            chkModeA.Checked = False
        End If

        ' The MetCom readout options depend on the protocol, so they are recomputed here as well
        ' as on a meter type change.
        checkIsMetcomIEC()

    End Sub

    ''' <summary>
    ''' Index 0 uses no physical address, so that field is disabled and set to 0. Index 1 allows
    ''' both addresses up to 127 (7 bits). Index 2 allows up to 16383 (14 bits).
    ''' </summary>
    Private Sub cmbHdlcAddressSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbHdlcAddressSize.SelectedIndexChanged
        Select Case cmbHdlcAddressSize.SelectedIndex
            Case 0
                txtHdlcPhysicalAddress.Enabled = False
                txtHdlcLogicalAddress.Maximum = 127
                txtHdlcPhysicalAddress.Maximum = 127
                txtHdlcPhysicalAddress.Value = 0
            Case 1
                txtHdlcPhysicalAddress.Enabled = True
                txtHdlcLogicalAddress.Maximum = 127
                txtHdlcPhysicalAddress.Maximum = 127
            Case 2
                txtHdlcPhysicalAddress.Enabled = True
                txtHdlcLogicalAddress.Maximum = 16383
                txtHdlcPhysicalAddress.Maximum = 16383
        End Select
        modifica(True)
    End Sub

    ''' <summary>
    ''' Changing the referencing resets the conformance bits to the defaults for that referencing,
    ''' which throws away bits that were set by hand.
    ''' </summary>
    Private Sub cmbReferencing_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbReferencing.SelectedIndexChanged
        mConformance.SetDefaultValue(cmbReferencing.SelectedIndex)
        modifica(True)
    End Sub

    Private Sub cmbAuthentication_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAuthentication.SelectedIndexChanged
        modifica(True)
    End Sub

    ''' <summary>
    ''' The extra readout selection is offered only when the protocol is IEC and the meter type is
    ''' MetCom. In that case cmbReadoutNum is fixed to its first item and locked; otherwise the
    ''' readout 2 and 3 flags are cleared. cmbReadout goes back to its first item on every call.
    ''' </summary>
    Private Sub checkIsMetcomIEC()
        ' Posso avere le letture se è IEC e se il protocollo è metcom

        Dim isMetcomIEC As Boolean = (cmbProtocol.SelectedIndex = ProtocolType.IEC) _
                                          AndAlso _
                                          (DirectCast(cmbMeterType.SelectedValue, MeterType) = MeterType.MetCom)

        cmbReadout.Visible = isMetcomIEC
        lblReadoutNum2.Visible = isMetcomIEC
        lblReadout2.Visible = isMetcomIEC
        lblReadout3.Visible = isMetcomIEC
        chkReadout2.Visible = isMetcomIEC
        chkReadout3.Visible = isMetcomIEC
        cmbReadoutNum.Enabled = Not isMetcomIEC

        If isMetcomIEC Then
            cmbReadoutNum.SelectedIndex = 0
        Else
            chkReadout2.Checked = False
            chkReadout3.Checked = False
        End If

        cmbReadout.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Does nothing until the application reference is set, so events fired while the form is being
    ''' built are ignored.
    ''' </summary>
    Private Sub modifica(ByVal modificato As Boolean)
        If (mLandadorApplication Is Nothing) Then
            Return
        End If
        mModificato = modificato

        Dim isNameOK As Boolean = txtNome.IsValid

        ' A new device needs a name not yet used in the connection. An existing device is checked
        ' only when its name has changed, so keeping its own name does not count as a duplicate.
        If mNuova Then
            isNameOK = isNameOK AndAlso Not (mConnessione.IsPresent(txtNome.Text))
        ElseIf Not (mDispositivo Is Nothing) Then

            If (txtNome.Text <> mDispositivo.Name) Then

                isNameOK = isNameOK AndAlso Not (mConnessione.IsPresent(txtNome.Text))
            End If
        End If

        mIsOK = isNameOK

        If Not mDispositivo Is Nothing Then
            ' The navigation buttons are updated only when an existing device is being shown.
            NavigationBar.UpdateNavButtons(elementIndex, elementsCount, isNameOK, modificato)
        End If

        Dim isIec1170 As Boolean = (cmbProtocol.SelectedIndex = ProtocolType.IEC)

        ' Readout needs saved changes, a stopped driver, a real (non-simulated) connection, the
        ' IEC protocol and a meter type other than combo index 1.
        btnReadout.Enabled = isNameOK _
                             AndAlso Not modificato _
                             AndAlso Not mLandadorApplication.DriverAvviato _
                             AndAlso Not mConnessione.IsSimulation _
                             AndAlso isIec1170 _
                             AndAlso Not (cmbMeterType.SelectedIndex = 1)

        btnLeggiListaOggetti.Enabled = isNameOK _
                                       AndAlso Not modificato _
                                       AndAlso Not mLandadorApplication.DriverAvviato _
                                       AndAlso Not mConnessione.IsSimulation _
                                       AndAlso Not isIec1170

        ' Showing the object list does not talk to the meter, so simulation does not turn this
        ' button off, unlike reading the list.
        btnShowListaOggetti.Enabled = isNameOK _
                                       AndAlso Not modificato _
                                       AndAlso Not mLandadorApplication.DriverAvviato _
                                       AndAlso Not isIec1170

        btnLeggiSapAssignment.Enabled = btnLeggiListaOggetti.Enabled

        btnGenericProfileDLMS.Enabled = isNameOK _
                                        AndAlso Not modificato _
                                        AndAlso Not mConnessione.IsSimulation _
                                        AndAlso Not isIec1170
        gbDLMS.Enabled = Not isIec1170 AndAlso Not mLandadorApplication.DriverAvviato
        ' The IEC settings stay editable under DLMS when the session starts in IEC mode; both
        ' groups lock while the driver is running.
        gbIEC.Enabled = (isIec1170 OrElse chkStartWithIEC.Checked) AndAlso Not mLandadorApplication.DriverAvviato

        btnDownloadProfileIEC.Enabled = Not mModificato _
                                        AndAlso (chkEnableDownloadProfile1.Checked OrElse chkEnableDownloadProfile2.Checked)

        ' A profile row set to "none" cannot be enabled, and its check is cleared. That may raise
        ' the row's TextChanged event and run modifica again.
        For i As Integer = 0 To 3
            If mCtlDDP(i).cmbLpDlmsProfile.SelectedIndex = 0 Then
                mCtlDDP(i).chkLpDlmsEnable.Enabled = False
                mCtlDDP(i).chkLpDlmsEnable.Checked = False
            Else
                mCtlDDP(i).chkLpDlmsEnable.Enabled = True
            End If
        Next
        ' DLMS profile download needs saved changes and at least one of the four rows enabled.
        btnDownloadProfileDLMS.Enabled = Not mModificato _
                                        AndAlso (mCtlDDP(0).chkLpDlmsEnable.Checked _
                                                 OrElse mCtlDDP(1).chkLpDlmsEnable.Checked _
                                                 OrElse mCtlDDP(2).chkLpDlmsEnable.Checked _
                                                 OrElse mCtlDDP(3).chkLpDlmsEnable.Checked)
    End Sub


    ''' <summary>
    ''' Compares the exact runtime type, so controls derived from these types are not matched except
    ''' for RegExTextBox2. Its cast to TextBox requires it to derive from TextBox.
    ''' </summary>
    Private Sub selectText(ByVal c As Object)
        If Not c Is Nothing Then
            If _
                (c.GetType Is GetType(TextBox)) _
            OrElse _
                (c.GetType Is GetType(RegExTextBox2)) _
            Then
                CType(c, TextBox).SelectAll()
            ElseIf _
                (c.GetType Is GetType(NumericUpDown)) _
            Then
                With CType(c, NumericUpDown)
                    .Select(0, .Text.Length)
                End With
            End If
        End If

    End Sub

#End Region


#Region "Readonly Properties"


    ''' <summary>
    ''' Ottiene il dispositivo .
    ''' </summary>
    Public ReadOnly Property Dispositivo() As Dispositivo
        Get
            Return mDispositivo
        End Get
    End Property

#End Region

#Region "Scroll"

    Private ReadOnly Property elementsCount() As Integer
        Get
            Return mConnessione.Dispositivi.Count
        End Get
    End Property

    ''' <summary>
    ''' The position of the device in the connection's list, also used as the index of its node in
    ''' the tree.
    ''' </summary>
    Private ReadOnly Property elementIndex() As Integer
        Get
            Return mConnessione.Dispositivi.IndexOf(mDispositivo)
        End Get
    End Property


    ''' <summary>
    ''' PageDown and PageUp move to the next or previous device only while the name is valid, and
    ''' they stop at the ends of the list.
    ''' </summary>
    Private Sub frm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If mIsOK Then

            If (e.KeyCode = Keys.PageDown) Then

                Dim index As Integer = mConnessione.Dispositivi.IndexOf(mDispositivo)
                If index < mConnessione.Dispositivi.Count - 1 Then
                    doScroll(index + 1)
                End If

            ElseIf (e.KeyCode = Keys.PageUp) Then
                Dim index As Integer = mConnessione.Dispositivi.IndexOf(mDispositivo)
                If index > 0 Then
                    doScroll(index - 1)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves pending edits with applica before switching so they are not lost. The tree node and
    ''' the device are both taken by the same index, so the node order must match Dispositivi.
    ''' </summary>
    Private Sub doScroll(ByVal index As Integer)

        If mModificato Then
            applica()
        End If

        mNodoDispositivo = mNodoConnessione.Nodes.Item(index)
        mLandadorApplication.FormMain.TV.SelectedNode = mNodoDispositivo
        mDispositivo = mConnessione.Dispositivi(index)
        toForm(mDispositivo)

    End Sub


    ''' <summary>
    ''' Next and Previous are worked out from the current device's index, and Last is Count - 1.
    ''' </summary>
    Private Sub performScroll(ByVal type As NavigationBar.PerformScrollType)
        Select Case type
            Case NavigationBar.PerformScrollType.First
                doScroll(0)

            Case NavigationBar.PerformScrollType.Next
                doScroll(elementIndex + 1)

            Case NavigationBar.PerformScrollType.Previous
                doScroll(elementIndex - 1)

            Case NavigationBar.PerformScrollType.Last
                doScroll(elementsCount - 1)


        End Select

    End Sub

#End Region


#Region "Readout"

    ''' <summary>
    ''' Each action button stores the task in mTask and closes with OK; the caller reads Task to
    ''' find out what to run.
    ''' </summary>
    Private Sub btnReadout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadout.Click
        mTask = DeviceTask.Readout
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' While the driver is running, the device is only flagged for profile download and the form
    ''' stays open; otherwise the form closes with the IEC profile task.
    ''' </summary>
    Private Sub btnDownloadProfileIEC_Click(sender As Object, e As EventArgs) Handles btnDownloadProfileIEC.Click
        If (mLandadorApplication.DriverAvviato) Then
            mDispositivo.IsProfileToDownload = True

        Else
            mTask = DeviceTask.LoadProfileIec
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnLeggiListaOggetti_Click(sender As Object, e As EventArgs) Handles btnLeggiListaOggetti.Click
        mTask = DeviceTask.LeggiListaOggetti
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnShowListaOggetti_Click(sender As Object, e As EventArgs) Handles btnShowListaOggetti.Click
        mTask = DeviceTask.ShowListaOggetti
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' The SAP assignment list is emptied before closing, so the read that follows starts from an
    ''' empty list.
    ''' </summary>
    Private Sub btnLeggiSapAssignment_Click(sender As Object, e As EventArgs) Handles btnLeggiSapAssignment.Click
        mDispositivo.SapAssignmentList.Clear()
        mTask = DeviceTask.LeggiSapAssignment
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Public ReadOnly Property Task() As DeviceTask
        Get
            Return mTask
        End Get
    End Property

    ''' <summary>
    ''' Returns the readout chosen in cmbReadout, with the selected item converted implicitly to
    ''' Integer.
    ''' </summary>
    Public ReadOnly Property ReadoutNumber() As Integer
        Get
            Return cmbReadout.SelectedItem
        End Get
    End Property

#End Region


    ''' <summary>
    ''' The dialog gets the current referencing index, mConformance and the device. The form is
    ''' marked modified only if the dialog reports a change.
    ''' </summary>
    Private Sub btnConformance_Click(sender As Object, e As EventArgs) Handles btnOpzioniDLMS.Click
        Dim conformance As New frmOpzioniDlms(mLandadorApplication, cmbReferencing.SelectedIndex, mConformance, mDispositivo)
        conformance.ShowDialog(Me)
        If conformance.Modificato Then
            modifica(True)
        End If

    End Sub

    ''' <summary>
    ''' Mode A fixes start at 300 off, readout on and wait readout off, and locks those three;
    ''' unchecking it unlocks them. The IEC serial control is told about Mode A too.
    ''' </summary>
    Private Sub chkModeA_CheckedChanged(sender As Object, e As EventArgs) Handles chkModeA.CheckedChanged
        If (chkModeA.Checked) Then
            ' Parametri fissi di modeA
            chkStartAt300.Checked = False
            chkReadout.Checked = True
            chkWaitReadout.Checked = False
        End If
        chkReadout.Enabled = Not chkModeA.Checked
        chkWaitReadout.Enabled = Not chkModeA.Checked
        chkStartAt300.Enabled = Not chkModeA.Checked
        ctlSerialParametersIEC.ModeA = chkModeA.Checked
        modifica(True)
    End Sub

    Private Sub btnDataFormat_Click(sender As Object, e As EventArgs) Handles btnOpzioniIEC.Click
        Dim dataFormat As New frmOpzioniIEC(mLandadorApplication, mDispositivo)
        dataFormat.ShowDialog(Me)
        If dataFormat.Modificato Then
            modifica(True)
        End If
    End Sub


    Private Sub btnGenericProfileDLMS_Click(sender As Object, e As EventArgs) Handles btnGenericProfileDLMS.Click
        mTask = DeviceTask.GenericProfileDlms
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub


    ''' <summary>
    ''' Loads a DLMS message from a file and uses it as chosen in frmImport. Choice 0 adds readout
    ''' variables and refreshes the main grids. Choice 1 resets the IEC variables and decodes the
    ''' readout values. Choices 2 and 3 save it as an IEC profile and differ only in the fixed date
    ''' they pass.
    ''' </summary>
    Private Sub btnTestDebug_Click(sender As Object, e As EventArgs) Handles btnTestDebug.Click
        Dim f As New frmImport
        If f.ShowDialog() = DialogResult.OK Then
            Dim ret As Integer = f.SelectedIndex
            Dim dlmsMessage As DlmsMessage = Connessione.GetDlmsMessageFromFile(mDispositivo)
            If dlmsMessage IsNot Nothing Then
                dlmsMessage.CleanAddresses()
                If dlmsMessage IsNot Nothing Then
                    Select Case ret
                        Case 0
                            mDispositivo.AddReadoutVariables(dlmsMessage.DataSets)
                            mLandadorApplication.Modificato = True
                            mLandadorApplication.FormMain.AggiornaGrids()

                        Case 1
                            mConnessione.initVariabiliIEC(Dispositivo)
                            mConnessione.DecodificaValoriReadout(Dispositivo, dlmsMessage)
                        Case 2
                            mDispositivo.SaveReadedIecProfile(dlmsMessage, #5/4/2022#)
                        Case 3
                            mDispositivo.SaveReadedIecProfile(dlmsMessage, #5/5/2022#)
                    End Select


                End If
            End If
        End If

    End Sub

End Class
End Namespace
