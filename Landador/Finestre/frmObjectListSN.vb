' Shows the COSEM object list of one device in a bound grid and turns chosen objects into device
' variables. The rows come from the device's ObjectList and are copied by toFrm into mObjectList.
' That list can be filtered to managed objects and is sorted with the shared
' ElementComparer.Default, then bound through bsObjListElement to grdObjList. The logical-name
' column has no bound field and is filled per cell in GetUnboundValue, as hexadecimal or decimal
' text. Window bounds and both check box states sit in Shared fields, so the next copy of the form
' opens the same way. Column widths are saved to the application settings on closing and restored
' on load.
Imports Landador.modMain
Imports Landador.Driver.CosemIC

Namespace Finestre
Friend Class frmObjectListSN

#Region " Dichiarazioni "

    Private mLandadorApplication As LandadorApplication
    Private mDispositivo As Driver.Dispositivo
    Private mConnessione As Driver.Connessione
    ''' <summary>
    ''' Kept so addElementsToVariables can tell the main form which tree node's variables to
    ''' refresh.
    ''' </summary>
    Private mNodoDispositivo As NodoDispositivo
    Private mNodoConnessione As NodoConnessione

    Private mModificato As Boolean

    ''' <summary>
    ''' Set to True by modifica; the PageUp/PageDown navigation in frm_KeyDown only works while it
    ''' is True.
    ''' </summary>
    Private mIsOK As Boolean 'Il Form è corretto.

    ''' <summary>
    ''' Holds the error icons that eventiValidating sets on RegExTextBox2 controls.
    ''' </summary>
    Private mEP As New ErrorProvider

    'Permette di recuperare il tipo di visualizzazione dell'ultimo form di questo tipo
    Private Shared mLeft As Integer = -1
    ''' <summary>
    ''' The value -1 means no form of this type has closed yet; frm_Closing sets all four bounds
    ''' together.
    ''' </summary>
    Private Shared mTop As Integer = -1
    Private Shared mWidth As Integer = -1
    Private Shared mHeight As Integer = -1

    ''' <summary>
    ''' Shared, so the hex display and managed-only filter keep their last state across openings;
    ''' the defaults are decimal names and managed objects only.
    ''' </summary>
    Private Shared mValoriEsadecimali As Boolean = False
    Private Shared mOnlyManagedObjects As Boolean = True

    ''' <summary>
    ''' The filtered, sorted copy that the grid is bound to; sorting and filtering change this list,
    ''' never the device's ObjectList.
    ''' </summary>
    Private mObjectList As New List(Of ObjectListElement)

#End Region

#Region " Costruttore "

    ''' <summary>
    ''' conn must not be Nothing because its Connessione is read at once; disp may be Nothing, and
    ''' then mDispositivo stays Nothing and toFrm shows nothing.
    ''' </summary>
    Public Sub New(ByVal ma As LandadorApplication, ByVal conn As NodoConnessione, ByVal disp As NodoDispositivo)
        MyBase.New()
        InitializeComponent()

        mLandadorApplication = ma

        mNodoConnessione = conn
        mConnessione = mNodoConnessione.Connessione

        mNodoDispositivo = disp
        If disp IsNot Nothing Then mDispositivo = mNodoDispositivo.Dispositivo

        ' Runs before Load so the saved bounds take effect before the form is first shown.
        posizionaFinestra()
    End Sub

#End Region

#Region " Posizionamento Form "

    Private Sub posizionaFinestra()
        If (mLeft <> -1) OrElse (mTop <> -1) OrElse (mWidth <> -1) OrElse (mHeight <> -1) Then
            ' Manual start position is needed, or SetBounds would be overridden by the default
            ' placement.
            StartPosition = Windows.Forms.FormStartPosition.Manual
            SetBounds(mLeft, mTop, mWidth, mHeight)
        End If
    End Sub

#End Region

#Region " Eventi Form "

    ''' <summary>
    ''' Evento click su <see cref="btnOK"/>, chiude il form.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub init()
        ' Makes the first grid row 20% taller, truncated to an integer: a height of 21 becomes
        ' 25.2, stored as 25.
        Dim nr As Integer = CInt(grdObjList.Rows(0).HeightDisplay * 1.2)
        grdObjList.Rows(0).HeightDisplay = nr
    End Sub

    Private Sub rendering()
        ' Needs Owner to be set; the form takes the owner's back colour only when the owner has a
        ' non-default colour.
        If Me.Owner.BackColor <> SystemColors.Control Then Me.BackColor = Me.Owner.BackColor
    End Sub

    Private Sub form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Icon = AssemblyVersion.Icon

        init()

        rendering()

        ' Assigning Checked raises CheckedChanged only when the value changes, which calls toFrm;
        ' the explicit toFrm below covers the case where it does not change.
        chkValoriEsadecimali.Checked = mValoriEsadecimali

        chkOnlyManagedObjects.Checked = mOnlyManagedObjects

        ' With logical-name referencing, base names do not apply, so their column is hidden.
        If mDispositivo IsNot Nothing AndAlso mDispositivo.Referencing = Driver.Cosem.ReferencingType.LN Then
            grdObjList.Cols(ColonneOLE.BaseName).Visible = False
        End If

        toFrm()

        Dim i As Integer
        ' Restores only as many widths as both lists have: 5 saved widths on an 8-column grid set
        ' columns 0 to 4, and an empty list sets nothing.
        For i = 0 To Math.Min(mLandadorApplication.Setting.ObjectListColumnsWidths.Count, grdObjList.Cols.Count) - 1
            grdObjList.Cols(i).Width = mLandadorApplication.Setting.ObjectListColumnsWidths(i)
        Next

    End Sub

    ''' <summary>
    ''' PageDown and PageUp step to the next or previous device of the same connection and stop at
    ''' either end. If the device is not in the list, IndexOf gives -1, so PageDown jumps to index 0
    ''' and PageUp does nothing.
    ''' </summary>
    Private Sub frm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If mIsOK = True Then
            If e.KeyCode = Keys.PageDown Then
                Dim nIndex As Integer = Me.mConnessione.Dispositivi.IndexOf(Me.mDispositivo)
                If nIndex < Me.mConnessione.Dispositivi.Count - 1 Then
                    permormScroll(nIndex + 1)
                End If
            ElseIf e.KeyCode = Keys.PageUp Then
                Dim nIndex As Integer = Me.mConnessione.Dispositivi.IndexOf(Me.mDispositivo)
                If nIndex > 0 Then
                    permormScroll(nIndex - 1)
                End If
            End If
        End If
    End Sub

    Private Sub permormScroll(ByVal index As Integer)
        ' Replaces the shown device; the form's Dispositivo property reports this new device
        ' afterwards.
        Me.mDispositivo = Me.mConnessione.Dispositivi.Item(index)
        toFrm()
    End Sub

    ''' <summary>
    ''' Mette il messaggio d'errore nel provider.
    ''' </summary>
    Private Sub eventiValidating(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Only for RegExTextBox2 senders; an empty message removes the error icon.
        Dim txt As Controlli.RegExTextBox2 = CType(sender, Controlli.RegExTextBox2)

        If txt.IsValid = True Then
            mEP.SetError(txt, String.Empty)
        Else
            mEP.SetError(txt, txt.GetErrorMessage)
        End If

        modifica(True)

    End Sub

#Region " Apertura HTML Help "

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' The form's Tag must hold the help topic name; ToString fails if Tag is Nothing.
        mLandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString, Nothing)
    End Sub

#End Region

#Region " Eventi Text Box "

    Private Sub textbox_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        selectText(sender)
    End Sub

#End Region

#End Region

    Private Sub frm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Saved into the Shared fields so posizionaFinestra can reopen the next form at the same
        ' place and size.
        mLeft = Me.Left
        mTop = Me.Top
        mHeight = Me.Height
        mWidth = Me.Width

        ' The saved list is fully replaced with one width per grid column, in column order, so
        ' form_Load can restore them by index.
        mLandadorApplication.Setting.ObjectListColumnsWidths.Clear()
        For i As Integer = 0 To grdObjList.Cols.Count - 1
            mLandadorApplication.Setting.ObjectListColumnsWidths.Add(grdObjList.Cols(i).Width)
        Next
    End Sub

#Region " ToFrm "

    ''' <summary>
    ''' Trasferisce i dati dal dispositivo al form.
    ''' </summary>
    Private Sub toFrm()
        If mDispositivo IsNot Nothing Then
            Dim vDispositivo As Driver.Dispositivo = Me.mDispositivo

            ' Unbinds first so the grid does not read mObjectList while it is being cleared,
            ' filled and sorted.
            Me.bsObjListElement.DataSource = Nothing

            Me.lblName.Text = vDispositivo.Name

            mObjectList.Clear()
            If mOnlyManagedObjects = True Then
                For Each l As ObjectListElement In mDispositivo.ObjectList
                    If l.IsManaged = True Then
                        mObjectList.Add(l)
                    End If
                Next
            Else
                mObjectList.AddRange(mDispositivo.ObjectList)
            End If

            ' Re-reading needs rows to select from, so the button is disabled on an empty list.
            btnRereadOle.Enabled = (mObjectList.Count > 0)

            ' The comparer is shared and BeforeSort changes its criterion, so each reload resets
            ' it to ascending logical name.
            With Driver.CosemIC.ElementComparer.Default
                .OrdinaPer(Driver.CosemIC.ElementComparer.TipoComparazione.LogicalName)
                .Ascendente = True
            End With
            mObjectList.Sort(Driver.CosemIC.ElementComparer.Default)

            bsObjListElement.DataSource = mObjectList

            ' Shows the sort glyph on the logical-name column so it matches the order just
            ' applied.
            grdObjList.ShowSortAt(C1.Win.FlexGrid.SortFlags.Ascending, ColonneOLE.LogicalName)

            vDispositivo = Nothing

            ' A reload is not a user change: the flag is cleared, and the element count label is
            ' refreshed.
            modifica(False)
            selectText(Me.ActiveControl)
        End If
    End Sub

