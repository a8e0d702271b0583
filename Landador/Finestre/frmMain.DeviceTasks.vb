' The main window's partial class sets the window's colours, saves settings on close, keeps the
' menus, toolbar and context items in step with the driver state and the focused control, switches
' the UI language, and runs one-off reads against the device selected in the tree. Most state
' lives on mLandadorApplication, and its DriverAvviato flag decides which editing commands are
' offered. Each device read follows the same order: set the connection's SelectedDeviceIndex to
' the node's index, show the log tab, call startConnection with a task type, show mStatusForm,
' call msStop_Click, then reset the index to -1. The results are read only after the status
' window's Show call returns.
Imports System.ComponentModel
Imports System.Threading
Imports System.Globalization
Imports C1.Win.FlexGrid
Imports Landador.Controlli
Imports Landador.Controlli.Drawing.Colors
Imports Landador.Controlli.Renderer
Imports Landador.Risorse
Imports Landador.Extensions

Namespace Finestre
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
    Implements Landador.ILandadorFormMain
    ''' <summary>
    ''' The shared ToolStrip renderer is set first because the next line casts
    ''' ToolStripManager.Renderer to Office2007Renderer, and DirectCast throws if that renderer is
    ''' of another type. The status strip gets its own renderer with AlterColor off, and its three
    ''' labels take that renderer's OverrideColor.
    ''' </summary>
    Private Sub rendering()
        Controlli.Renderer.Utils.SetManagerRenderer(Controlli.Renderer.Utils.RendererType.Office2007)
        Dim managerRenderer As Office2007Renderer = DirectCast(ToolStripManager.Renderer, Office2007Renderer)
        Dim myRender As Office2007Renderer = New Office2007Renderer
        myRender.AlterColor = False
        SS.Renderer = myRender
        slOra.ForeColor = myRender.OverrideColor
        slData.ForeColor = myRender.OverrideColor
        slVer.ForeColor = myRender.OverrideColor

        ' Colours come from the toolstrip's top background colour; the splitter uses the darker
        ' shade from DarkColor with 30.
        Dim bc As Color = managerRenderer.Toolstrip.BackgroundTop
        Dim mainPanelColor As Color = DarkColor(bc, 15)
        Dim dividerColor As Color = DarkColor(bc, 30)

        Splitter.BackColor = dividerColor

        ' The empty area below the rows of each grid is painted in the system window colour rather
        ' than the themed one.
        grdConnessioni.Styles.EmptyArea.BackColor = SystemColors.Window
        grdDisp.Styles.EmptyArea.BackColor = SystemColors.Window
        grdVariabili.Styles.EmptyArea.BackColor = SystemColors.Window

        Me.BackColor = bc
        mnuStrip.BackColor = bc
        SS.BackColor = bc
        For Each tp As TabPage In TabControl.TabPages
            tp.BackColor = bc
        Next
        LogControl.HeaderBackColor = ListViewEx.DefaultHeaderBackColor

    End Sub
    ''' <summary>
    ''' Copies the project's date-time format into the logger (the DateTimeMs variant) and the
    ''' format's index into the saved settings.
    ''' </summary>
    Private Sub UpdateDateTimeFormat() Implements ILandadorFormMain.UpdateDateTimeFormat
        With mLandadorApplication
            .Logger.DateTimeFormat = .Progetto.OpzioniProgetto.DateTimeFormat.DateTimeMs
            .Setting.DateTimeFormat.Index = .Progetto.OpzioniProgetto.DateTimeFormat.Index
        End With
    End Sub

    Private Sub frm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' When checkModificato returns False the close is cancelled and nothing is saved.
        If Not checkModificato() Then
            e.Cancel = True
            Exit Sub
        End If
        With mLandadorApplication.Setting
            .SettingsLog = mLandadorApplication.Logger.Impostazioni
            ' The window layout is written back only when mSettingsReaded is set; the log
            ' settings, recent files and Tools menu check states are always saved.
            If mSettingsReaded Then
                .SettingsFinestra = Impostazioni
            End If
            .FileRecenti = FileRecenti
            .Avviato = msStrumentiAvvio.Checked
            .CaricaUltimaConf = msStrumentiUltimoProgetto.Checked
            .AvviaRidotto = msStrumentiRidotto.Checked
            .Simulation = msStrumentiSimulation.Checked
            .TopMost = msStrumentiTopMost.Checked
            .Save(mLandadorApplication.FileImpostazioni)
        End With
        ' With res at 0, the first branch exits when the driver is stopped; when the driver is
        ' running, Stop is pressed instead. A positive res cancels this close, sets Chiusura and
        ' starts the close timer, so the tick handler decides later.
        Dim res As Integer = 0
        If res = 0 AndAlso Not mLandadorApplication.DriverAvviato Then
            ' Mono's Application.Exit raises this Closing event again: exit only once.
            Static exiting As Boolean
            If Not exiting Then exiting = True : Application.Exit()
        Else
            If mLandadorApplication.DriverAvviato Then msStop.PerformClick()
            If res > 0 Then
                mTimerChiusura = New System.Windows.Forms.Timer()
                mTimerChiusura.Interval = IntervalTimerChiusura
                mLandadorApplication.Chiusura = True
                e.Cancel = True
                mTimerChiusura.Start()
            End If
        End If
    End Sub
    Private Sub TimerChiusura_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mTimerChiusura.Tick
        ' The timer is stopped first, so each Start gives a single tick.
        mTimerChiusura.Stop()
        ' With Chiusura set, the user confirms the exit; answering No clears the flag and the
        ' window stays open. Without the flag the application exits without asking.
        If mLandadorApplication.Chiusura Then
            If MsgBox(TestiCommon.strOPC1, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, TestiCommon.strOPCServer3) = vbYes Then
                Application.Exit()
            End If
            mLandadorApplication.Chiusura = False
        Else
            Application.Exit()
        End If


    End Sub
    ''' <summary>
    ''' Every command that creates or changes connections, devices or variables is enabled only
    ''' while the driver is stopped, and Start and Stop swap visibility. The edit commands are then
    ''' recomputed because they depend on the same flag.
    ''' </summary>
    Private Sub aggiornaMenu()
        With mLandadorApplication
            msStart.Visible = Not .DriverAvviato
            msStop.Visible = .DriverAvviato

            tsStart.Enabled = Not .DriverAvviato
            tsStop.Enabled = .DriverAvviato

            msFileNuovo.Enabled = Not .DriverAvviato
            msFileApri.Enabled = Not .DriverAvviato

            tsNuovo.Enabled = Not .DriverAvviato
            tsApri.Enabled = Not .DriverAvviato

            msStrumentiSimulation.Enabled = Not .DriverAvviato

            tsConnessione.Enabled = Not .DriverAvviato
            tsDispositivo.Enabled = Not .DriverAvviato

            cmConnessione.Enabled = Not .DriverAvviato
            cmDispositivo.Enabled = Not .DriverAvviato

            tsVariabile.Enabled = Not .DriverAvviato
            cmVariabile.Enabled = Not .DriverAvviato

            msAddConnessione.Enabled = Not .DriverAvviato
            msAddDispositivo.Enabled = Not .DriverAvviato
            msAddVariabile.Enabled = Not .DriverAvviato
        End With

        aggiornaMenuEdit()
    End Sub
    ''' <summary>
    ''' Decides from the focused control whether cut, copy, delete and properties apply, and which
    ''' device the object-list and load-profile context entries refer to. Only the tree, the
    ''' variable grid and the device grid yield a device; the connection grid enables actions
    ''' without one. Any exception is logged rather than thrown to the UI event that called it.
    ''' </summary>
    Private Sub aggiornaMenuEdit()
        Try
            Dim enableAction As Boolean
            Dim disp As Driver.Dispositivo = Nothing
            ' In the tree, any selected node enables actions, but only a device node supplies a
            ' device.
            If ActiveControl Is TV Then
                enableAction = TV.SelectedNode IsNot Nothing
                If enableAction AndAlso IsNodoDispositivo(TV.SelectedNode) Then
                    disp = DirectCast(TV.SelectedNode, NodoDispositivo).Dispositivo
                End If
            ElseIf ActiveControl Is grdConnessioni Then
                enableAction = (grdConnessioni.Selection.IsValid)
            ElseIf ActiveControl Is grdVariabili Then
                enableAction = grdVariabili.Selection.IsValid
                ' The device is taken from the grid's current row, and it decides whether the object
                ' list and load profile entries are offered.
                If enableAction Then disp = getVarFromGrid(grdVariabili.Row).Dispositivo
            ElseIf ActiveControl Is grdDisp Then
                enableAction = grdDisp.Selection.IsValid
                If enableAction Then disp = getDispFromGrid(grdDisp.Row)
            Else
                enableAction = False
            End If
            Dim enableProfileDlms As Boolean = False
            Dim enableObjectList As Boolean = False
            ' Only DLMS devices offer these entries. Load profile needs a non-empty
            ' GenericProfileList and a connection that is not in simulation; object list needs a
            ' non-empty ObjectList. Example: a DLMS device with profiles on a simulated connection
            ' shows the object list but not load profile.
            If disp IsNot Nothing Then
                If disp.ProtocolType = Driver.ProtocolType.DLMS Then
                    enableProfileDlms = (disp.GenericProfileList.Count > 0 AndAlso Not disp.Connessione.IsSimulation)
                    enableObjectList = disp.ObjectList.Count > 0
                End If
            End If

            cmListaOggetti.Visible = False
            cmLoadProfile.Visible = False
            ' While the driver runs, all cut, copy, paste, delete and mapping commands are off and
            ' value export is on. The object-list entry stays hidden, and only the load-profile
            ' entry can still appear.
            If mLandadorApplication.DriverAvviato Then
                cmLoadProfile.Visible = enableProfileDlms
                msFileEsportaValori.Enabled = True
                msEditTaglia.Enabled = False
                msEditCopia.Enabled = False
                msEditIncolla.Enabled = False
                msEditElimina.Enabled = False
                tsTaglia.Enabled = False
                tsCopia.Enabled = False
                tsIncolla.Enabled = False
                tsElimina.Enabled = False
                cmTaglia.Enabled = False
                cmCopia.Enabled = False
                cmIncolla.Enabled = False
                cmElimina.Enabled = False
                msAddMapping.Enabled = False
                tsMapping.Enabled = False
            Else
                cmListaOggetti.Visible = enableObjectList
                cmLoadProfile.Visible = enableProfileDlms
                msEditTaglia.Enabled = enableAction
                tsTaglia.Enabled = enableAction
                cmTaglia.Enabled = enableAction
                msEditCopia.Enabled = enableAction
                tsCopia.Enabled = enableAction
                cmCopia.Enabled = enableAction

                Dim enableIncolla As Boolean = False
                ' Paste depends on the exact runtime type of the first clipboard item. A variable
                ' can be pasted only when the tree or the variable grid has focus and the tree's
                ' selected node is a device node; a device or connection can always be pasted.
                ' Example: a copied variable, the variable grid focused and a connection selected
                ' in the tree leave paste disabled.
                If mAppunti.Count > 0 Then
                    If mAppunti.Item(0).GetType Is GetType(Driver.Variabile) Then
                        If ActiveControl Is TV OrElse ActiveControl Is grdVariabili Then
                            enableIncolla = IsNodoDispositivo(TV.SelectedNode)
                        End If
                    ElseIf mAppunti.Item(0).GetType Is GetType(Driver.Dispositivo) OrElse _
                        mAppunti.Item(0).GetType Is GetType(Driver.Connessione) Then
                        enableIncolla = True
                    End If
                End If

                msEditIncolla.Enabled = enableIncolla
                tsIncolla.Enabled = enableIncolla
                cmIncolla.Enabled = enableIncolla

                msEditElimina.Enabled = enableAction
                tsElimina.Enabled = enableAction
                cmElimina.Enabled = enableAction

                msAddMapping.Enabled = True
                tsMapping.Enabled = True
            End If

            ' Properties follows enableAction whether or not the driver is running.
            msEditProprietà.Enabled = enableAction
            tsProperty.Enabled = enableAction
            cmProprietà.Enabled = enableAction

        Catch ex As Exception
            mLandadorApplication.Logger.WriteException(ex.ToString, True)
        End Try

    End Sub
    ''' <summary>
    ''' The edit commands are recomputed whenever the Edit menu or the tree's context menu opens and
    ''' whenever focus moves between the tree, the grids or their tab pages.
    ''' </summary>
    Private Sub eventiRicalcolaMenuEdit(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles msEdit.DropDownOpening, _
                cmsTV.Opening, _
                TV.Enter, TV.Leave, _
                grdVariabili.Enter, grdDisp.Enter, grdConnessioni.Enter, _
                tpVariabili.Enter, tpDispositivi.Enter, tpConnessioni.Enter
        aggiornaMenuEdit()
    End Sub
    Private Sub cmListaOggetti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmListaOggetti.Click
        ShowObjectList()
    End Sub
    Private Sub cmLoadProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmLoadProfile.Click
        GenericProfileDlms()
    End Sub

    ''' <summary>
    ''' The root node is looked up by the connection's name used as the node key; the string indexer
    ''' gives Nothing when no key matches. The CType throws if the node found is not a
    ''' NodoConnessione.
    ''' </summary>
    Public Function GetNodoConnessione(ByVal conn As Driver.Connessione) As NodoConnessione
        Dim node As TreeNode = TV.Nodes(conn.Name)
        If node Is Nothing Then
            Return Nothing
        End If
        Return CType(node, NodoConnessione)
    End Function
    ''' <summary>
    ''' A two-level lookup: the connection's root node by name, then the device's child node by name
    ''' under it. A device without a connection, or a missing node at either level, returns Nothing.
    ''' </summary>
    Public Function GetNodoDispositivo(ByVal disp As Driver.Dispositivo) As NodoDispositivo
        If disp.Connessione IsNot Nothing Then
            Dim node As TreeNode = TV.Nodes(disp.Connessione.Name)
            If node IsNot Nothing Then
                node = node.Nodes(disp.Name)
                If node IsNot Nothing Then
                    Return CType(node, NodoDispositivo)
                End If
            End If
        End If
        Return Nothing
    End Function

    Private Sub msStrumentiXX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStrumentiItaliano.Click, msStrumentiInglese.Click
        ' The window settings are captured before the switch and assigned back afterwards, so the
        ' layout reapplied from resources while the language changes is replaced by the captured
        ' one.
        Dim imp As ImpostazioniFinestra = Impostazioni
        If sender Is msStrumentiItaliano Then
            SetLanguage(Languages.Italiano)
        Else
            SetLanguage(Languages.Inglese)
        End If
        Impostazioni = imp
    End Sub
    ''' <summary>
    ''' The culture, resources, icons and grid resources are reapplied only when the language really
    ''' changes. The title, menu checks, captions, menus and grids are refreshed on every call.
    ''' </summary>
    Private Sub SetLanguage(ByVal lang As Languages)
        If mLandadorApplication.Language <> lang Then
            If lang = Languages.Inglese Then
                Utils.CultureManager.ApplicationUICulture = New CultureInfo("en")
            Else
                Utils.CultureManager.ApplicationUICulture = New CultureInfo("it-IT")
            End If
            mLandadorApplication.Language = lang
            setResourcesCulture()

            For Each tsi As ToolStripItem In mnuStrip.Items
                ' Each top-level menu item is cast to ToolStripMenuItem, so the main menu may hold
                ' only that kind of item; only the first level of drop-down items gets its image
                ' key reapplied.
                For Each tsi0 As ToolStripItem In DirectCast(tsi, ToolStripMenuItem).DropDownItems
                    MyImageList1.SetImageKeyTSI(tsi0, MyImageList1.GetImageKeyTSI(tsi0))
                Next
            Next

            For Each tsi As ToolStripItem In ts.Items
                MyImageList1.SetImageKeyTSI(tsi, MyImageList1.GetImageKeyTSI(tsi))
            Next
            NI.Text = Landador.Configurazione.App.Descrizione

            For Each item As ToolStripItem In cmNI.Items
                MyImageList1.SetImageKeyTSI(item, MyImageList1.GetImageKeyTSI(item))
            Next

            Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(frmMain))

            ' Grid resources for the new culture are applied between BeginInit and EndInit, so
            ' each grid takes the new layout in one step.
            grdVariabili.BeginInit()
            grdDisp.BeginInit()
            resources.ApplyResources(grdVariabili, "grdVariabili")
            resources.ApplyResources(grdDisp, "grdDisp")
            grdVariabili.EndInit()
            grdDisp.EndInit()
        End If

        Dim aboutSuffix As String = Landador.Configurazione.App.Descrizione & " ..."
        ' The suffix is appended only when the text does not already end with it, so repeated
        ' calls leave the About entry unchanged.
        If Not msAiutoAbout.Text.EndsWith(aboutSuffix, StringComparison.Ordinal) Then msAiutoAbout.Text += aboutSuffix
        MyImageList1.SetImageKeyTSI(msAiutoAbout, "AppIcon")

        SetText()
        ' The asterisk marks unsaved changes; SetText sets the plain title first.
        If mLandadorApplication.Modificato Then Text = Text & "*"

        msStrumentiInglese.Checked = (mLandadorApplication.Language = Languages.Inglese)
        msStrumentiItaliano.Checked = Not msStrumentiInglese.Checked

        setGridCaptionName()
        loadMenuIcons(True)

        aggiornaMenu()
        AggiornaGrids()
        TV.ExpandAll()

        ' These two Tools entries are hidden again after every language change.
        msStrumentiConfigServer.Visible = False
        msStrumentiOpzioniOPC.Visible = False
    End Sub
    Private Sub setResourcesCulture()
        ' Reads the thread's current UI culture, so this must run after CultureManager has set
        ' ApplicationUICulture, as SetLanguage does.
        Dim ci As CultureInfo = Thread.CurrentThread.CurrentUICulture
        TestiApp.Culture = ci
        Language.SetUtilityLanguage(ci)
        OPCError.Culture = ci
    End Sub
    Private Sub grd_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles grdVariabili.Paint, grdConnessioni.Paint, grdDisp.Paint
        ' A Static local is shared by the three grids that this handler serves, so captions are
        ' set once, on the first paint of any of them.
        Static captionSets As Boolean = False
        If Not captionSets Then
            setGridCaptionName()
            captionSets = True
        End If
    End Sub
    Private Sub setGridCaptionName()
        ' Connection and device grid columns are addressed by their key names.
        With grdConnessioni
            .Cols("Status").Caption = TestiCommon.Status
            .Cols("Attivo").Caption = TestiComuni.Active
            .Cols("Name").Caption = TestiComuni.Nome
            .Cols("TipoConnessione").Caption = TestiCommon.TipoConnessione
            .Cols("HostRemoto").Caption = TestiCommon.HostRemoto
            .Cols("PortaRemota").Caption = TestiCommon.PortaRemota
            .Cols("PortaCOM").Caption = TestiCommon.PortaCOM
            .Cols("Description").Caption = TestiComuni.Descrizione
        End With

        With grdDisp
            .Cols("Status").Caption = TestiCommon.Status
            .Cols("Name").Caption = TestiComuni.Nome
            .Cols("Attivo").Caption = TestiComuni.Active
            .Cols("Description").Caption = TestiComuni.Descrizione
        End With
        With grdVariabili
            ' Variable grid columns are addressed by position: grdVariabiliCols follows the column
            ' order 0 to 11 of the grid's ColumnInfo.
            .Cols(grdVariabiliCols.Status).Caption = TestiCommon.Status
            .Cols(grdVariabiliCols.Dispositivo).Caption = TestiCommon.Dispositivo
            .Cols(grdVariabiliCols.Name).Caption = TestiComuni.Nome
            .Cols(grdVariabiliCols.Valore).Caption = TestiComuni.Valore
            .Cols(grdVariabiliCols.NuovoValore).Caption = TestiCommon.NuovoValore
            .Cols(grdVariabiliCols.LastReadTime).Caption = TestiCommon.LastReadTime
            .Cols(grdVariabiliCols.Indirizzo).Caption = TestiComuni.Indirizzo
            .Cols(grdVariabiliCols.TipoDati).Caption = TestiComuni.TipoDato
            .Cols(grdVariabiliCols.Scaled).Caption = TestiCommon.Scaled
            .Cols(grdVariabiliCols.Attivo).Caption = TestiComuni.Active
            .Cols(grdVariabiliCols.Sottoscritta).Caption = TestiCommon.Sottoscritto
            .Cols(grdVariabiliCols.Description).Caption = TestiComuni.Descrizione
        End With
    End Sub
