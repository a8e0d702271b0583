' A dialog that lists a device's COSEM generic profiles in one grid and shows the capture objects
' of the selected profile in a second grid. It also lets the user choose how much to read:
' everything, a range of entry indexes, or a date range. The constructor stores the application,
' connection and device and restores the window bounds. Load applies the saved column widths and
' copies the device's stored choices into the controls through toFrm; Closing writes the bounds,
' widths and choices back. btnRead copies the current choices into the device's variables and then
' either refreshes or closes. Shared fields keep the window geometry and the hex/decimal display
' choice from one instance to the next within the process.
Option Strict On
Option Explicit On
Imports Landador.Controlli

Namespace Finestre
Friend Class frmGenericProfileDlms

    Private mLandadorApplication As LandadorApplication
    Private mDispositivo As Driver.Dispositivo
    Private mConnessione As Driver.Connessione
    Private mNodoDispositivo As NodoDispositivo
    Private mNodoConnessione As NodoConnessione
    ''' <summary>
    ''' Set only by modifica; loading in toFrm resets it to False, and any control change sets it to
    ''' True.
    ''' </summary>
    Private mModificato As Boolean
    Private mIsOK As Boolean
    Private mEP As ErrorProvider = New ErrorProvider
    ''' <summary>
    ''' The four shared bounds stay at -1 until the first instance closes; frm_Closing then sets all
    ''' four together.
    ''' </summary>
    Private Shared mLeft As Integer = -1
    Private Shared mTop As Integer = -1
    Private Shared mWidth As Integer = -1
    Private Shared mHeight As Integer = -1
    Private mOL As New List(Of Driver.CosemIC.ProfGeneric)
    ''' <summary>
    ''' Shared, so the hex/decimal choice carries over to the next time the dialog opens.
    ''' </summary>
    Private Shared mValoriEsadecimali As Boolean = False

    Public Sub New(ByVal ma As LandadorApplication, _
                   ByVal conn As NodoConnessione, _
                   ByVal disp As NodoDispositivo)
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        mLandadorApplication = ma
        mNodoConnessione = conn
        ' conn must not be Nothing, because its connection is read right away.
        mConnessione = mNodoConnessione.Connessione
        mNodoDispositivo = disp
        ' With no device node, mDispositivo stays Nothing, and toFrm and frm_Closing skip all
        ' device-specific work.
        If Not disp Is Nothing Then mDispositivo = Me.mNodoDispositivo.Dispositivo
        posizionaFinestra()
    End Sub

    Private Sub posizionaFinestra()
        If mLeft <> -1 OrElse mTop <> -1 OrElse mWidth <> -1 OrElse mHeight <> -1 Then
            Me.StartPosition = FormStartPosition.Manual
            SetBounds(mLeft, mTop, mWidth, mHeight)
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, _
                            ByVal e As System.EventArgs) Handles btnOK.Click
        If mModificato Then
            If mIsOK Then
            End If
        End If
        Me.Close()
    End Sub

    Private Sub init()
        ' Capping the entry boxes at UInt32.MaxValue lets btnRead pass their Decimal values to
        ' Decimal.ToUInt32 without overflow.
        txtProfileEntryFrom.Maximum = UInt32.MaxValue
        txtProfileEntryTo.Maximum = UInt32.MaxValue

        ' Row 0's display height is scaled by 1.2 (for example 20 becomes 24), and the same height
        ' is given to row 0 of the capture object grid.
        Dim nRowHeight As Integer = CInt(grdGenericProfile.Rows(0).HeightDisplay * 1.2)
        grdGenericProfile.Rows(0).HeightDisplay = nRowHeight
        grdCaptureObject.Rows(0).HeightDisplay = nRowHeight
    End Sub

    Private Sub rendering()
        ' Requires the form to be shown with an owner, since Owner is read without a check.
        If Me.Owner.BackColor <> SystemColors.Control Then
            Me.BackColor = Me.Owner.BackColor
        End If
    End Sub

    Private Sub form_Load(ByVal sender As Object, _
                          ByVal e As System.EventArgs) Handles Me.Load
        Me.Icon = Landador.AssemblyVersion.Icon
        init()
        rendering()
        chkValoriEsadecimali.Checked = mValoriEsadecimali

        ' Applies only as many widths as both the saved list and the grid have; for example, 5
        ' saved widths on a 4-column grid set 4 columns.
        For col = 0 To Math.Min(mLandadorApplication.Setting.GenericProfileColumnsWidths.Count, Me.grdGenericProfile.Cols.Count) - 1
            grdGenericProfile.Cols(col).Width = mLandadorApplication.Setting.GenericProfileColumnsWidths(col)
        Next col


        ' Selecting the relative range and setting 1 day seeds the date pickers with yesterday and
        ' today, through txtRangeGiorni_ValueChanged, when the value actually changes. toFrm then
        ' overwrites them with the device's stored dates if those convert.
        rbRangeUltimi.Checked = True
        txtRangeGiorni.Value = 1
        toFrm()
        ' Clearing the relative option raises its CheckedChanged, which re-enables the date
        ' pickers for the explicit from/to range.
        rbRangeUltimi.Checked = False
        rbRangeFrom.Checked = True
    End Sub

    Private Sub eventiValidating(ByVal sender As Object, _
                                 ByVal e As System.EventArgs)
        ' An empty error string clears the provider's icon; a validation pass, valid or not, marks
        ' the form as modified.
        Dim mrtb As RegExTextBox2 = CType(sender, RegExTextBox2)
        If mrtb.IsValid Then
            mEP.SetError(mrtb, String.Empty)
        Else
            mEP.SetError(mrtb, mrtb.GetErrorMessage)
        End If
        modifica(True)
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, _
                              ByVal e As System.EventArgs) Handles btnHelp.Click
        ' The form's Tag must hold the help topic; a Nothing Tag would fail here.
        mLandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString, Nothing)
    End Sub


    Private Sub frm_Closing(ByVal sender As Object, _
                            ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Stored in shared fields so that posizionaFinestra opens the next instance at the same
        ' place and size.
        mLeft = Me.Left
        mTop = Me.Top
        mHeight = Me.Height
        mWidth = Me.Width

        ' The saved widths are replaced as a whole, so the list always matches the grid's current
        ' column count.
        mLandadorApplication.Setting.GenericProfileColumnsWidths.Clear()
        For col = 0 To grdGenericProfile.Cols.Count - 1
            mLandadorApplication.Setting.GenericProfileColumnsWidths.Add( _
                grdGenericProfile.Cols(col).Width)
        Next col

        If mDispositivo Is Nothing Then Exit Sub
        With mDispositivo
            ' The top selected row is remembered; toFrm restores it only if it is still within the
            ' grid's row count.
            .FormGenericProfileIndex = Me.grdGenericProfile.Selection.TopRow
            .SelectByEntry = chkEntry.Checked
            .SelectByRange = chkRange.Checked
        End With
    End Sub

    Private Sub toFrm()
        ' Unbinding first leaves the grid empty when there is no device.
        bsProfileGeneric.DataSource = Nothing
        If mDispositivo Is Nothing Then Exit Sub

        With mDispositivo
            Me.lblName.Text = .Name
            bsProfileGeneric.DataSource = mDispositivo.GenericProfileList
            ' An out-of-range index, such as 7 on a 5-row grid, leaves the grid's default
            ' selection in place.
            If .FormGenericProfileIndex < Me.grdGenericProfile.Rows.Count Then Me.grdGenericProfile.Select(.FormGenericProfileIndex, 0)

            ' Setting these checkboxes runs their CheckedChanged handlers, which clear the other
            ' modes; controllaQualcosaSelezionato then falls back to chkTutto if neither is set.
            chkEntry.Checked = .SelectByEntry
            chkRange.Checked = .SelectByRange
            controllaQualcosaSelezionato()

            Dim d As Date
            Dim i As Decimal
            ' Each stored value is copied on its own; a failed conversion, or a value the control
            ' rejects, leaves that control's current value in place.
            Try
                d = CType(.VariableReadProfileFrom.Value, Date)
                dtpDaDate.Value = d
            Catch ex As Exception
            End Try

            Try
                d = CType(.VariableReadProfileTo.Value, Date)
                dtpADate.Value = d
            Catch ex As Exception
            End Try

            Try
                i = CDec(.VariableProfileEntryFrom.Value)
                txtProfileEntryFrom.Value = i
            Catch ex As Exception
            End Try

            Try
                i = CDec(.VariableProfileEntryTo.Value)
                txtProfileEntryTo.Value = i
            Catch ex As Exception
            End Try
        End With

        ' Loading counts as unmodified, so the flag is cleared after all the setters above have
        ' run.
        modifica(False)
        selectText(Me.ActiveControl)
    End Sub

    Private Sub controlChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        modifica(True)
    End Sub

    ''' <summary>
    ''' Records the modified state and always enables OK.
    ''' </summary>
    Private Sub modifica(ByVal val As Boolean)
        mModificato = val
        Dim mit As Boolean = True
        Me.mIsOK = mit
        btnOK.Enabled = mit
        Dim i As Integer = mConnessione.Dispositivi.IndexOf(mDispositivo)
        Dim mCount As Integer = mConnessione.Dispositivi.Count
    End Sub

    Private Sub selectText(ByVal c As Object)
        If c Is Nothing Then Exit Sub
        ' The type tests match exact types only, so controls derived from these classes are left
        ' unselected.
        If c.GetType Is GetType(TextBox) OrElse c.GetType() Is GetType(RegExTextBox2) Then
            CType(c, TextBox).SelectAll()
        ElseIf c.GetType Is GetType(NumericUpDown) Then
            Dim mNud As NumericUpDown = CType(c, NumericUpDown)
            ' NumericUpDown.Select(start, length) highlights its whole displayed text.
            mNud.Select(0, mNud.Text.Length)
        End If
    End Sub

    Public ReadOnly Property Dispositivo() As Driver.Dispositivo
        Get
            Return mDispositivo
        End Get
    End Property

    Private Sub grdGenericProfile_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdGenericProfile.SelChange
        With grdGenericProfile
            ' TopRow is negative when no row is selected, for example after the last row is
            ' deleted. The capture grid is then emptied and both read buttons are disabled.
            If .Selection.TopRow < 0 Then
                bsCaptureObject.DataSource = Nothing
                btnRead.Enabled = False
                btnReadCaptureObjects.Enabled = False
            Else
                Dim gp = CType(.Rows(.Selection.TopRow).DataSource, Driver.CosemIC.ProfGeneric)
                bsCaptureObject.DataSource = gp.CaptureObjects
                ' A profile can be read only if it has capture objects; its capture objects can be
                ' re-read only while the driver is not running.
                btnRead.Enabled = gp.CaptureObjects.Count > 0
                btnReadCaptureObjects.Enabled = Not mLandadorApplication.DriverAvviato
            End If
        End With
    End Sub

    Private Sub grdGenericProfile_GetUnboundValue(ByVal sender As Object, _
                                                  ByVal e As C1.Win.FlexGrid.UnboundValueEventArgs) _
    Handles grdGenericProfile.GetUnboundValue
        ' Column 1 is unbound: each row's logical name is shown in hex or decimal according to the
        ' checkbox.
        If e.Col = 1 Then
            Dim po = getGenericProfile(e.Row)
            If chkValoriEsadecimali.Checked Then
                e.Value = po.LogicalName.ToString
            Else
                e.Value = po.LogicalName.ToStringDec
            End If
        End If
    End Sub

    Private Function getGenericProfile(ByVal row As Integer) As Driver.CosemIC.ProfGeneric
        Return CType(grdGenericProfile.Rows(row).DataSource, Driver.CosemIC.ProfGeneric)
    End Function

    Private Sub grdGenericProfile_AfterSort(ByVal sender As Object, ByVal e As C1.Win.FlexGrid.SortColEventArgs) Handles grdGenericProfile.AfterSort
        grdGenericProfile.ShowSortAt(e.Order, e.Col)
    End Sub

    Private Sub grdGenericProfile_BeforeSort(ByVal sender As Object, ByVal e As C1.Win.FlexGrid.SortColEventArgs) Handles grdGenericProfile.BeforeSort
        ' The clicked column index is cast to the comparison kind, so the grid's column order must
        ' match TipoComparazione. The device's list itself is sorted and then rebound, and
        ' AfterSort draws the sort marker.
        Driver.CosemIC.ProfGenericComparer.Default.OrdinaPer(CType(e.Col, Driver.CosemIC.ProfGenericComparer.TipoComparazione))
        bsProfileGeneric.DataSource = Nothing
        mDispositivo.GenericProfileList.Sort(Driver.CosemIC.ProfGenericComparer.Default)
        bsProfileGeneric.DataSource = mDispositivo.GenericProfileList
    End Sub

    Public ReadOnly Property SelectedGenericProfile() As Driver.CosemIC.ProfGeneric
        Get
            With grdGenericProfile
                ' Assumes a row is selected; callers are reachable only through buttons that
                ' SelChange enables when TopRow is not negative.
                Return CType(.Rows(.Selection.TopRow).DataSource, Driver.CosemIC.ProfGeneric)
            End With
        End Get
    End Property

    Private Sub btnRead_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRead.Click
        With mDispositivo
            ' The selected profile's logical name is passed in its default text form.
            .VariableProfileName.Value = SelectedGenericProfile.LogicalName.ToString
            .VariableProfileIsRange.Value = chkRange.Checked
            .VariableProfileIsEntry.Value = chkEntry.Checked

            ' Time of day is dropped, so both bounds fall at midnight of the chosen days.
            .VariableReadProfileFrom.Value = New Date(dtpDaDate.Value.Year, dtpDaDate.Value.Month, dtpDaDate.Value.Day, 0, 0, 0)
            .VariableReadProfileTo.Value = New Date(dtpADate.Value.Year, dtpADate.Value.Month, dtpADate.Value.Day, 0, 0, 0)

            .VariableProfileEntryFrom.Value = Decimal.ToUInt32(txtProfileEntryFrom.Value)
            .VariableProfileEntryTo.Value = Decimal.ToUInt32(txtProfileEntryTo.Value)

            'variable permette la lettura del profilo generic
            .VariableReadProfile.Value = True
        End With

        ' While the driver is running the dialog stays open and just repaints; otherwise it closes
        ' and returns Yes.
        If mLandadorApplication.DriverAvviato Then
            Refresh()
        Else
            Me.DialogResult = DialogResult.Yes
            Me.Close()
        End If
    End Sub

    Private Sub rbRangeUltimi_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbRangeUltimi.CheckedChanged
        Dim enableRelative As Boolean = rbRangeUltimi.Checked
        txtRangeGiorni.Enabled = enableRelative
        dtpADate.Enabled = Not enableRelative
        dtpDaDate.Enabled = Not enableRelative

    End Sub

    Private Sub txtRangeGiorni_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRangeGiorni.ValueChanged
        ' The end date is today at midnight and the start is N days earlier; for example, N = 7
        ' gives a week ending today.
        Dim d As Date = Now
        d = New Date(d.Year, d.Month, d.Day, 0, 0, 0)
        dtpADate.Value = d
        dtpDaDate.Value = d.AddDays(-CDbl(txtRangeGiorni.Value))
    End Sub

    Private Sub grdGenericProfile_AfterDeleteRow(ByVal sender As Object, ByVal e As C1.Win.FlexGrid.RowColEventArgs) Handles grdGenericProfile.AfterDeleteRow
        mLandadorApplication.Modificato = True
        grdGenericProfile_SelChange(Nothing, Nothing)
    End Sub

    Private Sub dtpDaDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpDaDate.ValueChanged
        ' Keeps the start strictly before the end. Moving the start to or past the end pushes the
        ' end to one day after the start. The other handler then finds the order valid and changes
        ' nothing.
        If Date.Compare(dtpADate.Value, dtpDaDate.Value) <= 0 Then dtpADate.Value = dtpDaDate.Value.AddDays(1)
    End Sub

    Private Sub dtpADate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpADate.ValueChanged
        ' Mirror of the start rule: moving the end to or before the start pulls the start back to
        ' one day before the end.
        If Date.Compare(dtpADate.Value, dtpDaDate.Value) <= 0 Then dtpDaDate.Value = dtpADate.Value.AddDays(-1)
    End Sub

    Private Sub controllaQualcosaSelezionato()
        ' The three mode checkboxes act as a radio group that always has one selection; clearing
        ' the last one re-checks chkTutto.
        If Not chkEntry.Checked AndAlso Not chkRange.Checked AndAlso Not chkTutto.Checked Then
            chkTutto.Checked = True
        End If
    End Sub

    Private Sub chkRange_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRange.CheckedChanged
        If chkRange.Checked Then
            chkEntry.Checked = False
            chkTutto.Checked = False
        Else
            controllaQualcosaSelezionato()
        End If
    End Sub

    Private Sub chkEntry_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEntry.CheckedChanged
        If chkEntry.Checked Then
            chkRange.Checked = False
            chkTutto.Checked = False
        Else
            controllaQualcosaSelezionato()
        End If
    End Sub

    Private Sub chkTutto_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTutto.CheckedChanged
        If chkTutto.Checked Then
            chkRange.Checked = False
            chkEntry.Checked = False
        Else
            controllaQualcosaSelezionato()
        End If
    End Sub

    Private Sub btnUpdateGenericProfile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdateGenericProfile.Click
        For Each element In mDispositivo.ObjectList
            ' Adds only profile-generic objects whose logical name is not already in the list;
            ' entries already present are left unchanged.
            If element.ClassID = Driver.CosemIC.ClassID.ProfileGeneric AndAlso Not mDispositivo.GenericProfileList.Contains(element.LogicalName) Then
                mDispositivo.GenericProfileList.Add(CType(element.ClassInstance, Driver.CosemIC.ProfGeneric))
            End If
        Next
        ' The list object is the same one as before, so only the bound values are refreshed.
        bsProfileGeneric.ResetBindings(False)
        mLandadorApplication.Modificato = True
    End Sub

    Private Sub btnReadCaptureObjects_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReadCaptureObjects.Click
        Dim gp = SelectedGenericProfile

        ' The profile is looked up in the object list by its logical name; if it is not found,
        ' nothing is read.
        Dim elem = mDispositivo.ObjectList.Item(gp.LogicalName)
        If Not elem Is Nothing Then
            Dim list As New List(Of Driver.CosemIC.ObjectListElement) From {elem}
            ' After the read, the element's class instance replaces the old entry at the same
            ' index, and the selection handler rebinds the capture grid.
            modMain.LandadorApplication.FormMain.ReadOleValue(list)
            Dim gpr = CType(elem.ClassInstance, Driver.CosemIC.ProfGeneric)
            Dim idx = mDispositivo.GenericProfileList.IndexOf(gp)
            mDispositivo.GenericProfileList(idx) = gpr
            grdGenericProfile_SelChange(Nothing, Nothing)
            mLandadorApplication.Modificato = True
        End If

    End Sub

    Private Sub chkValoriEsadecimali_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkValoriEsadecimali.CheckedChanged
        mValoriEsadecimali = chkValoriEsadecimali.Checked
        ' The bindings are reset so the unbound name columns are recomputed in the new format.
        bsProfileGeneric.ResetBindings(False)
        ' The capture grid's name column depends on the same checkbox, so it is refreshed as well.
        bsCaptureObject.ResetBindings(False)
    End Sub

    Private Sub grdCaptureObject_GetUnboundValue(ByVal sender As Object, ByVal e As C1.Win.FlexGrid.UnboundValueEventArgs) Handles grdCaptureObject.GetUnboundValue
        ' Same unbound hex/decimal logical-name column as the profile grid, here for each capture
        ' object row.
        If e.Col = 1 Then
            Dim po = getCaptureObject(e.Row)
            If chkValoriEsadecimali.Checked Then
                e.Value = po.LogicalName.ToString
            Else
                e.Value = po.LogicalName.ToStringDec
            End If
        End If
    End Sub

    Private Function getCaptureObject(ByVal row As Integer) As Driver.Cosem.CaptureObject
        Return CType(grdCaptureObject.Rows(row).DataSource, Driver.Cosem.CaptureObject)
    End Function


End Class
End Namespace