#End Region

    Private Sub controlChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        modifica()
    End Sub

    ''' <summary>
    ''' Also enables OK and shows the number of listed elements in lblNumeroElementi.
    ''' </summary>
    Private Sub modifica(Optional ByVal val As Boolean = True)
        mModificato = val
        mIsOK = True
        btnOK.Enabled = mIsOK

        Dim index As Integer = mConnessione.Dispositivi.IndexOf(mDispositivo)
        Dim length As Integer = mConnessione.Dispositivi.Count

        lblNumeroElementi.Text = mObjectList.Count.ToString
    End Sub

    Private Sub selectText(ByVal c As Object)
        'Selezione del testo.
        If c IsNot Nothing Then
            ' Compares exact runtime types, so a control derived from one of these types is left
            ' alone.
            If c.GetType Is GetType(TextBox) OrElse c.GetType Is GetType(Controlli.RegExTextBox2) Then
                CType(c, TextBox).SelectAll()
            ElseIf c.GetType Is GetType(NumericUpDown) Then
                Dim t As NumericUpDown = CType(c, NumericUpDown)
                t.Select(0, t.Text.Length)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Grid column indices. Column 0 has no entry, and ClassID through Value take 4 to 7 by
    ''' implicit numbering.
    ''' </summary>
    Private Enum ColonneOLE As Integer
        LogicalName = 1
        BaseName = 2
        Description = 3
        ClassID
        DataType
        Unit
        Value
    End Enum

#Region "Add Variables"

    Public ReadOnly Property Dispositivo() As Driver.Dispositivo
        Get
            Return mDispositivo
        End Get
    End Property

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' The whole list is passed, but addElementsToVariables still skips unmanaged elements when
        ' the filter is off.
        If mObjectList.Count > 0 Then
            addElementsToVariables(mObjectList)
        Else
            MessageBox.Show(Risorse.TestiApp.NoObject, "Dlms to Modbus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub btnAddSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSelected.Click
        Dim list As List(Of ObjectListElement) = SelectedElements
        If list.Count > 0 Then
            addElementsToVariables(list)
        Else
            MessageBox.Show(Risorse.TestiApp.NoObject, "Dlms to Modbus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' For each managed element, creates one variable per class attribute whose configuration row
    ''' has IsVar set. The name is the decimal logical name, "_" and the attribute description, with
    ''' dashes turned into underscores and spaces removed, so "a-b" and "x y" give "a_b_xy". The
    ''' device then makes that name unique.
    ''' </summary>
    Private Sub addElementsToVariables(ByVal list As List(Of ObjectListElement))
        For Each ole As ObjectListElement In list
            If ole.IsManaged = True Then
                Dim Var As Driver.Variabile
                Dim listAttributes As List(Of SByte) = mLandadorApplication.Config.GetClassAttributes(ole.ClassID)

                For i As Integer = 0 To listAttributes.Count - 1
                    Dim aVRow As Risorse.ConstDS.AttributesValueRow = Nothing

                    ' Every attribute that GetClassAttributes returns is expected to have a
                    ' matching row here, since IsVar is read straight away.
                    aVRow = mLandadorApplication.Config.AttributesValue.FindByClassIDAttributeID(ole.ClassID, listAttributes(i))

                    If aVRow.IsVar = True Then
                        Var = New Driver.Variabile
                        With Var
                            ' Cloned so each variable gets its own AttributeID without changing
                            ' the shared object-list element.
                            .Element = ole.Clone
                            .Element.AttributeID = listAttributes(i)

                            Dim nameAttr As String = aVRow.Desc
                            Dim varName As String = .Element.LogicalName.ToStringDec & "_" & nameAttr
                            varName = varName.Replace("-", "_").Replace(" ", "")
                            .Name = mDispositivo.GetUniqueVarName(varName)
                            .Attivo = True
                            .Description = .Element.Description

                            ' Enum data maps to unsigned 8 and a zero data type to integer 32. Any
                            ' other type keeps its numeric value, except Clock class objects,
                            ' which become DateTime.
                            If .Element.DataType = Driver.Cosem.Data.DataType.TypeEnum Then
                                .TipoDati = Driver.ProtocolDataType.TypeUnsigned8
                            ElseIf CByte(.Element.DataType) = 0 Then
                                .TipoDati = Driver.ProtocolDataType.TypeInteger32
                            Else
                                .TipoDati = .Element.DataType
                                If .Element.ClassID = Driver.CosemIC.ClassID.Clock Then .TipoDati = Driver.ProtocolDataType.TypeDateTime
                            End If
                        End With
                        mDispositivo.Variabili.Add(Var)
                    End If
                Next
            End If
        Next ole

        ' Flags the project as changed and has the main form redraw the variables of this device's
        ' node.
        mLandadorApplication.Modificato = True
        mLandadorApplication.FormMain.VariablesUpdate(mNodoDispositivo)
    End Sub

    Public ReadOnly Property SelectedElements() As List(Of ObjectListElement)
        Get
            Dim list As New List(Of ObjectListElement)
            If grdObjList.Selection.IsValid = True Then
                ' Walks the selected rows from top to bottom inclusive, so rows 3 to 5 give three
                ' passes; only one contiguous block is read, and unmanaged rows are dropped.
                For i As Integer = 0 To grdObjList.Selection.BottomRow - grdObjList.Selection.TopRow
                    Dim ole As ObjectListElement = getObjectListElement(grdObjList.Selection.TopRow + i)
                    If ole.IsManaged = True Then
                        list.Add(ole)
                    End If
                Next i
            End If
            Return list
        End Get
    End Property

#End Region

#Region "Sorting"

    Private Sub grdObjList_AfterSort(ByVal sender As Object, ByVal e As C1.Win.FlexGrid.SortColEventArgs) Handles grdObjList.AfterSort
        grdObjList.ShowSortAt(e.Order, e.Col)
    End Sub

    Private Sub grdObjList_BeforeSort(ByVal sender As Object, ByVal e As C1.Win.FlexGrid.SortColEventArgs) Handles grdObjList.BeforeSort
        With Driver.CosemIC.ElementComparer.Default
            ' Points the shared comparer at the clicked column, keeping its current direction.
            ' Value or any other column cancels the sort.
            Select Case e.Col
                Case ColonneOLE.LogicalName
                    .OrdinaPer(Driver.CosemIC.ElementComparer.TipoComparazione.LogicalName)
                Case ColonneOLE.BaseName
                    .OrdinaPer(Driver.CosemIC.ElementComparer.TipoComparazione.BaseName)
                Case ColonneOLE.Description
                    .OrdinaPer(Driver.CosemIC.ElementComparer.TipoComparazione.Description)
                Case ColonneOLE.ClassID
                    .OrdinaPer(Driver.CosemIC.ElementComparer.TipoComparazione.ClassID)
                Case ColonneOLE.DataType
                    .OrdinaPer(Driver.CosemIC.ElementComparer.TipoComparazione.DataType)
                Case ColonneOLE.Unit
                    .OrdinaPer(Driver.CosemIC.ElementComparer.TipoComparazione.Unit)
                Case Else
                    e.Cancel = True
                    Exit Sub
            End Select
        End With
        ' Rebinds around the sort for the same reason as in toFrm.
        bsObjListElement.DataSource = Nothing
        mObjectList.Sort(Driver.CosemIC.ElementComparer.Default)
        bsObjListElement.DataSource = mObjectList
    End Sub

#End Region

#Region " Item render "

    Private Function getObjectListElement(ByVal row As Integer) As ObjectListElement
        ' Works only for data rows; fixed rows have no bound element.
        Return DirectCast(grdObjList.Rows(row).DataSource, ObjectListElement)
    End Function

    Private Sub grdObjList_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.FlexGrid.OwnerDrawCellEventArgs) Handles grdObjList.OwnerDrawCell
        ' Skips fixed rows; managed elements get the grid's "Managed" style, which the grid must
        ' define.
        If e.Col = ColonneOLE.LogicalName AndAlso e.Row >= grdObjList.Rows.Fixed Then
            Dim ole As ObjectListElement = getObjectListElement(e.Row)
            If ole.IsManaged = True Then
                grdObjList.Rows(e.Row).Style = grdObjList.Styles("Managed")
            End If
        End If
    End Sub

    Private Sub grdObjList_GetUnboundValue(ByVal sender As Object, ByVal e As C1.Win.FlexGrid.UnboundValueEventArgs) Handles grdObjList.GetUnboundValue
        If e.Col = ColonneOLE.LogicalName Then
            Dim ole As ObjectListElement = getObjectListElement(e.Row)

            ' The Shared hex toggle decides between ToString and ToStringDec for every
            ' logical-name cell.
            If mValoriEsadecimali = True Then
                e.Value = ole.LogicalName.ToString
            Else
                e.Value = ole.LogicalName.ToStringDec
            End If
        End If
    End Sub

    Private Sub btnRereadOle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRereadOle.Click
        Dim list As List(Of ObjectListElement) = SelectedElements
        If list.Count > 0 Then
            ' Only the selected managed elements are sent to the main form for reading, and the
            ' project is then flagged as changed.
            modMain.LandadorApplication.FormMain.ReadOleValue(list)
            mLandadorApplication.Modificato = True
        End If
    End Sub

    Private Sub chkValoriEsadecimali_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkValoriEsadecimali.CheckedChanged
        ' Stores the choice in the Shared field so later forms start with it, then rebuilds the
        ' list.
        mValoriEsadecimali = chkValoriEsadecimali.Checked
        toFrm()
    End Sub

    Private Sub chkOnlyManagedObjects_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkOnlyManagedObjects.CheckedChanged
        ' Changing the filter rebuilds mObjectList from the device, which also resets the sort to
        ' logical name.
        mOnlyManagedObjects = chkOnlyManagedObjects.Checked
        toFrm()
    End Sub

#End Region

End Class
End Namespace
