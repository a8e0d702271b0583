' Handles the main window's menu commands: editing a project tree of connections, their devices
' and the devices' variables; creating, opening and saving project files; and starting and
' stopping communication. The tree view TV mirrors mLandadorApplication.Progetto, with one
' NodoConnessione per connection at the root and one NodoDispositivo per device beneath it, so
' edit handlers change the model and the tree together and then refresh the grids through their
' binding sources or AggiornaGrids. New and open first go through checkModificato, which may save,
' discard or cancel unsaved work before the project is replaced. Copy fills mAppunti with deep
' clones, and paste clones them again under unique names. Start connects connections, slaves and
' databases and enables the scheduler, and StopRunning disconnects them in the reverse order.
#Region "Imports"
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization

Imports C1.Win.FlexGrid

Imports Landador.Common
Imports Landador.Driver
Imports Landador.Database
Imports Landador.Database.Setting
Imports Landador.Configurazione
Imports Landador.Extensions
Imports Landador.Update

#End Region

Namespace Finestre
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
    Implements ILandadorFormMain

#Region "Definizione e usings"

#End Region

#Region "Form Menu"

#Region "MenuSubAdd"
    ''' <summary>
    ''' The connection dialog gets only the application object here, while TV_Proprietà also passes
    ''' the selected connection node.
    ''' </summary>
    Private Sub msAddConnessione_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msAddConnessione.Click
        Dim f As New frmConnessioni(mLandadorApplication)
        f.ShowDialog(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Passes Nothing as the device argument, while TV_Proprietà calls the two-argument form with
    ''' the selected device node.
    ''' </summary>
    Private Sub showFormDispositivo(ByVal conn As NodoConnessione)
        showFormDispositivo(conn, Nothing)
    End Sub

    ''' <summary>
    ''' Devices exist only under a connection, so the target is either the selected connection node
    ''' or the parent of a selected device node; any other case shows an error message instead.
    ''' </summary>
    Private Sub msAddDispositivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msAddDispositivo.Click
        If (IsNodoConnessione(TV.SelectedNode)) Then
            showFormDispositivo(CType(TV.SelectedNode, NodoConnessione))
        ElseIf (IsNodoDispositivo(TV.SelectedNode)) Then
            showFormDispositivo(CType(TV.SelectedNode.Parent, NodoConnessione))
        Else
            MsgBox(Risorse.TestiCommon.mnuAddDispositivo_Click, CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), Nothing)
        End If
    End Sub

    ''' <summary>
    ''' A variable needs one device. A device node is used as it is. A connection node is accepted
    ''' only when it has exactly one device: with zero devices or with two or more the target is
    ''' missing or ambiguous, and each case shows its own message.
    ''' </summary>
    Private Sub msAddVariabile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msAddVariabile.Click
        Dim f As frmVariabili

        If (TV.SelectedNode Is Nothing) Then
            MsgBox(Risorse.TestiCommon.mnuAddDispositivo_Click, CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), Nothing)
            Exit Sub
        End If

        If (IsNodoConnessione(TV.SelectedNode)) Then
            If (TV.SelectedNode.Nodes.Count = 0) Then
                MsgBox(Risorse.TestiCommon.mnuAddVariabile_Click, CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), Nothing)
                Exit Sub
            ElseIf (TV.SelectedNode.Nodes.Count = 1) Then
                Dim nodo As NodoDispositivo = CType(TV.SelectedNode.Nodes(0), NodoDispositivo)
                f = New frmVariabili(mLandadorApplication, nodo)
            Else
                MsgBox(Risorse.TestiCommon.mnuAddVariabile_Click2, CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), Nothing)
                Exit Sub
            End If
        Else
            Dim nodo As NodoDispositivo = CType(TV.SelectedNode, NodoDispositivo)
            f = New frmVariabili(mLandadorApplication, nodo)
        End If

        f.ShowDialog(Me)

        ' Refreshes the variable grid's values after the dialog, because its device's list may
        ' have grown; False keeps the schema.
        bsVariabile.ResetBindings(False)
    End Sub

    ''' <summary>
    ''' Shared by the menu item and the toolbar button. The saved window settings are handed in
    ''' before showing and read back afterwards whatever the result, so they persist even when the
    ''' dialog is cancelled.
    ''' </summary>
    Private Sub msAddDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msAddDatabase.Click, tsDatabase.Click

        Dim frm As New Database.Finestre.frmDatabaseMain()
        If Not mLandadorApplication.Setting.SettingsFinestraDatabase Is Nothing Then
            frm.Impostazioni = mLandadorApplication.Setting.SettingsFinestraDatabase
        End If
        Dim add As Boolean = (frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK)
        mLandadorApplication.Setting.SettingsFinestraDatabase = frm.Impostazioni

        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' after Impostazioni has been read.
        frm.Dispose()

        ' OK here opens the mapping dialog, and OK there opens this dialog again, so the two
        ' alternate until one of them ends with a result other than OK.
        If add Then
            Me.msAddMappingDatabase.PerformClick()
        End If

    End Sub

    ''' <summary>
    ''' Follows the same pattern as the database dialog: the stored mapping settings go in if
    ''' present, come back out whatever the result, and the form is disposed before an OK result
    ''' chains back to the database dialog.
    ''' </summary>
    Private Sub msAddMappingDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msAddMappingDatabase.Click, tsMappingDatabase.Click
        With mLandadorApplication
            Dim formDatabaseMapping As New frmDatabaseMapping(mLandadorApplication)
            If Not .Setting.DatabaseMappingSetting Is Nothing Then
                formDatabaseMapping.Setting = .Setting.DatabaseMappingSetting
            End If
            Dim result As DialogResult = formDatabaseMapping.ShowDialog(Me)
            .Setting.DatabaseMappingSetting = formDatabaseMapping.Setting
            formDatabaseMapping.Dispose()
            If result = DialogResult.OK Then
                Me.msAddDatabase.PerformClick()
            End If
        End With
    End Sub

#Region "Form Menu Aiuto"

    Private Sub msAiutoGuida_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msAiutoGuida.Click
        ' The topic path is the application's HelpPrefix followed by the default page name.
        mLandadorApplication.HTMLHelp.VisualizzaTopic(mLandadorApplication.HelpPrefix & "Default.htm", Nothing)
    End Sub

    ''' <summary>
    ''' The about box is filled from App metadata and the license terms file before ShowAbout
    ''' displays it against this window.
    ''' </summary>
    Private Sub msAiutoAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msAiutoAbout.Click
        Dim f As New frmAbout
        f.LogoImage = AssemblyVersion.LogoAbout
        f.Web = "http://www.company.example"
        f.Email = "info@company.example"
        f.ApplicationName = App.Descrizione
        f.Version = App.VersioneConRevisione
        f.Company = App.Azienda
        f.Copyright = App.Copyright
        f.ByLandador = False
        f.FileInfo = mLandadorApplication.GetLicenseTermsFile
        f.ShowAbout(Me)
    End Sub

    Private Sub msAiutoRegistrazione_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msAiutoRegistrazione.Click
        mLandadorApplication.License.ShowLicenceForm(Me)
    End Sub

    ''' <summary>
    ''' Only switches the tab control to the log page; it does not change the window's visibility or
    ''' state.
    ''' </summary>
    Public Sub ShowLogger()
        TabControl.SelectedTab = tpLog
    End Sub

    Private Sub msAiutoUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msAiutoUpdate.Click
        CheckUpdate.ShowUpdateForm(35, Me)
    End Sub

#End Region

#Region "Form Menu File"

    ''' <summary>
    ''' Shared with the context menu's exit item, and ends through the form's normal Close path
    ''' rather than ending the process directly.
    ''' </summary>
    Private Sub msFileEsci_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msFileEsci.Click, cmNiEsci.Click
        Me.Close()
    End Sub

    Private Sub msFileSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msFileSalva.Click
        fileSalva()
    End Sub

    Private Sub msFileSalvaConNome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msFileSalvaConNome.Click
        fileSalvaConNome()
    End Sub

    ''' <summary>
    ''' Builds a dialog filter from a semicolon-separated list of extensions, one "File ext
    ''' (*.ext)|*.ext|" pair each, then drops the final pipe. For ".mosX" the result is "File mosX
    ''' (*.mosX)|*.mosX". Split always returns at least one element, so the trimming Substring
    ''' always has a character to drop.
    ''' </summary>
    Private Function getExtensionFilter() As String
        Dim sFilter As String = String.Empty
        Dim exts As String() = ".mosX".Split(";"c)
        For i As Integer = 0 To exts.Length - 1
            sFilter &= "File " & exts(i).Substring(1) & " (*" & exts(i) & ")|*" & exts(i) & "|"
        Next
        sFilter = sFilter.Substring(0, sFilter.Length - 1)
        Return sFilter
    End Function

    ''' <summary>
    ''' RestoreDirectory keeps the process's current directory unchanged after browsing. The
    ''' unsaved-changes prompt happens later, in fileApri.
    ''' </summary>
    Private Sub msFileApri_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msFileApri.Click
        Dim s As New System.Windows.Forms.OpenFileDialog
        s.Filter = getExtensionFilter()
        s.Multiselect = False
        s.FilterIndex = 2
        s.RestoreDirectory = True

        ' Starts browsing in the folder of the current project when a file name is set.
        If mNomeFile.IsNotEmptyOrWhiteSpace Then
            s.InitialDirectory = IO.Path.GetDirectoryName(mNomeFile)
        End If
        If s.ShowDialog = DialogResult.OK Then
            Me.fileApri(s.FileName)
        End If
        s = Nothing
    End Sub

    '
    ' New File
    '

    Private Sub msFileNuovo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msFileNuovo.Click
        Me.fileNuovo()
    End Sub

    Private Sub msFileEsportaValori_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msFileEsportaValori.Click
        esportaValori()
    End Sub

    ''' <summary>
    ''' Runs only when checkModificato allows it, that is, when nothing changed, or the user saved,
    ''' or chose to discard the changes.
    ''' </summary>
    Private Sub fileNuovo()
        '
        ' Controllo se è cambiato qualche cosa nella configurazione
        '
        If checkModificato() Then

            ' Empties the old project's connection list while bsConnessione is still bound to it,
            ' before the project object is replaced and updateTV rebinds the source.
            mLandadorApplication.Progetto.Connessioni.RemoveAll()

            mNomeFile = NO_NAME
            mLandadorApplication.VariableProjectName.Value = Risorse.TestiCommon.SenzaNome

            TV.Nodes.Clear()
            AggiornaGrids()

            mLandadorApplication.Progetto = New Driver.Project()

            ' Cleared after the empty project is installed so the next checkModificato does not
            ' prompt for it.
            mLandadorApplication.Modificato = False

            ' Rebuilding from the new, empty project leaves the tree empty and binds bsConnessione
            ' to the new connection list.
            updateTV()

        End If

    End Sub

    ''' <summary>
    ''' Proposes the current folder and the name without its extension, since the filter supplies
    ''' the extension. mNomeFile is updated before writing, so a failed write still leaves the new
    ''' name. A cancelled dialog returns False, which checkModificato passes on to abort a pending
    ''' new or open.
    ''' </summary>
    Private Function fileSalvaConNome() As Boolean
        Dim saveFileDialog As New SaveFileDialog()
        saveFileDialog.Filter = getExtensionFilter()
        saveFileDialog.FilterIndex = 2
        saveFileDialog.RestoreDirectory = True

        If mNomeFile <> NO_NAME Then
            saveFileDialog.InitialDirectory = IO.Path.GetDirectoryName(mNomeFile)
            saveFileDialog.FileName = IO.Path.GetFileNameWithoutExtension(mNomeFile)
        End If

        If saveFileDialog.ShowDialog() = DialogResult.OK Then
            mNomeFile = saveFileDialog.FileName
            Return fileSalva(mNomeFile)
        Else
            saveFileDialog = Nothing
            Return False
        End If
    End Function

    ''' <summary>
    ''' An unnamed project goes through Save As, so a file name is chosen before anything is
    ''' written.
    ''' </summary>
    Private Function fileSalva() As Boolean
        If mNomeFile = NO_NAME Then
            Return fileSalvaConNome()
        Else
            Return fileSalva(mNomeFile)
        End If
    End Function

    ''' <summary>
    ''' On success, sets the displayed project name, clears Modificato and records the file among
    ''' the recent files. Any exception is logged and reported and the method returns False with
    ''' Modificato unchanged, so the user is asked about the changes again later.
    ''' </summary>
    Private Function fileSalva(ByVal file As String) As Boolean
        Try

            mLandadorApplication.Progetto.Save(file)

            mLandadorApplication.VariableProjectName.Value = file

            mLandadorApplication.Modificato = False
            aggiornaFileRecenti(file)

        Catch ex As System.Exception
            mLandadorApplication.Logger.WriteException(ex.ToString, True)

            MessageBox.Show(Risorse.TestiCommon.ErrorWriteFile, "Dlms to Modbus", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Return False

        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns whether the caller may drop the current project. Unmodified returns True at once.
    ''' Yes returns the save result, so a cancelled Save As or a failed write gives False. No falls
    ''' out of the Select and returns True, discarding the changes. Cancel returns False.
    ''' </summary>
    Private Function checkModificato() As Boolean

        If mLandadorApplication.Modificato Then

            Select Case MessageBox.Show(Risorse.TestiCommon.strModifiche, Risorse.TestiCommon.strModifiche2, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)

                Case Windows.Forms.DialogResult.Cancel
                    Return False

                Case Windows.Forms.DialogResult.Yes
                    Return fileSalva()

            End Select

        End If

        Return True

    End Function

    Private Sub fileApri(ByVal f As String)
        If Me.checkModificato Then
            ' Cleared after the user has answered, so the prompt inside fileNuovo is skipped.
            mLandadorApplication.Modificato = False

            Cursor.Current = Cursors.WaitCursor
            fileNuovo()

            '
            ' Legge la configurazione e modifica la window
            '
            If Not leggiFileConfigurazione(f) Then
                ' Cleared again so the reset does not prompt about the half-loaded project.
                mLandadorApplication.Modificato = False
                fileNuovo()
            End If

            ' Rebuilds the tree from whichever project ended up in place, the loaded one or the
            ' empty one.
            updateTV()

            Cursor.Current = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Project.Restore returns a new project that replaces the current one. mNomeFile and the
    ''' displayed name change only after the restore succeeds. Any exception is logged, reported,
    ''' and returned as False so fileApri can reset.
    ''' </summary>
    Private Function leggiFileConfigurazione(ByVal file As String) As Boolean
        With mLandadorApplication
            Try

                .Progetto = Landador.Driver.Project.Restore(file)
                mNomeFile = file

                .VariableProjectName.Value = file
                .Modificato = False

                aggiornaFileRecenti(file)

                ' Re-applied after the project object has changed.
                updateDateTimeFormat()

                .Logger.WriteInfo(Risorse.TestiCommon.ProjectLoad.FormatWith(file), True)

                Return True
            Catch ex As Exception
                .Logger.WriteError(ex.ToString, True)

                MessageBox.Show(Risorse.TestiCommon.ErrorReadFile, "Dlms to Modbus", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        End With
    End Function

#End Region

#Region "Form Menu Edit"

    ''' <summary>
    ''' Acts on the focused control: the tree opens the dialog for its selected node, and each grid
    ''' opens the properties for the top row of its selection. Any other control does nothing.
    ''' </summary>
    Private Sub msEditProprietà_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msEditProprietà.Click
        If Me.ActiveControl Is TV Then
            TV_Proprietà()
        ElseIf Me.ActiveControl Is grdVariabili Then
            varPropertyFromRow(grdVariabili.Selection.TopRow())
        ElseIf Me.ActiveControl Is grdConnessioni Then
            connPropertyFromRow(grdConnessioni.Selection.TopRow())
        ElseIf Me.ActiveControl Is grdDisp Then
            dispPropertyFromRow(grdDisp.Selection.TopRow())
        End If
    End Sub

    ''' <summary>
    ''' The target is chosen by the focused control's Name string, so renaming a control drops it
    ''' from this Select. In the grids, rows go from BottomRow up to TopRow, so each removal only
    ''' shifts entries after the rows still to be visited. Any exception is logged without a
    ''' message, and Modificato stays unset if the exception comes before the assignment.
    ''' </summary>
    Private Sub msEditElimina_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msEditElimina.Click
        Dim sel As CellRange
        Dim i As Integer

        Try
            Select Case Me.ActiveControl.Name
                Case "TV"
                    Dim ActNode As TreeNode = TV.SelectedNode
                    ' With no selection, nothing is removed and the project stays unmodified.
                    If ActNode Is Nothing Then
                        Exit Sub
                    End If

                    If IsNodoConnessione(ActNode) Then
                        eliminaConnessione(CType(ActNode, NodoConnessione))
                        ' Grids are refreshed here only when the last connection is gone.
                        If TV.Nodes.Count = 0 Then
                            AggiornaGrids()
                        End If
                    Else
                        eliminaDispositivo(CType(ActNode, NodoDispositivo))

                    End If
                    mLandadorApplication.Modificato = True

                Case "grdVariabili"
                    sel = grdVariabili.Selection
                    If sel.IsValid Then
                        Dim v As Variabile
                        For i = sel.BottomRow To sel.TopRow Step -1
                            v = Me.getVarFromGrid(i)
                            With v.Dispositivo
                                ' A variable is dropped from mVariabili when present there, and
                                ' always from its own device's list through its Dispositivo
                                ' back-reference.
                                If mVariabili.Contains(v) Then
                                    mVariabili.Remove(v)
                                End If
                                .Variabili.Remove(v)
                            End With
                        Next
                    End If

                    bsVariabile.ResetBindings(False)

                    mLandadorApplication.Modificato = True

                Case "grdDisp"
                    sel = Me.grdDisp.Selection
                    If sel.IsValid Then
                        For i = sel.BottomRow To sel.TopRow Step -1
                            ' Each row's device is mapped back to its tree node so that the model
                            ' and the tree lose it together.
                            eliminaDispositivo(GetNodoDispositivo(Me.getDispFromGrid(i)))
                        Next
                    End If

                    bsDispositivo.ResetBindings(False)

                    mLandadorApplication.Modificato = True

                Case "grdConnessioni"
                    ' The selected rows' connections go as in the tree's branch above, from the
                    ' bottom row up.
                    sel = grdConnessioni.Selection
                    If sel.IsValid Then
                        For i = sel.BottomRow To sel.TopRow Step -1
                            eliminaConnessione(GetNodoConnessione(getConnFromGrid(i)))
                        Next
                    End If

                    AggiornaGrids()

                    mLandadorApplication.Modificato = True
            End Select
        Catch ex As System.Exception
            mLandadorApplication.Logger.WriteException(ex.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' Always takes the first child, because eliminaDispositivo removes that node and the next one
    ''' moves up. The For bound is evaluated once at the start, so three devices mean three passes.
    ''' The tags are removed before the connection leaves the project and the tree.
    ''' </summary>
    Private Sub eliminaConnessione(ByVal nconn As NodoConnessione)
        For i = 0 To nconn.Nodes.Count - 1
            eliminaDispositivo(CType(nconn.Nodes(0), NodoDispositivo))
        Next
        nconn.Connessione.RemoveTags()
        mLandadorApplication.Progetto.Connessioni.Remove(nconn.Connessione)
        TV.Nodes.Remove(nconn)
    End Sub

    ''' <summary>
    ''' Uses the device's Connessione back-reference to remove it from the model, so that reference
    ''' must be set; AddConnessione, AddDispositivo and updateTV set it. Then the node is removed
    ''' from its parent's node collection.
    ''' </summary>
    Private Sub eliminaDispositivo(ByVal nodoDisp As NodoDispositivo)
        Dim disp As Dispositivo = nodoDisp.Dispositivo
        disp.Connessione.Dispositivi.Remove(disp)
        nodoDisp.Parent.Nodes.Remove(nodoDisp)
    End Sub

    Private Sub msEditCopia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msEditCopia.Click
        ' The clipboard is emptied first, so a failed copy or a focus with nothing to copy leaves
        ' it empty. Each copy comes from a single source, so every item in it is of the same kind.
        mAppunti.Clear()

        Try
            Select Case Me.getSelectedControl
                Case SelectedControl.TV_Connection
                    Dim nodo As NodoConnessione = CType(TV.SelectedNode, NodoConnessione)
                    ' Deep clones keep later edits to the originals out of the clipboard.
                    mAppunti.Add(nodo.Connessione.DeepClone)

                Case SelectedControl.TV_Device
                    Dim nodo As NodoDispositivo = CType(TV.SelectedNode, NodoDispositivo)
                    mAppunti.Add(nodo.Dispositivo.DeepClone)

                Case SelectedControl.DeviceVar
                    Dim v As Variabile()
                    v = Me.SelectedVars
                    For i As Integer = 0 To v.Length - 1
                        mAppunti.Add(v(i).DeepClone)
                    Next

                Case SelectedControl.ConnDevice
                    Dim d As Dispositivo()
                    d = Me.SelectedDisp
                    For i As Integer = 0 To d.Length - 1
                        mAppunti.Add(d(i).DeepClone)
                    Next

            End Select
        Catch ex As System.Exception
            mLandadorApplication.Logger.WriteException(ex.ToString, True)
        End Try

        ' Refreshes the Edit menu to reflect the new clipboard contents.
        aggiornaMenuEdit()
    End Sub

    ''' <summary>
    ''' Runs only when the variable grid has a valid selection; then copy and delete each pick their
    ''' own target from the control that has focus.
    ''' </summary>
    Private Sub msEditTaglia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msEditTaglia.Click
        If grdVariabili.Selection.IsValid Then
            msEditCopia_Click(Nothing, Nothing)
            msEditElimina_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub msEditIncolla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msEditIncolla.Click
        If mAppunti.Count = 0 Then Exit Sub
        If TV.SelectedNode Is Nothing Then Exit Sub

        Try
            Dim disp As Dispositivo
            Dim conn As Connessione

            ' The type name of the first item selects the branch; the same kind for every item is
            ' guaranteed by the copy handler.
            Select Case mAppunti(0).GetType.Name
                Case "Connessione"
                    ' Cloned again so the same clipboard can be pasted any number of times. Only
                    ' the first connection is pasted, renamed so it is unique in the project.
                    conn = TryCast(mAppunti(0), Connessione).DeepClone
                    conn.Name = mLandadorApplication.Progetto.GetUniqueConnName(conn.Name)
                    AddConnessione(conn)

                Case "Dispositivo"
                    ' Pasted devices go to the selected connection, or to the parent connection of
                    ' a selected device.
                    If IsNodoConnessione(TV.SelectedNode) Then
                        conn = CType(TV.SelectedNode, NodoConnessione).Connessione
                    Else
                        conn = CType(TV.SelectedNode.Parent, NodoConnessione).Connessione
                    End If
                    For Each item As Object In mAppunti
                        disp = TryCast(item, Dispositivo).DeepClone
                        disp.Name = conn.GetUniqueDispName(disp.Name)
                        AddDispositivo(conn, disp)
                    Next

                Case "Variabile"
                    Dim v As Variabile = Nothing
                    ' Variables can be pasted only onto a device node.
                    If IsNodoConnessione(TV.SelectedNode) Then Exit Sub
                    disp = CType(TV.SelectedNode, NodoDispositivo).Dispositivo
                    For Each item As Object In mAppunti
                        v = CType(item, Variabile).DeepClone
                        v.Name = disp.GetUniqueVarName(v.Name)
                        disp.Variabili.Add(v)
                    Next
                    bsVariabile.ResetBindings(False)
                    ' Selects the last pasted variable; the grid row is the variable's Index plus
                    ' one.
                    If v IsNot Nothing AndAlso v.Index <> -1 Then
                        gridSelection(v.Index + 1)
                    End If

                Case Else
                    Exit Sub
            End Select
        Catch ex As System.Exception
            mLandadorApplication.Logger.WriteException(ex.ToString, True)
            Exit Sub
        End Try

        ' Reached only when a branch completed without an exception; the early Exit Sub paths
        ' leave the flag unchanged.
        mLandadorApplication.Modificato = True

    End Sub

    ''' <summary>
    ''' Adds the connection to the model first, then builds its tree branch. Each device's
    ''' back-reference is set to this connection, which eliminaDispositivo and AddDispositivo rely
    ''' on.
    ''' </summary>
    Public Sub AddConnessione(ByVal conn As Connessione)
        mLandadorApplication.Progetto.Connessioni.Add(conn)
        Dim disp As Dispositivo
        Dim nodoConn As NodoConnessione = New NodoConnessione(conn)
        Dim nodoDisp As NodoDispositivo
        TV.Nodes.Add(nodoConn)
        For Each disp In conn.Dispositivi
            disp.Connessione = conn
            nodoDisp = New NodoDispositivo(disp)
            nodoConn.Nodes.Add(nodoDisp)
        Next
        nodoConn.Expand()
        AggiornaGrids()
    End Sub

    ''' <summary>
    ''' The back-reference must be assigned before GetNodoConnessione, since the tree node is looked
    ''' up through disp.Connessione.
    ''' </summary>
    Public Sub AddDispositivo(ByVal conn As Connessione, ByVal disp As Dispositivo)
        conn.Dispositivi.Add(disp)
        disp.Connessione = conn
        Dim nodoDisp As NodoDispositivo = New NodoDispositivo(disp)
        Dim n As NodoConnessione = Me.GetNodoConnessione(disp.Connessione)
        n.Nodes.Add(nodoDisp)
        nodoDisp.Expand()
        n.Expand()
        bsDispositivo.ResetBindings(False)
        AggiornaGrids()
    End Sub

    ''' <summary>
    ''' Maps the focus to a SelectedControl value. The tree is tested with ContainsFocus, so focus
    ''' on a child of the tree also counts, while the grids are compared with ActiveControl. The
    ''' connection grid and other controls map to None, so copy does nothing there.
    ''' </summary>
    Private Function getSelectedControl() As SelectedControl
        If TV.ContainsFocus Then
            If TV.SelectedNode Is Nothing Then Return SelectedControl.None
            If IsNodoConnessione(TV.SelectedNode) Then
                Return SelectedControl.TV_Connection
            Else
                Return SelectedControl.TV_Device
            End If
        ElseIf Me.ActiveControl Is grdVariabili Then
            Return SelectedControl.DeviceVar
        ElseIf Me.ActiveControl Is grdDisp Then
            Return SelectedControl.ConnDevice
        Else
            Return SelectedControl.None
        End If
    End Function

#End Region

#Region "Form Menu Strumenti"

    Private Sub msStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStart.Click
        ' The menu's Start always uses the Polling task, which the simulation check in
        ' startConnection never blocks.
        startConnection(Connessione.TaskType.Polling)
    End Sub

    Private Sub startConnection(ByVal task As Connessione.TaskType)
        ' Starting is skipped while simulation is checked, unless the task is Polling.
        If msStrumentiSimulation.Checked = False OrElse task = Connessione.TaskType.Polling Then

            ' With no connections, nothing starts and only an information message is shown.
            If mLandadorApplication.Progetto.Connessioni.Count > 0 Then

                Cursor.Current = Cursors.WaitCursor

                ' The running flag and the license check are set before any connection is opened.
                mLandadorApplication.DriverAvviato = True
                mLandadorApplication.License.LicenseControl(True)
                mLandadorApplication.Logger.WriteInfo(Risorse.TestiCommon.strOPCServer2 & App.VersioneConRevisione, True)

                For Each c As Landador.Driver.Connessione In mLandadorApplication.Progetto.Connessioni
                    ' Each connection gets the simulation flag and the task before Connetti is
                    ' called.
                    c.IsSimulation = msStrumentiSimulation.Checked
                    c.TaskConn = task
                    c.Connetti()
                Next

                mLandadorApplication.Progetto.Slaves.ConnectAll()

                mLandadorApplication.Progetto.DatabaseProject.ConnectAll()

                ' The scheduler is enabled only after all connections, slaves and databases have
                ' been asked to connect.
                mLandadorApplication.SchedulerEnabled = True

                Me.aggiornaMenu()

                AggiornaGrids()

                Cursor.Current = Cursors.Default

            Else
                MsgBox(Risorse.TestiCommon.strConnessione1, CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Information, MsgBoxStyle), Nothing)
            End If

        End If
    End Sub

    Private Sub msStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStop.Click
        ' Only this handler turns the scheduler off. StopRunning called through ILandadorFormMain
        ' leaves SchedulerEnabled unchanged.
        mLandadorApplication.SchedulerEnabled = False
        StopRunning()
    End Sub

    ''' <summary>
    ''' Disconnects in the reverse of the start order: databases, then slaves, then connections. The
    ''' license control and the running flag are switched off before any disconnection, and the
    ''' status form is closed last.
    ''' </summary>
    Public Sub StopRunning() Implements ILandadorFormMain.StopRunning

        mLandadorApplication.Logger.WriteInfo(Risorse.TestiCommon.StopComunicazione, True)
        mLandadorApplication.License.LicenseControl(False)

        Cursor.Current = Cursors.WaitCursor

        mLandadorApplication.DriverAvviato = False

        '
        'disconnessione database
        '
        mLandadorApplication.Progetto.DatabaseProject.DisconnectAll()
        '
        ' Disconnessione slaves modbus
        '
        mLandadorApplication.Progetto.Slaves.DisconnectAll()
        '
        ' Disconnessione delle connessioni
        '
        For Each c As Landador.Driver.Connessione In mLandadorApplication.Progetto.Connessioni
            c.Disconnetti()
        Next

        mLandadorApplication.Logger.WriteInfo(Risorse.TestiCommon.strOPCServer4, True)

        Me.aggiornaMenu()
        AggiornaGrids()
        Cursor.Current = Cursors.Default

        mStatusForm.Close()

    End Sub

    ''' <summary>
    ''' The grids and the date-time format are refreshed afterwards so they pick up whatever the
    ''' options dialog changed.
    ''' </summary>
    Private Sub msStrumentiOpzioni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStrumentiOpzioni.Click
        Dim f As New frmOpzioni(mLandadorApplication)
        f.ShowDialog(Me)

        AggiornaGrids()
        updateDateTimeFormat()

    End Sub

    Private Sub msStrumentiOpzioniOPC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStrumentiOpzioniOPC.Click

    End Sub

    Private Sub msStrumentiOpzioniDebug_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStrumentiOpzioniDebug.Click

        ' Opens the logger's settings form with the help system and prefix, passing True for each
        ' of its flag arguments.
        mLandadorApplication.Logger.ShowSettingForm(Me, mLandadorApplication.HTMLHelp, True, True, True, True, True, True, mLandadorApplication.HelpPrefix)

    End Sub

    Private Sub msStrumentiConfigServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStrumentiConfigServer.Click

    End Sub

    Private Sub msStrumentiSchedulazioni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStrumentiSchedulazioni.Click
        Dim f As New frmSchedules(mLandadorApplication)
        f.ShowDialog(Me)
    End Sub


    Private Sub msStrumentiAvvio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStrumentiAvvio.Click
        ' Turning start-up on also turns on the last-project option, and the handler below clears
        ' start-up when last-project is turned off. Through these two handlers, start-up is
        ' checked only while last-project is checked.
        msStrumentiAvvio.Checked = Not msStrumentiAvvio.Checked
        If msStrumentiAvvio.Checked Then
            msStrumentiUltimoProgetto.Checked = True
        End If
    End Sub

    Private Sub msStrumentiUltimoProgetto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStrumentiUltimoProgetto.Click
        msStrumentiUltimoProgetto.Checked = Not msStrumentiUltimoProgetto.Checked
        If Not msStrumentiUltimoProgetto.Checked Then
            msStrumentiAvvio.Checked = False
        End If
    End Sub

    Private Sub msStrumentiExitWithNoClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStrumentiExitWithNoClient.Click

        ' This option is written to the settings at once; the reduced and simulation items below
        ' only toggle their check state, and startConnection reads the simulation state.
        msStrumentiExitWithNoClient.Checked = Not msStrumentiExitWithNoClient.Checked
        mLandadorApplication.Setting.ExitWithNoClient = msStrumentiExitWithNoClient.Checked

    End Sub

    Private Sub msStrumentiRidotto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStrumentiRidotto.Click
        msStrumentiRidotto.Checked = Not msStrumentiRidotto.Checked
    End Sub

    Private Sub msStrumentiSimulation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStrumentiSimulation.Click
        msStrumentiSimulation.Checked = Not msStrumentiSimulation.Checked

    End Sub

    Private Sub msStrumentiTopMost_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStrumentiTopMost.Click
        msStrumentiTopMost.Checked = Not msStrumentiTopMost.Checked
        ' The window's TopMost follows the check mark.
        Me.TopMost = msStrumentiTopMost.Checked
    End Sub

#End Region

#End Region

#Region "TV functions"

    ''' <summary>
    ''' Rebuilds the whole tree from the model between BeginUpdate and EndUpdate, so the tree is not
    ''' redrawn after every node. Each device's back-reference is restored while its node is added.
    ''' The first connection is then selected.
    ''' </summary>
    Private Sub updateTV()
        TV.BeginUpdate()

        TV.Nodes.Clear()
        Dim nodoConn As TreeNode
        Dim nodoDisp As TreeNode
        Dim c As Connessione
        Dim d As Dispositivo
        For Each c In mLandadorApplication.Progetto.Connessioni
            nodoConn = New NodoConnessione(c)
            TV.Nodes.Add(nodoConn)
            For Each d In c.Dispositivi
                nodoDisp = New NodoDispositivo(d)
                d.Connessione = c
                nodoConn.Nodes.Add(nodoDisp)
            Next
        Next

        TV.EndUpdate()
        TV.ExpandAll()

        If TV.Nodes.Count > 0 Then
            TV.SelectedNode = TV.Nodes(0)
        End If

        ' Clearing the DataSource before assigning the list again makes the binding source rebind
        ' even when the list is the same object.
        bsConnessione.DataSource = Nothing
        bsConnessione.DataSource = mLandadorApplication.Progetto.Connessioni

    End Sub

    ''' <summary>
    ''' A connection node opens the connection dialog on that node; a device node opens the device
    ''' form with its parent connection. Nothing happens without a selection, and mClicks is reset
    ''' after the dialog closes.
    ''' </summary>
    Private Sub TV_Proprietà()

        Dim myNodeTV As TreeNode = TV.SelectedNode

        If myNodeTV Is Nothing Then Exit Sub

        If (IsNodoConnessione(myNodeTV)) Then
            Dim f As New frmConnessioni(mLandadorApplication, CType(myNodeTV, NodoConnessione))
            f.ShowDialog(Me)
        Else
            showFormDispositivo(CType(myNodeTV.Parent, NodoConnessione), CType(myNodeTV, NodoDispositivo))
        End If
        mClicks = 0

    End Sub

#End Region

End Class
End Namespace
