' Shows and edits the DLMS communication options of a device: conformance bits, HDLC framing,
' timing, retries and security keys. On Load, init fills the combos and disables the conformance
' checkboxes that do not apply to the referencing type. toForm then copies mConformance and
' mDispositivo into the controls. Every control change goes through modifica, which sets the dirty
' flag and checks the key lengths before updating the navigation buttons. OK (only when something
' changed) and Apply call fromForm to write the controls back. The mChangePossible flag keeps each
' byte/string text box pair from updating each other endlessly.
Imports Landador.Utils
Imports Landador.Driver.Cosem
Imports Landador.Risorse
Imports Landador.Driver
Imports Landador.Controlli
Imports Landador.Extensions


Namespace Finestre

Friend Class frmOpzioniDlms
    Dim mLandadorApplication As LandadorApplication
    ''' <summary>
    ''' Device whose HDLC, timing and security values toForm reads and fromForm overwrites.
    ''' </summary>
    Dim mDispositivo As Driver.Dispositivo
    Dim mReferencing As ReferencingType
    ''' <summary>
    ''' Conformance whose Bits(i) is paired with mListOfChk(i) by position.
    ''' </summary>
    Dim mConformance As Conformance
    ''' <summary>
    ''' Dirty flag. Only toForm clears it; modifica can only set it, so it stays True after Apply
    ''' and is exposed through Modificato.
    ''' </summary>
    Dim mModificato As Boolean
    ''' <summary>
    ''' Shows the wrong-length message next to a key or system-title box, set and cleared by
    ''' isLenOK.
    ''' </summary>
    Dim mEP As New ErrorProvider()
    ''' <summary>
    ''' Conformance checkboxes in the order ControlUtils.GetControlList returns them. Index i is bit
    ''' i in both toForm and fromForm, so that order must not change.
    ''' </summary>
    Dim mListOfChk As List(Of CheckBox)
    ''' <summary>
    ''' Reentrancy guard for copyValues. It is False only while one box of a pair is being written
    ''' from the other.
    ''' </summary>
    Dim mChangePossible As Boolean = True

    ''' <summary>
    ''' Only stores the arguments. The controls are filled later by form_Load, after the form is
    ''' shown.
    ''' </summary>
    Public Sub New(ByVal ma As LandadorApplication, ByVal referencing As ReferencingType, ByVal conformance As Conformance, ByVal dispositivo As Driver.Dispositivo)
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        Me.InitializeComponent()

        'Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        mLandadorApplication = ma
        mReferencing = referencing
        mDispositivo = dispositivo
        mConformance = conformance
    End Sub

    Private Sub rendering()
        ' Reads Me.Owner, so the form must be shown with an owner. A non-default owner colour is
        ' copied so the dialog matches it.
        If Me.Owner.BackColor <> SystemColors.Control Then
            Me.BackColor = Me.Owner.BackColor
        End If
    End Sub

    Private Sub form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Icon = AssemblyVersion.Icon
        ' init must run before toForm, because toForm indexes mListOfChk and sets SelectedIndex on
        ' combos that init fills.
        init()
        rendering()
        toForm()
    End Sub

    Private Sub init()
        'carico valori combo
        mListOfChk = ControlUtils.GetControlList(Of CheckBox)(Me.gbConformace, Me.chkBit0)

        ' Items "0" to "8", so the selected index equals the retry count: index 3 means 3 retries
        ' in both toForm and fromForm.
        For i As Int32 = 0 To 8
            Me.cmbMaxRetriesOnLRCError.Items.Add(i.ToString())
        Next

        ' Index 0 is Normal and 1 is High; Priority is stored as this index.
        With Me.cmbPriority.Items
            .Add("Normal")
            .Add("High")
        End With

        ' Index 0 is UnConfirmed and 1 is Confirmed; ServiceClass is stored as this index.
        With Me.cmbServiceClass.Items
            .Add("UnConfirmed")
            .Add("Confirmed")
        End With

        Me.txtWindowSizeReceive.AddMinMaxToToolTip(Me.TT, 1, 1000)
        Me.txtWindowSizeTransmit.AddMinMaxToToolTip(Me.TT, 1, 1000)
        ControlUtils.SetDataSourceCombo(Me.cmbSecurity, mLandadorApplication.Config.SecurityDlms)

        ' The HDLC setup version is stored as the combo index, 0 or 1.
        ' cmbSetupVersion_SelectedIndexChanged uses it to choose the tooltip range.
        With Me.cmbSetupVersion.Items
            .Add(0)
            .Add(1)
        End With

        Me.txtMaxInfoFieldLengthReceive.AddMinMaxToToolTip(Me.TT, 32, 255)
        Me.txtMaxInfoFieldLengthTransmit.AddMinMaxToToolTip(Me.TT, 32, 255)

        Me.txtMaxPduSize.AddMinMaxToToolTip(Me.TT, 0, UInt16.MaxValue)

        ' Indices 0, 6 and 7 are disabled for both referencing types.
        mListOfChk(0).Enabled = False
        mListOfChk(6).Enabled = False
        mListOfChk(7).Enabled = False

        ' SN referencing disables indices 8–10, 13, 17 and 19–23. Any other referencing disables
        ' indices 3–5, 15 and 18.
        If mReferencing = ReferencingType.SN Then
            mListOfChk(8).Enabled = False
            mListOfChk(9).Enabled = False
            mListOfChk(10).Enabled = False
            mListOfChk(13).Enabled = False
            mListOfChk(17).Enabled = False
            mListOfChk(19).Enabled = False
            mListOfChk(20).Enabled = False
            mListOfChk(21).Enabled = False
            mListOfChk(22).Enabled = False
            mListOfChk(23).Enabled = False
        Else
            mListOfChk(3).Enabled = False
            mListOfChk(4).Enabled = False
            mListOfChk(5).Enabled = False
            mListOfChk(15).Enabled = False
            mListOfChk(18).Enabled = False


        End If


        ' Disabled checkboxes are drawn struck through so it is clear which bits cannot be set.
        For i As Integer = 0 To mListOfChk.Count - 1
            If Not mListOfChk(i).Enabled Then
                mListOfChk(i).Font = New Font(Font, FontStyle.Strikeout)
            End If
        Next

    End Sub

    Private Sub toForm()

        With mConformance

            ' Disabled checkboxes are skipped and keep their designer state. fromForm writes False
            ' for them anyway.
            For i As Integer = 0 To mListOfChk.Count - 1
                If mListOfChk(i).Enabled Then
                    mListOfChk(i).Checked = .Bits(i)
                End If
            Next

        End With

        ' Each assignment below raises the control's change event, which calls modifica(True) and
        ' marks the form dirty.
        With mDispositivo
            Me.cmbSetupVersion.SelectedIndex = .HdlcSetupVersion
            Me.chkUseFrameSize.Checked = .HdlcUseFrameSize
            Me.txtMaxInfoFieldLengthReceive.Value = .MaxInfoFieldLengthReceive
            Me.txtMaxInfoFieldLengthTransmit.Value = .MaxInfoFieldLengthTransmit
            Me.txtWindowSizeReceive.SetValue(.HdlcWindowSizeReceive)
            Me.txtWindowSizeTransmit.SetValue(.HdlcWindowSizeTransmit)
            Me.txtMaxPduSize.Value = .MaxPduSize
            Me.cmbPriority.SelectedIndex = .Priority
            Me.cmbServiceClass.SelectedIndex = .ServiceClass
            Me.chkUtcTimeZone.Checked = .UtcTimeZone
            Me.chkUsaProtocolVersion.Checked = .UseProtocolVersion

            Me.cmbMaxRetriesOnLRCError.SelectedIndex = .RetryOnLRCError
            Me.txtSleepAfterSetMode.Value = .SleepAfterSetMode
            Me.txtDelayBetweenMessages.Value = .DelayBetweenMessages

            Me.cmbSecurity.SelectedValue = .Security
            Me.txtSystemTitleByte.ByteValue = .SystemTitle.ToArray()
            Me.txtDedicatedKeyByte.ByteValue = .DedicatedKey.ToArray()
            Me.txtBlockCipherKeyByte.ByteValue = .BlockCipherKey.ToArray()
            Me.txtAuthenticationKeyByte.ByteValue = .AuthenticationKey.ToArray()
            Me.txtServerSystemTitleByte.ByteValue = .ServerSystemTitle.ToArray()
            Me.chkUseCustomChallenge.Checked = .UseCustomChallenge
            Me.txtChallengeByte.ByteValue = .Challenge.ToArray()

        End With

        ' Clears the dirty flag that the assignments above set through the change events, so a
        ' freshly loaded form counts as unmodified.
        mModificato = False
        modifica(False)
    End Sub

    Private Sub fromForm()

        With mConformance

            ' Every bit in the list range is written: enabled bits take the checkbox state and
            ' disabled bits are forced to False.
            For i As Integer = 0 To mListOfChk.Count - 1
                If mListOfChk(i).Enabled Then
                    .Bits(i) = mListOfChk(i).Checked
                Else
                    .Bits(i) = False
                End If
            Next

        End With

        With mDispositivo
            ' The combo indices map straight to the stored values, for example Priority High gives
            ' index 1.
            .HdlcSetupVersion = Me.cmbSetupVersion.SelectedIndex
            .HdlcUseFrameSize = Me.chkUseFrameSize.Checked
            .MaxInfoFieldLengthReceive = Me.txtMaxInfoFieldLengthReceive.UShortValue
            .MaxInfoFieldLengthTransmit = Me.txtMaxInfoFieldLengthTransmit.UShortValue
            .HdlcWindowSizeReceive = Me.txtWindowSizeReceive.UIntegerValue
            .HdlcWindowSizeTransmit = Me.txtWindowSizeTransmit.UIntegerValue
            .MaxPduSize = Me.txtMaxPduSize.UShortValue
            .Priority = Me.cmbPriority.SelectedIndex
            .ServiceClass = Me.cmbServiceClass.SelectedIndex
            .UseProtocolVersion = Me.chkUsaProtocolVersion.Checked
            .UtcTimeZone = Me.chkUtcTimeZone.Checked

            .RetryOnLRCError = Me.cmbMaxRetriesOnLRCError.SelectedIndex
            .SleepAfterSetMode = Me.txtSleepAfterSetMode.IntegerValue
            .DelayBetweenMessages = Me.txtDelayBetweenMessages.IntegerValue


            .Security = Me.cmbSecurity.SelectedValue
            ' Each byte list is cleared and then refilled, so afterwards it holds exactly the
            ' bytes in its text box. An empty box leaves the list empty.
            .SystemTitle.Clear()
            .SystemTitle.AddRange(Me.txtSystemTitleByte.ByteValue)
            .DedicatedKey.Clear()
            .DedicatedKey.AddRange(Me.txtDedicatedKeyByte.ByteValue)
            .BlockCipherKey.Clear()
            .BlockCipherKey.AddRange(Me.txtBlockCipherKeyByte.ByteValue)
            .AuthenticationKey.Clear()
            .AuthenticationKey.AddRange(Me.txtAuthenticationKeyByte.ByteValue)
            .ServerSystemTitle.Clear()
            .ServerSystemTitle.AddRange(Me.txtServerSystemTitleByte.ByteValue)
            .UseCustomChallenge = Me.chkUseCustomChallenge.Checked
            .Challenge.Clear()
            .Challenge.AddRange(Me.txtChallengeByte.ByteValue)

        End With

        ' Only refreshes validation and the navigation buttons. mModificato stays True, so
        ' Modificato still reports the applied change.
        modifica(False)
    End Sub

    ''' <summary>
    ''' Shared handler for controls whose only reaction is to mark the form dirty. The byte key
    ''' boxes are also handled by their own handlers below, which keep the paired string box in
    ''' step.
    ''' </summary>
    Private Sub controlChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
    chkBit0.CheckedChanged, _
    chkBit1.CheckedChanged, _
    chkBit2.CheckedChanged, _
    chkBit3.CheckedChanged, _
    chkBit4.CheckedChanged, _
    chkBit5.CheckedChanged, _
    chkBit6.CheckedChanged, _
    chkBit7.CheckedChanged, _
    chkBit8.CheckedChanged, _
    chkBit9.CheckedChanged, _
    chkBit10.CheckedChanged, _
    chkBit11.CheckedChanged, _
    chkBit12.CheckedChanged, _
    chkBit13.CheckedChanged, _
    chkBit14.CheckedChanged, _
    chkBit15.CheckedChanged, _
    chkUsaProtocolVersion.CheckedChanged, _
    chkUtcTimeZone.CheckedChanged, _
    chkBit16.CheckedChanged, _
    chkBit17.CheckedChanged, _
    chkBit18.CheckedChanged, _
    chkBit20.CheckedChanged, _
    chkBit19.CheckedChanged, _
    chkBit21.CheckedChanged, _
    chkBit22.CheckedChanged, _
    chkBit23.CheckedChanged, _
    cmbSecurity.SelectedIndexChanged, _
    txtDelayBetweenMessages.ValueChanged, _
    txtSystemTitleByte.TextChanged, _
    txtMaxInfoFieldLengthTransmit.ValueChanged, _
    cmbPriority.SelectedIndexChanged, _
    txtMaxPduSize.ValueChanged, _
    chkUseFrameSize.CheckedChanged, _
    cmbServiceClass.SelectedIndexChanged, _
    txtSleepAfterSetMode.ValueChanged, _
    txtMaxInfoFieldLengthReceive.ValueChanged, _
    txtDedicatedKeyByte.TextChanged, _
    txtBlockCipherKeyByte.TextChanged, _
    txtAuthenticationKeyByte.TextChanged, _
    cmbMaxRetriesOnLRCError.SelectedIndexChanged, _
    txtServerSystemTitleByte.TextChanged, _
    txtWindowSizeTransmit.ValueChanged, _
    txtWindowSizeReceive.ValueChanged, _
    chkUseCustomChallenge.CheckedChanged
        modifica(True)
    End Sub

    ''' <summary>
    ''' Called with True from change handlers and with False after loading or saving. False never
    ''' clears mModificato.
    ''' </summary>
    Private Sub modifica(ByVal modificato As Boolean)
        If modificato Then
            mModificato = modificato
        End If

        ' A key or title passes when it is empty or has exactly the stated length: 8 bytes for the
        ' two system titles and 16 for the keys and challenge. For example, a 5-byte system title
        ' makes ok False.
        Dim ok As Boolean = isLenOK(Me.txtSystemTitleByte, 8) AndAlso _
                            isLenOK(Me.txtBlockCipherKeyByte, 16) AndAlso _
                            isLenOK(Me.txtAuthenticationKeyByte, 16) AndAlso _
                            isLenOK(Me.txtDedicatedKeyByte, 16) AndAlso _
                            isLenOK(Me.txtServerSystemTitleByte, 8) AndAlso _
                            isLenOK(Me.txtChallengeByte, 16)

        ' Receives the length check result and the argument's modified state, not the accumulated
        ' mModificato.
        Me.NavigationBar.UpdateNavButtons(ok, modificato)
    End Sub

    Private Sub NavigationBar_ButtonHelpClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonHelpClick
        mLandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString(), Nothing)
    End Sub

    Private Sub NavigationBar_ButtonOkClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonOkClick
        ' fromForm runs on OK only if a change was recorded; the form closes either way.
        If mModificato Then
            fromForm()
        End If
        Me.Close()
    End Sub

    Private Sub NavigationBar_ButtonApplyClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonApplyClick
        fromForm()
    End Sub

    Public ReadOnly Property Modificato() As Boolean
        Get
            Return mModificato
        End Get
    End Property

    Private Sub cmbSetupVersion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSetupVersion.SelectedIndexChanged
        ' The tooltips are reset to empty before the range for the newly selected version is
        ' added.
        Me.TT.SetToolTip(Me.txtMaxInfoFieldLengthReceive, String.Empty)
        Me.TT.SetToolTip(Me.txtMaxInfoFieldLengthTransmit, String.Empty)

        ' Version 0 allows 32–255 for the information field lengths; version 1 allows 32–2030.
        ' This only changes the tooltip text.
        If Me.cmbSetupVersion.SelectedIndex = 0 Then
            Me.txtMaxInfoFieldLengthReceive.AddMinMaxToToolTip(Me.TT, 32, 255)
            Me.txtMaxInfoFieldLengthTransmit.AddMinMaxToToolTip(Me.TT, 32, 255)
        Else
            Me.txtMaxInfoFieldLengthReceive.AddMinMaxToToolTip(Me.TT, 32, 2030)
            Me.txtMaxInfoFieldLengthTransmit.AddMinMaxToToolTip(Me.TT, 32, 2030)
        End If
        ' Also fires when toForm sets the version, but toForm clears the dirty flag afterwards.
        modifica(True)
    End Sub

    Private Sub txtSystemTitle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSystemTitleByte.TextChanged, txtSystemTitleString.TextChanged
        ' The sender's name tells which box of the pair was edited. A name ending in "Byte" means
        ' the byte box is the source and the string box is updated from it.
        Dim isByte As Boolean = CType(sender, Control).Name.EndsWith("Byte")
        copyValues(txtSystemTitleByte, txtSystemTitleString, isByte)
        ' Validates and shows or clears the error marker here; the return value is ignored.
        isLenOK(txtSystemTitleByte, 8)
    End Sub

    Private Sub txtBlockCipherKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBlockCipherKeyByte.TextChanged, txtBlockCipherKeyString.TextChanged
        Dim isByte As Boolean = CType(sender, Control).Name.EndsWith("Byte")
        copyValues(txtBlockCipherKeyByte, txtBlockCipherKeyString, isByte)
        isLenOK(txtBlockCipherKeyByte, 16)
    End Sub

    Private Sub txtAuthenticationKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAuthenticationKeyByte.TextChanged, txtAuthenticationKeyString.TextChanged
        Dim isByte As Boolean = CType(sender, Control).Name.EndsWith("Byte")
        copyValues(txtAuthenticationKeyByte, txtAuthenticationKeyString, isByte)
        isLenOK(txtAuthenticationKeyByte, 16)
    End Sub

    Private Sub txtDedicatedKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDedicatedKeyByte.TextChanged, txtDedicatedKeyString.TextChanged
        Dim isByte As Boolean = CType(sender, Control).Name.EndsWith("Byte")
        copyValues(txtDedicatedKeyByte, txtDedicatedKeyString, isByte)
        isLenOK(txtDedicatedKeyByte, 16)
    End Sub

    Private Sub txtServerSystemTitle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtServerSystemTitleByte.TextChanged, txtServerSystemTitleString.TextChanged
        Dim isByte As Boolean = CType(sender, Control).Name.EndsWith("Byte")
        copyValues(txtServerSystemTitleByte, txtServerSystemTitleString, isByte)
        isLenOK(txtServerSystemTitleByte, 8)
    End Sub

    Private Sub txtChallengeByte_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtChallengeByte.TextChanged
        ' The custom-challenge checkbox follows the challenge only while its length is valid
        ' (empty or 16 bytes). Empty text unchecks and disables it; other text enables it.
        If isLenOK(Me.txtChallengeByte, 16) Then
            With Me.chkUseCustomChallenge
                If Me.txtChallengeByte.Text.IsEmptyOrWhiteSpace() Then
                    .Checked = False
                    .Enabled = False
                Else
                    .Enabled = True
                End If
            End With
        End If

        modifica(True)
    End Sub

    ''' <summary>
    ''' Writing one box raises its TextChanged handler, which calls copyValues again for the same
    ''' pair. mChangePossible is False at that point, so the nested call does nothing and the two
    ''' boxes do not update each other endlessly.
    ''' </summary>
    Private Sub copyValues(ByVal ctlByte As ByteTextBox, ByVal ctlString As RegExTextBox2, ByVal updateString As Boolean)
        If mChangePossible Then
            mChangePossible = False
            If updateString Then
                ' updateString True means the byte box was edited: its bytes become the string
                ' text. Otherwise the string text is converted to bytes for the byte box.
                ctlString.Text = ctlByte.ByteValue.GetString()
            Else
                ctlByte.ByteValue = ctlString.Text.GetBytes
            End If
            mChangePossible = True
        End If
    End Sub

    ''' <summary>
    ''' Zero bytes counts as valid, so an unset key passes. Any other length must equal len exactly:
    ''' with len 16, 16 bytes pass and 15 or 17 fail.
    ''' </summary>
    Private Function isLenOK(ByVal ctlByte As ByteTextBox, ByVal len As Int32) As Boolean
        Dim currentSize As Int32 = ctlByte.ByteValue.Length
        Dim esito As Boolean = currentSize = 0 OrElse currentSize = len
        If esito Then
            mEP.SetError(ctlByte, String.Empty)
        Else
            ' The error text gets the required length, for example 16.
            mEP.SetError(ctlByte, TestiApp.ErrorDimensioneCampo.FormatWith(len))
        End If

        Return esito
    End Function

End Class
End Namespace
