' Edits one variable of a device in a dialog that either creates a new variable or edits an
' existing one, and can page through the device's variable list. toFrm fills the controls from the
' current variable, cancella fills defaults, getNewVar reads the controls back into a fresh
' instance, and applica puts that instance into the device's Variabili list. Every control change
' goes through modifica, which sets the shared mModificato and mIsOK flags and refreshes the
' navigation bar. doScroll, reached from the bar, PageUp/PageDown or duplication, applies pending
' edits before loading another entry. The device protocol (IEC or DLMS) decides which panel is
' shown and which fields are read and written.
Imports Landador.Controlli
Imports Landador.RegularExpressions
Imports Landador.Risorse
Imports Landador.Driver
Imports System.ComponentModel

Namespace Finestre
''' <summary>
''' Passing Nothing as the variable puts the form in creation mode; otherwise the given instance is
''' shown and later replaced in the device list on apply.
''' </summary>
Friend Class frmVariabili
      Inherits System.Windows.Forms.Form

#Region " Campi "

      Private mLandadorApplication As LandadorApplication
      ''' <summary>
      ''' Owner of the Variabili list that applica, btnDuplica_Click and navigation read and change;
      ''' taken from the node in the constructor.
      ''' </summary>
      Private mDispositivo As Landador.Driver.Dispositivo
      ''' <summary>
      ''' Current variable; stays Nothing in creation mode until the first apply, and is swapped for
      ''' a new instance on each apply while the driver is stopped.
      ''' </summary>
      Private mVariabile As Landador.Driver.Variabile
      Private mNodoDispositivo As NodoDispositivo
      ''' <summary>
      ''' True until the first apply adds the variable; after that applies replace the list entry
      ''' instead of adding another.
      ''' </summary>
      Private mNuova As Boolean
      ''' <summary>
      ''' Set right after InitializeComponent so the guarded change handlers ignore events raised
      ''' while the designer code runs.
      ''' </summary>
      Private mInitOK As Boolean
      Private mArea As Integer = 0
      Private ValAmmessi As String = TestiCommon.ValoriAmmessi
      Private mModificato As Boolean ' per evitare la modifica indesiderata quando si carica la form ( --> eventi TextChanged )
      ''' <summary>
      ''' Result of the last modifica validation; gates OK, PageUp/PageDown and every doScroll
      ''' switch.
      ''' </summary>
      Private mIsOK As Boolean

      ''' <summary>
      ''' Shows the validation message next to each RegExTextBox2 that fails, from controlChanged.
      ''' </summary>
      Private mEP As New ErrorProvider

      ' Usato per scroll
      Private mControlloPrec As Control
      ''' <summary>
      ''' Attributes of the selected class ID only; rebuilt by cmbClassID_changed and used as the
      ''' data source of cmbAttributeID.
      ''' </summary>
      Private mAttributes As New ConstDS.AttributesValueDataTable

#End Region

#Region " Proprieta' "

      ''' <summary>
      ''' Variabile in costruzione
      ''' </summary>
      Public ReadOnly Property Variabile() As Driver.Variabile
            Get
                  ' In creation mode this is Nothing until the first apply, then the instance that
                  ' was added to the device.
                  Return mVariabile
            End Get
      End Property

#End Region

#Region " Form Initialization "

      ''' <summary>
      ''' Costruttore
      ''' </summary>
      ''' <param name="disp">Device selezionato</param>
      Public Sub New(ByVal ma As LandadorApplication, ByVal disp As NodoDispositivo, ByVal [var] As Driver.Variabile)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()
            mInitOK = True

            ' Add any initialization after the InitializeComponent() call.
            mLandadorApplication = ma
            mNodoDispositivo = disp
            ' disp is dereferenced here, so it must not be Nothing.
            mDispositivo = mNodoDispositivo.Dispositivo
            mVariabile = [var]
            ' A missing variable is what selects creation mode.
            mNuova = ([var] Is Nothing)
            ' Reuses the position saved by the last instance that was closed.
            posizionaFinestra()
      End Sub

      Public Sub New(ByVal ma As LandadorApplication, ByVal disp As NodoDispositivo)
            ' Creation-mode overload.
            Me.New(ma, disp, Nothing)
      End Sub