#Region "Periferica"
    ''' <summary>
    ''' Only a missing selection or a connection node is rejected. Any other node is treated as a
    ''' device, and its parent as its connection. When the dialog returns OK, the variable bindings
    ''' are refreshed with ResetBindings(False), which signals changed values but no change in the
    ''' item type.
    ''' </summary>
    Public Sub ShowObjectList()
        Dim tn As TreeNode = TV.SelectedNode
        If tn Is Nothing OrElse IsNodoConnessione(tn) Then Exit Sub
        Dim frm As New frmObjectListSN(mLandadorApplication, _
                                         CType(tn.Parent, NodoConnessione), _
                                         CType(tn, NodoDispositivo))
        If frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            bsVariabile.ResetBindings(False)
        End If
    End Sub
    ''' <summary>
    ''' Reads the object list of the selected device, then either reports an empty result or opens
    ''' the list dialog on it. The project is marked modified before the read starts.
    ''' </summary>
    Public Sub ReadObjectList()
        Dim tn As TreeNode = TV.SelectedNode
        If tn Is Nothing OrElse Not IsNodoDispositivo(tn) Then Exit Sub

        Dim nodoDispositivo As NodoDispositivo = CType(tn, NodoDispositivo)
        With nodoDispositivo
            ' The connection carries out the task for the device at SelectedDeviceIndex; this is
            ' reset to -1 once the read ends.
            .Connessione.SelectedDeviceIndex = .Index
        End With

        TabControl.SelectedTab = tpLog

        mLandadorApplication.Modificato = True
        startConnection(Driver.Connessione.TaskType.ReadObjectList)
        ' This read shows a cancel-only status window, while the SAP read below shows a
        ' progress-only one.
        mStatusForm.Show(TestiApp.ReadFromDevice.FormatWith(TestiApp.ObjectList) & nodoDispositivo.Text, Background.WindowOptions.CancelOnly)
        msStop_Click(msStop, EventArgs.Empty)
        nodoDispositivo.Connessione.SelectedDeviceIndex = -1

        If nodoDispositivo.Dispositivo.ObjectList.Count = 0 Then
            MsgBox(TestiApp.BadObjectList, MsgBoxStyle.OkOnly, TestiApp.ObjectList)
        Else
            ShowObjectList()
        End If
    End Sub
    ''' <summary>
    ''' Reads the device's SAP assignment list and shows it as a tab-separated table in a message
    ''' box.
    ''' </summary>
    Public Sub ReadSapAssignmentList()
        Dim tn As TreeNode = TV.SelectedNode
        If tn Is Nothing OrElse Not IsNodoDispositivo(tn) Then Exit Sub

        Dim nodoDispositivo As NodoDispositivo = CType(tn, NodoDispositivo)
        With nodoDispositivo
            .Connessione.SelectedDeviceIndex = .Index
        End With

        TabControl.SelectedTab = tpLog

        mLandadorApplication.Modificato = True
        startConnection(Driver.Connessione.TaskType.ReadSapAssignmentList)
        mStatusForm.Show(TestiApp.ReadFromDevice.FormatWith(TestiApp.SapAssignmentList) & nodoDispositivo.Text, Background.WindowOptions.ProgressOnly)
        msStop_Click(msStop, EventArgs.Empty)
        nodoDispositivo.Connessione.SelectedDeviceIndex = -1

        With nodoDispositivo.Dispositivo
            Dim msg As String
            If .SapAssignmentList.Count = 0 Then
                msg = TestiApp.BadSapAssignment
            Else
                ' A header line and a rule come first; then each element adds a line with its Sap
                ' value, a tab and its LogicalDeviceName. For example, an element with Sap 1 adds
                ' the line "1", tab, then its device name.
                msg = "SAP" & vbTab & "Assignment" & vbNewLine & "==========================="
                For Each sapAssignment As Driver.CosemIC.AssignmentElement In .SapAssignmentList
                    msg = msg & vbNewLine & sapAssignment.Sap.ToString & vbTab & sapAssignment.LogicalDeviceName
                Next
            End If
            MsgBox(msg, MsgBoxStyle.OkOnly, TestiApp.SapAssignmentList)
        End With
    End Sub

    ''' <summary>
    ''' readoutNumber is stored on the device for the duration of the task and set back to 0
    ''' afterwards. Exceptions from any step are logged instead of being rethrown.
    ''' </summary>
    Public Sub ReadoutDevice(ByVal readoutNumber As Integer)
        Dim tn As TreeNode = TV.SelectedNode
        If tn Is Nothing OrElse Not IsNodoDispositivo(tn) Then Exit Sub
        Try
            Dim nodoDispositivo As NodoDispositivo = CType(tn, NodoDispositivo)
            With nodoDispositivo
                .Connessione.SelectedDeviceIndex = .Index
                .Dispositivo.ReadoutNumber = readoutNumber
            End With
            TabControl.SelectedTab = tpLog
            startConnection(Driver.Connessione.TaskType.Readout)
            mStatusForm.Show(TestiApp.ReadFromDevice.FormatWith(TestiApp.Readout) & nodoDispositivo.Text, Background.WindowOptions.CancelOnly)
            msStop_Click(msStop, EventArgs.Empty)
            With nodoDispositivo
                .Connessione.SelectedDeviceIndex = -1
                .Dispositivo.ReadoutNumber = 0
            End With
            With nodoDispositivo
                ' A non-empty ReadoutDataSet becomes device variables: the variable binding source
                ' is detached before AddReadoutVariables and the grids are refreshed after it. An
                ' empty set shows an error box instead.
                If .Connessione.ReadoutDataSet.Count > 0 Then
                    TabControl.SelectedTab = tpVariabili
                    bsVariabile.DataSource = Nothing
                    .Dispositivo.AddReadoutVariables(.Connessione.ReadoutDataSet)
                    mLandadorApplication.Modificato = True
                    AggiornaGrids()
                Else
                    MessageBox.Show(TestiApp.BadReadout, "Dlms to Modbus", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
        Catch ex As Exception
            mLandadorApplication.Logger.WriteException(ex.ToString, True)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the object list dialog, this dialog must return Yes, not OK, before the generic
    ''' profile read starts.
    ''' </summary>
    Public Sub GenericProfileDlms()
        Dim tn As TreeNode = TV.SelectedNode
        If tn Is Nothing OrElse IsNodoConnessione(tn) Then Exit Sub

        Dim frm As frmGenericProfileDlms = New frmGenericProfileDlms(mLandadorApplication, _
                                         CType(tn.Parent, NodoConnessione), _
                                         CType(tn, NodoDispositivo))


        If frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.Yes Then
            ReadGenericProfileDlms()
        End If
    End Sub
    ''' <summary>
    ''' Reads the generic profile of the selected device; unlike the object-list read, it does not
    ''' mark the project modified.
    ''' </summary>
    Public Sub ReadGenericProfileDlms()
        Dim tn As TreeNode = TV.SelectedNode
        If tn Is Nothing OrElse Not IsNodoDispositivo(tn) Then Exit Sub

        Dim nodoDispositivo As NodoDispositivo = CType(tn, NodoDispositivo)
        With nodoDispositivo
            .Connessione.SelectedDeviceIndex = .Index
        End With

        TabControl.SelectedTab = tpLog

        startConnection(Driver.Connessione.TaskType.ReadGenericProfileDlms)
        mStatusForm.Show(TestiApp.ReadFromDevice.FormatWith("Generic Profile") & nodoDispositivo.Text, Background.WindowOptions.CancelOnly)
        msStop_Click(msStop, EventArgs.Empty)
        nodoDispositivo.Connessione.SelectedDeviceIndex = -1
    End Sub
    ''' <summary>
    ''' The list to read is handed to the connection through ElementsToRead. The status text uses
    ''' the first element's logical name, so the list must hold at least one element or indexing
    ''' ol(0) throws.
    ''' </summary>
    Public Sub ReadOleValue(ByVal ol As List(Of Driver.CosemIC.ObjectListElement))
        Dim tn As TreeNode = TV.SelectedNode
        If tn Is Nothing OrElse Not IsNodoDispositivo(tn) Then Exit Sub

        Dim nodoDispositivo As NodoDispositivo = CType(tn, NodoDispositivo)
        With nodoDispositivo
            .Connessione.SelectedDeviceIndex = .Index
            .Connessione.ElementsToRead = ol
        End With

        TabControl.SelectedTab = tpLog

        startConnection(Driver.Connessione.TaskType.ReadOleValue)
        mStatusForm.Show(TestiApp.ReadFromDevice.FormatWith("Object List Value") & ol(0).LogicalName.ToString(), Background.WindowOptions.CancelOnly)
        msStop_Click(msStop, EventArgs.Empty)
        nodoDispositivo.Connessione.SelectedDeviceIndex = -1
    End Sub
    ''' <summary>
    ''' task picks both the work done by the connection and the label in the status window. The
    ''' guard rejects only connection nodes, so the CType throws if the selected node is neither
    ''' kind.
    ''' </summary>
    Public Sub ReadLoadProfile(ByVal task As Driver.Connessione.TaskType)
        Dim tn As TreeNode = TV.SelectedNode
        If tn Is Nothing OrElse IsNodoConnessione(tn) Then Exit Sub
        Dim nodoDispositivo As NodoDispositivo = CType(tn, NodoDispositivo)
        With nodoDispositivo
            .Connessione.SelectedDeviceIndex = .Index
        End With

        TabControl.SelectedTab = tpLog

        startConnection(task)

        ' Only the two IEC profiles and the DLMS profile have labels; for any other task prof
        ' stays empty, and the status text is ReadFromDevice formatted with an empty string
        ' followed by the node text.
        Dim prof As String = String.Empty
        Select Case task
            Case Driver.Connessione.TaskType.ReadIecLoadProfile1 : prof = "P.01"
            Case Driver.Connessione.TaskType.ReadIecLoadProfile2 : prof = "P.02"
            Case Driver.Connessione.TaskType.ReadDlmsLoadProfile : prof = "DLMS profile"
        End Select

        mStatusForm.Show(TestiApp.ReadFromDevice.FormatWith(prof) & nodoDispositivo.Text, Background.WindowOptions.CancelOnly)
        msStop_Click(msStop, EventArgs.Empty)

        nodoDispositivo.Connessione.SelectedDeviceIndex = -1
    End Sub

    ''' <summary>
    ''' Cancelling from the status window stops the driver the same way the Stop menu does and then
    ''' closes the status window.
    ''' </summary>
    Private Sub mStatusForm_Cancel(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mStatusForm.Cancel
        msStop_Click(msStop, EventArgs.Empty)
        mStatusForm.Close()
    End Sub
#End Region

End Class
End Namespace