#End Region

#Region " Events Handlers "

      Private Sub txtLogicalNameDec_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLogicalNameDec5.ValueChanged, txtLogicalNameDec4.ValueChanged, txtLogicalNameDec3.ValueChanged, _
        txtLogicalNameDec2.ValueChanged, txtLogicalNameDec1.ValueChanged, txtLogicalNameDec0.ValueChanged
            Dim txtDec As NumericUpDownEx = CType(sender, NumericUpDownEx)
            ' The paired control is found by name, e.g. txtLogicalNameDec3 maps to
            ' txtLogicalNameHex3 inside gbLogicalName, so the names must keep this pattern.
            Dim txtHex As NumericUpDownEx = DirectCast(gbLogicalName.Controls(txtDec.Name.Replace("Dec", "Hex")), NumericUpDownEx)
            ' Writing the partner raises its own ValueChanged; the equality check makes that
            ' second handler stop instead of writing back again.
            If txtDec.Value <> txtHex.Value Then
                  txtHex.Value = txtDec.Value
            End If

            ' Any byte change marks the form dirty and revalidates.
            modifica(True)
      End Sub

      Private Sub txtLogicalNameHex_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLogicalNameHex5.ValueChanged, txtLogicalNameHex4.ValueChanged, txtLogicalNameHex3.ValueChanged, _
        txtLogicalNameHex2.ValueChanged, txtLogicalNameHex1.ValueChanged, txtLogicalNameHex0.ValueChanged
            Dim txtHex As NumericUpDownEx = CType(sender, NumericUpDownEx)
            ' Reverse lookup, e.g. txtLogicalNameHex0 maps to txtLogicalNameDec0; getNewVar reads
            ' only the Dec side, so the Hex side has to keep it current.
            Dim txtDec As NumericUpDownEx = DirectCast(gbLogicalName.Controls(txtHex.Name.Replace("Hex", "Dec")), NumericUpDownEx)
            If txtDec.Value <> txtHex.Value Then
                  txtDec.Value = txtHex.Value
            End If

            modifica(True)
      End Sub

      Private Sub txtShortNameDec_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtShortNameDec.ValueChanged
            Dim txtDec As NumericUpDownEx = CType(sender, NumericUpDownEx)
            ' Same Dec/Hex pairing for the single short-name value inside gbShortName.
            Dim txtHex As NumericUpDownEx = DirectCast(gbShortName.Controls(txtDec.Name.Replace("Dec", "Hex")), NumericUpDownEx)
            If txtDec.Value <> txtHex.Value Then
                  txtHex.Value = txtDec.Value
            End If

            modifica(True)
      End Sub

      Private Sub txtShortNameHex_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtShortNameHex.ValueChanged
            Dim txtHex As NumericUpDownEx = CType(sender, NumericUpDownEx)
            Dim txtDec As NumericUpDownEx = DirectCast(gbShortName.Controls(txtHex.Name.Replace("Hex", "Dec")), NumericUpDownEx)
            If txtDec.Value <> txtHex.Value Then
                  txtDec.Value = txtHex.Value
            End If

            modifica(True)
      End Sub

      ''' <summary>
      ''' Shared, so the last closed position carries over to the next instance in the process; -1
      ''' means no instance has been closed yet.
      ''' </summary>
      Private Shared mLeft As Integer = -1
      Private Shared mTop As Integer = -1

      Private Sub posizionaFinestra()
            ' Once a position has been saved, the form is placed there manually instead of using
            ' the designer start position.
            If mLeft <> -1 OrElse mTop <> -1 Then
                  Me.StartPosition = FormStartPosition.Manual
                  Me.Left = mLeft
                  Me.Top = mTop
            End If
      End Sub

      Private Sub NavigationBar_ButtonHelpClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonHelpClick
            ' Tag must hold the help topic identifier.
            mLandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString(), Nothing)
      End Sub

      Private Sub NavigationBar_ButtonOkClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonOkClick
            ' Changes are applied only if something changed and validation passed; otherwise the
            ' form closes without applying.
            If mModificato AndAlso mIsOK Then
                  applica()
            End If

            Me.Close()
      End Sub

      Private Sub NavigationBar_ButtonApplyClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonApplyClick
            ' No validity check happens here; applica trusts the current control values.
            applica()
      End Sub

      Private Sub applica()
            ' While the driver is running, only the fields that stay enabled in frm_Load are
            ' written, and the existing instance is changed in place.
            If mLandadorApplication.DriverAvviato Then
                  applicaDriverAvviato()
            Else
                  ' A fresh instance is built from the controls rather than mutating the current
                  ' one.
                  Dim var As Driver.Variabile = getNewVar()
                  If mNuova Then
                        mVariabile = var
                        ' First apply of a new variable appends it; clearing mNuova makes later
                        ' applies take the replace branch.
                        mDispositivo.Variabili.Add(mVariabile)
                        mNuova = False
                  Else
                        Dim old As String = mVariabile.Name
                        ' The index is taken before Remove so the replacement keeps its position,
                        ' e.g. an entry at index 2 of 5 is removed and the new instance inserted
                        ' at 2, keeping navigation order.
                        Dim index As Integer = mDispositivo.Variabili.IndexOf(mVariabile)
                        mDispositivo.Variabili.Remove(mVariabile)
                        mVariabile = var

                        mDispositivo.Variabili.Insert(index, mVariabile)
                  End If
            End If

            ' Clears the dirty flag and refreshes the navigation buttons now that the list holds
            ' the edits.
            modifica(False)
            ' Marks the application as changed, notifies the device and refreshes the main grids
            ' so they show the new values.
            mLandadorApplication.Modificato = True
            mDispositivo.OnVarChanged()
            mLandadorApplication.FormMain.AggiornaGrids()
      End Sub

      Private Sub init()
            ' Lets the navigation bar's first/previous/next/last actions drive this form through
            ' performScroll.
            NavigationBar.PerformScroll = AddressOf performScroll

      End Sub

      ''' <summary>
      ''' Effettuo rendering della finestra
      ''' </summary>
      Private Sub rendering()
            ' Needs Owner to be set; a non-default owner background is copied to this form.
            If Owner.BackColor <> SystemColors.Control Then
                  Me.BackColor = Owner.BackColor
            End If
      End Sub

      Private Sub frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
            Me.Icon = Landador.AssemblyVersion.Icon
            init()
            rendering()

            ' Only the panel for the device protocol stays visible, and the form shrinks by the
            ' height of the hidden one.
            If mDispositivo.IsProtocolIEC Then
                  pnlDLMS.Visible = False
                  Me.Height -= pnlDLMS.Height
            Else
                  pnlIEC.Visible = False
                  Me.Height -= pnlIEC.Height
                  lblSecondoValoreIec.Visible = False
                  chkSecondoValoreIec.Visible = False
                  ' For DLMS devices using logical-name referencing, the short name cannot be
                  ' edited.
                  If mDispositivo.IsReferencingLN Then
                        gbShortName.Enabled = False
                  End If
            End If

            With mLandadorApplication.Config
                  ' Combos are bound before cancella or toFrm assign SelectedValue, so those
                  ' assignments find matching items.
                  Utils.ControlUtils.SetDataSourceCombo(cmbClassID, .ManagedClassID)
                  Utils.ControlUtils.SetDataSourceCombo(cmbDlmsTipoDati, .DlmsDataType)
                  Utils.ControlUtils.SetDataSourceCombo(cmbTipoDati, .VarDataType)
                  Utils.ControlUtils.SetDataSourceCombo(cmbVarDataType, .VarDataType)
            End With

            ' With the driver running, all structural fields are locked; only active state and
            ' description remain editable, matching applicaDriverAvviato.
            If mLandadorApplication.DriverAvviato Then
                  txtNome.Enabled = False
                  txtIndirizzo.Enabled = False
                  txtLength.Enabled = False
                  cmbDlmsTipoDati.Enabled = False
                  btnDuplica.Enabled = False
                  gbLogicalName.Enabled = False
                  gbShortName.Enabled = False
                  cmbClassID.Enabled = False
                  cmbAttributeID.Enabled = False
                  cmbVarDataType.Enabled = False
                  cmbDlmsTipoDati.Enabled = False
                  cmbTipoDati.Enabled = False
                  chkHasTimestamp.Enabled = False
                  tpScaling.Enabled = False
            End If

            Dim str As String
            ' Rispetta l'impostazione della culture ( opercolo o punto )
            If System.Globalization.CultureInfo.CurrentUICulture.IsNeutralCulture Then
                  str = (-1.7798941929329858E+308).ToString
            Else
                  str = (-1.7798941929329858E+308).ToString(System.Globalization.CultureInfo.CurrentUICulture)
            End If
            ' The scaled range bounds are set once here; setScaledProperty sets only the raw range
            ' bounds.
            txtScaledHigh.MinValue = str
            txtScaledLow.MinValue = str
            If System.Globalization.CultureInfo.CurrentUICulture.IsNeutralCulture Then
                  str = (1.7798941929329858E+308).ToString
            Else
                  str = (1.7798941929329858E+308).ToString(System.Globalization.CultureInfo.CurrentUICulture)
            End If
            txtScaledHigh.MaxValue = str
            txtScaledLow.MaxValue = str

            Me.ActiveControl = txtNome
            ' New variables get defaults; existing ones are loaded from mVariabile.
            If mNuova Then
                  cancella()
            Else
                  toFrm()
            End If
      End Sub

      ''' <summary>
      ''' One handler serves the IEC data type combo and the DLMS variable data type combo.
      ''' </summary>
      Private Sub cmbVarDataType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVarDataType.SelectedIndexChanged, cmbTipoDati.SelectedIndexChanged
            Dim cmb As ComboBox = CType(sender, ComboBox)

            If Not (cmb.SelectedValue Is Nothing) Then
                  Dim pdt As ProtocolDataType = CType(cmb.SelectedValue, ProtocolDataType)
                  ' Data type codes of 200 and above show the length field; lower codes hide it.
                  txtLength.Visible = CInt(pdt) >= 200
                  lblLength.Visible = txtLength.Visible
                  lblDataType.Text = cmb.Text
                  ' Enables or disables scaling for the chosen type before revalidating.
                  setScaledProperty(pdt)
                  modifica(True)
            End If
      End Sub

        ''' <summary>
        ''' Clamps into the control's range instead of letting the assignment fail, e.g. value 300
        ''' with Maximum 255 sets 255.
        ''' </summary>
        Private Sub setUpDownValue(ByVal ud As NumericUpDown, ByVal value As Integer)
            Dim v As Decimal
            v = value
            If value < ud.Minimum Then
                v = ud.Minimum
            End If
            If value > ud.Maximum Then
                v = ud.Maximum
            End If
            ud.Value = v
        End Sub

#Region " Funzioni usate por il testo di default per i vari Controls"

      Private Sub textbox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNome.Enter, txtDescrizione.Enter, txtIndirizzo.Enter
            ' Selects the whole text on entry so typing replaces it.
            selectText(sender)
      End Sub

#End Region

      Private Sub frm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
            ' Salvo la posizione della finestra
            mLeft = Me.Left
            mTop = Me.Top
      End Sub

      ''' <summary>
      ''' Inizializza la finestra per la creazione di una nuova variabile
      ''' </summary>
      Private Sub cancella()
            txtNome.Text = String.Empty
            txtDescrizione.Text = String.Empty
            ' New variables start active, without timestamp.
            chkAttivo.Checked = True
            chkHasTimestamp.Checked = False
            If mDispositivo.IsProtocolIEC Then
                  txtIndirizzo.Text = String.Empty
                  cmbTipoDati.SelectedValue = ProtocolDataType.VisibleString
                ' IEC defaults: empty address, VisibleString type and length 1.
                txtLength.SetValue(1)
            Else
                  ' Dlms
                  cmbDlmsTipoDati.SelectedValue = ProtocolDataType.VisibleString
                  cmbVarDataType.SelectedValue = ProtocolDataType.VisibleString
                  ' DLMS defaults: Data class with attribute 2; the class is set first because its
                  ' change handler rebinds the attribute list.
                  cmbClassID.SelectedValue = CosemIC.ClassID.Data
                  cmbAttributeID.SelectedValue = 2
            End If

            ' Scaling starts off with both ranges 0 to 1000, so high and low differ and modifica
            ' accepts them when scaling is turned on.
            chkScalingEnabled.Checked = False
            txtRowHigh.Text = "1000"
            txtRowLow.Text = "0"
            txtScaledHigh.Text = "1000"
            txtScaledLow.Text = "0"
      End Sub

      ''' <summary>
      ''' Applica le modifiche se il driver risulta gia' avviato
      ''' </summary>
      Private Sub applicaDriverAvviato()
            ' Only these two properties are changed, on the existing instance.
            With mVariabile
                  .Attivo = chkAttivo.Checked
                  .Description = txtDescrizione.Text
            End With
      End Sub

      Private Function getNewVar() As Driver.Variabile
            Dim var As New Driver.Variabile

            With var
                  .Name = txtNome.Text
                  .Attivo = chkAttivo.Checked
                  .HasTimestamp = chkHasTimestamp.Checked
                  .SecondoValoreIec = chkSecondoValoreIec.Checked
                  ' A newly built variable is never marked subscribed.
                  .Subscribed = False
                  .Description = txtDescrizione.Text
                  ' Only the fields of the device's protocol are copied; the others keep the new
                  ' instance's defaults.
                  If mDispositivo.IsProtocolIEC Then
                        .Indirizzo = txtIndirizzo.Text
                        .TipoDati = cmbTipoDati.SelectedValue
                    .Length = txtLength.IntegerValue
                  Else
                      ' The logical name is first set from a fixed string so Value yields an array
                      ' with at least six entries, which is then overwritten from the decimal
                      ' controls and written back.
                      .Element.LogicalName.ValueString = "000000000000"
                      Dim l As Byte() = .Element.LogicalName.Value
                      l(0) = CByte(txtLogicalNameDec0.Value)
                      l(1) = CByte(txtLogicalNameDec1.Value)
                      l(2) = CByte(txtLogicalNameDec2.Value)
                      l(3) = CByte(txtLogicalNameDec3.Value)
                      l(4) = CByte(txtLogicalNameDec4.Value)
                      l(5) = CByte(txtLogicalNameDec5.Value)
                      .Element.LogicalName.Value = l
                      ' Taken from the decimal control; the hex control mirrors it.
                      .Element.BaseName = CUInt(txtShortNameDec.Value)
                      .Element.ClassID = cmbClassID.SelectedValue
                      .Element.AttributeID = cmbAttributeID.SelectedValue
                      .Element.InternalDataType = CType(cmbDlmsTipoDati.SelectedValue, Cosem.Data.DataType)
                      .TipoDati = cmbVarDataType.SelectedValue
                  End If
            End With

            With var.Scaling
                  .Enabled = chkScalingEnabled.Checked
                  ' Limits are parsed only when scaling is on; Double.Parse uses the current
                  ' culture, matching how toFrm formats them.
                  If .Enabled Then
                        .RowHigh = Double.Parse(txtRowHigh.Text)
                        .RowLow = Double.Parse(txtRowLow.Text)
                        .ScaledHigh = Double.Parse(txtScaledHigh.Text)
                        .ScaledLow = Double.Parse(txtScaledLow.Text)
                  End If
            End With

            Return var
      End Function

      Private Sub toFrm()
            With mVariabile
                  txtNome.Text = .Name
                  chkAttivo.Checked = .Attivo
                  chkHasTimestamp.Checked = .HasTimestamp
                  chkSecondoValoreIec.Checked = .SecondoValoreIec
                  txtDescrizione.Text = .Description
                  ' Only the active protocol's fields are shown, mirroring getNewVar.
                  If mDispositivo.IsProtocolIEC Then
                        txtIndirizzo.Text = .Indirizzo
                        cmbTipoDati.SelectedValue = .TipoDati
                    txtLength.SetValue(.Length)
                Else
                      ' Dlms
                      txtLogicalNameDec0.Value = .Element.LogicalName.Value(0)
                      ' Each Dec assignment also updates its Hex partner through the ValueChanged
                      ' handlers.
                      txtLogicalNameDec1.Value = .Element.LogicalName.Value(1)
                      txtLogicalNameDec2.Value = .Element.LogicalName.Value(2)
                      txtLogicalNameDec3.Value = .Element.LogicalName.Value(3)
                      txtLogicalNameDec4.Value = .Element.LogicalName.Value(4)
                      txtLogicalNameDec5.Value = .Element.LogicalName.Value(5)
                    ' The base name is clamped to the control's range.
                    setUpDownValue(Me.txtShortNameDec, .Element.BaseName)
                    ' The class is set before the attribute because changing the class rebinds the
                    ' attribute list.
                    cmbClassID.SelectedValue = .Element.ClassID
                    cmbAttributeID.SelectedValue = .Element.AttributeID
                    cmbDlmsTipoDati.SelectedValue = .Element.InternalDataType
                    cmbVarDataType.SelectedValue = .TipoDati
                  End If
            End With

            With mVariabile.Scaling
                  chkScalingEnabled.Checked = .Enabled
                  txtRowHigh.Text = .RowHigh.ToString
                  txtRowLow.Text = .RowLow.ToString
                  txtScaledHigh.Text = .ScaledHigh.ToString
                  txtScaledLow.Text = .ScaledLow.ToString
            End With

            ' Filling the controls raised change events that marked the form dirty; this resets
            ' the flag, since the loaded values match the variable.
            modifica(False)
            ' Selects the text of the focused control so the user can overwrite it.
            selectText(Me.ActiveControl)
      End Sub

      Private Sub controlChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNome.TextChanged, txtDescrizione.TextChanged, txtIndirizzo.TextChanged, txtLength.TextChanged, _
        cmbDlmsTipoDati.SelectedIndexChanged, _
        txtScaledLow.TextChanged, txtScaledHigh.TextChanged, txtRowLow.TextChanged, txtRowHigh.TextChanged, _
        chkAttivo.CheckedChanged, chkScalingEnabled.CheckedChanged, chkHasTimestamp.CheckedChanged, cmbAttributeID.SelectedIndexChanged

            ' check che l'init sia effettuato
            If mInitOK Then
                  ' Gestione Errori
                  Dim txt As RegExTextBox2 = TryCast(sender, RegExTextBox2)
                  ' Only RegExTextBox2 senders get an error marker; other controls just
                  ' revalidate.
                  If Not txt Is Nothing Then
                        If txt.IsValid Then
                              mEP.SetError(txt, String.Empty)
                        Else
                              mEP.SetError(txt, txt.GetErrorMessage())
                        End If
                  End If

                  modifica(True)
            End If
      End Sub

        Private Sub chkSecondoValoreIec_CheckedChanged(sender As Object, e As EventArgs) Handles chkSecondoValoreIec.CheckedChanged
            ' check che l'init sia effettuato
            If mInitOK Then
                ' A second IEC value excludes a timestamp: the box is cleared and locked.
                If chkSecondoValoreIec.Checked Then
                    chkHasTimestamp.Checked = False
                    chkHasTimestamp.Enabled = False
                Else
                    ' Unlocked again only while the driver is stopped, as frm_Load would leave it.
                    chkHasTimestamp.Enabled = Not mLandadorApplication.DriverAvviato
                End If

                modifica(True)
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the attribute choices for the selected class from the configuration, keeping
        ''' only rows flagged IsVar, then rebinds cmbAttributeID, which resets its selection.
        ''' </summary>
        Private Sub cmbClassID_changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClassID.SelectedIndexChanged
            mAttributes.Clear()

            Dim classID As Integer = cmbClassID.SelectedValue
            For Each attibRow As Risorse.ConstDS.AttributesValueRow In mLandadorApplication.Config.AttributesValue
                If attibRow.IsVar AndAlso attibRow.ClassID = classID Then
                    mAttributes.AddAttributesValueRow(attibRow.ClassID, attibRow.AttributeID, attibRow.Desc, True)
                End If
            Next

            With cmbAttributeID
                .ValueMember = "AttributeID"
                .DisplayMember = "Desc"
                .DataSource = mAttributes
            End With
            modifica(True)
      End Sub

      ''' <summary>
      ''' Rende non modificabili alcuni campi dipendentemente dalla variabile padre
      ''' </summary>
      Private Sub modifica(ByVal [modificato] As Boolean)
            ' Records the dirty state the caller passes.
            mModificato = [modificato]

            Dim b As Boolean
            ' Valid when the name is valid and, if scaling is on, all four limits are valid and
            ' each high differs from its low as text, e.g. scaled high "10" with scaled low "10"
            ' fails.
            b = (txtNome.IsValid AndAlso _
               (Not chkScalingEnabled.Checked OrElse ( _
               txtScaledHigh.IsValid AndAlso _
               txtScaledLow.IsValid AndAlso _
               txtRowHigh.IsValid AndAlso _
               txtRowLow.IsValid AndAlso _
               (txtScaledHigh.Text <> txtScaledLow.Text) AndAlso _
               (txtRowHigh.Text <> txtRowLow.Text))))
            ' A new variable's name must not exist on the device; an existing one is checked only
            ' when renamed, so keeping its own name is not a duplicate.
            If mNuova Then
                  b = b AndAlso Not mDispositivo.IsPresent(txtNome.Text)
            Else
                  If txtNome.Text <> mVariabile.Name Then
                        b = b AndAlso Not mDispositivo.IsPresent(txtNome.Text)
                  End If
            End If

            mIsOK = b
            ' The bar receives the position (elementIndex, -1 when the variable is not in the
            ' list), count, validity and dirty state.
            NavigationBar.UpdateNavButtons(elementIndex, elementsCount, b, [modificato])
            ' Duplicating needs a valid, saved, already-listed variable and a stopped driver.
            btnDuplica.Enabled = (b AndAlso Not [modificato] AndAlso Not mLandadorApplication.DriverAvviato AndAlso Not mNuova)

            ' On A1700 devices these fields are locked again after every call, overriding anything
            ' enabled earlier, e.g. by chkSecondoValoreIec_CheckedChanged.
            If mDispositivo.IsA1700 Then
                  txtNome.Enabled = False
                  chkHasTimestamp.Enabled = False
                  txtIndirizzo.Enabled = False
                  cmbTipoDati.Enabled = False
                  btnDuplica.Enabled = False
            End If
      End Sub

      Private Sub selectText(ByVal c As Object)
            If Not (c Is Nothing) Then
                  ' Exact type comparison: only plain TextBox, RegExTextBox2 and plain
                  ' NumericUpDown are matched, not other subclasses.
                  If (c.GetType() Is GetType(TextBox)) OrElse (c.GetType() Is GetType(RegExTextBox2)) Then
                        CType(c, TextBox).SelectAll()
                  ElseIf c.GetType() Is GetType(NumericUpDown) Then
                        Dim ud As NumericUpDown = CType(c, NumericUpDown)
                        ud.Select(0, ud.Text.Length)
                  End If
            End If
      End Sub


      Private Sub btnDuplica_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDuplica.Click
            ' Duplica ( create a deep copy of the variable )
            Dim var As Driver.Variabile = mVariabile.DeepClone()
            var.Name = mDispositivo.GetUniqueVarName(var.Name)

            ' Modifico l'indirizzo per evitare errori nel caso di test condizionato
            var.Indirizzo = var.Indirizzo

            ' Aggiungo la variabile al device
            mDispositivo.Variabili.Add(var)
            mVariabile = var

            ' The clone is the last entry, so this reloads the form with it.
            doScroll(mDispositivo.Variabili.Count - 1)

            mDispositivo.OnVarChanged()
            txtNome.Focus()
            ' Duplication changes the list right away, without going through applica.
            mLandadorApplication.Modificato = True
      End Sub

#End Region ' Events Handlers

      Private Sub setScaledProperty(ByVal dt As Driver.ProtocolDataType)
            ' Date/time, boolean and string values cannot be scaled: scaling is switched off and
            ' its fields locked.
            If (dt = ProtocolDataType.TypeDateTime) OrElse (dt = ProtocolDataType.TypeBoolean) OrElse (dt = ProtocolDataType.VisibleString) Then
                  chkScalingEnabled.Checked = False
                  chkScalingEnabled.Enabled = False
                  txtRowHigh.Enabled = False
                  txtRowLow.Enabled = False
                  txtScaledHigh.Enabled = False
                  txtScaledLow.Enabled = False
            Else
                  chkScalingEnabled.Enabled = True
                  txtRowHigh.Enabled = True
                  txtRowLow.Enabled = True
                  txtScaledHigh.Enabled = True
                  txtScaledLow.Enabled = True
                  With txtRowHigh
                        ' The raw range bounds are the Single range, formatted with the invariant
                        ' culture.
                        .MinValue = Single.MinValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
                        .MaxValue = Single.MaxValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
                        txtRowLow.MinValue = .MinValue
                        txtRowLow.MaxValue = .MaxValue
                  End With
            End If
      End Sub

      Private ReadOnly Property elementsCount() As Integer
            Get
                  Return mDispositivo.Variabili.Count
            End Get
      End Property


      Private ReadOnly Property elementIndex() As Integer
            Get
                  ' -1 while a new variable has not been applied yet.
                  Return mDispositivo.Variabili.IndexOf(mVariabile)
            End Get
      End Property

      Private Sub frm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
            ' Paging works only while the form is valid; it stops at the first and last entry.
            If mIsOK Then
                  If e.KeyCode = Keys.PageDown Then
                        Dim idx As Integer = elementIndex
                        If idx < elementsCount - 1 Then
                              doScroll(idx + 1)
                        End If
                  ElseIf e.KeyCode = Keys.PageUp Then
                        Dim idx As Integer = elementIndex
                        If idx > 0 Then
                              doScroll(idx - 1)
                        End If
                  End If
            End If
      End Sub

      Private Sub doScroll(ByVal index As Integer)
            ' Pending valid changes are applied before moving; when the form is invalid, the
            ' current variable stays loaded.
            If mIsOK Then
                  If mModificato Then
                        applica()
                  End If

                  mVariabile = mDispositivo.Variabili(index)
                  toFrm()
            End If

            ' ActiveControl must not be Nothing here. If a button has focus, focus goes back to
            ' mControlloPrec when that is set.
            If Me.ActiveControl.GetType() Is GetType(Button) Then
                  If Not mControlloPrec Is Nothing Then
                        Me.ActiveControl = mControlloPrec
                  End If
            Else
                  Dim p As Control = Me.ActiveControl
                  ' Clearing and restoring the active control makes it enter again, so
                  ' textbox_Enter selects the newly loaded text.
                  Me.ActiveControl = Nothing
                  Me.ActiveControl = p
            End If
      End Sub

      Private Sub performScroll(ByVal type As Controlli.NavigationBar.PerformScrollType)
            ' Index arithmetic is relative to the current entry, e.g. at index 3 Next loads 4 and
            ' Previous loads 2; bounds are not checked here.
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

End Class
End Namespace
