' Part of the main form that holds hidden Ctrl-key debug toggles, the DLMS decode window launcher,
' the Modbus slave and mapping dialogs, CSV export of variable values, and the startup sequence.
' The key handler and the decode button share the flags on mLandadorApplication: Ctrl+T flips
' TestDebug and shows or hides tsDecode. The slave and mapping dialogs each store their settings
' back into mLandadorApplication.Setting, and an OK in either one opens the other. Export walks
' the whole project tree through getExportStr and csvField. Startup reads the saved settings and
' then decides which project to open and whether polling starts.
Imports Landador.Utils
Imports System.ServiceProcess
Imports System.IO
Imports Landador.PLCDriver
Imports Landador.Dlms
Imports System.ComponentModel
Imports System.Drawing
Imports System.Net.Sockets
Imports System.Text
Imports Landador.Information
Imports System.ServiceModel
Imports Landador.Utility
Imports Landador.Controlli

Namespace Finestre
    Partial Friend Class frmMain
        Inherits System.Windows.Forms.Form
        Implements Landador.ILandadorFormMain

#Region " Campi "

#End Region

        ''' <summary>
        ''' Implicit values run from 0 (Status) to 11 (Description), so reordering members changes
        ''' any column index derived from them.
        ''' </summary>
        Private Enum grdVariabiliCols
            Status
            Dispositivo
            Name
            Valore
            NuovoValore
            LastReadTime
            Indirizzo
            TipoDati
            Scaled
            Attivo
            Sottoscritta
            Description
        End Enum

        Private Enum SelectedControl
            None
            TV_Connection
            TV_Device
            DeviceVar
            ConnDevice
        End Enum

        Private Delegate Sub SetTextDel()

#Region "Private methods"
        ''' <summary>
        ''' Each Ctrl+key pair has its own Static counter that keeps its value between calls. Every
        ''' third press flips the flag and resets that counter. Other keys never reset a counter, so
        ''' the three presses need not come in a row.
        ''' </summary>
        Private Sub LogOutput_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
            Static cntD As Integer = 0
            Static cntD1 As Integer = 0
            Static cntD2 As Integer = 0
            Static cntD3 As Integer = 0
            Static cntD4 As Integer = 0
            Static cntT As Integer = 0

            ' The Application flag is flipped and its new value is copied into Cosem and Hdlc, so
            ' all three end up equal. For example, Application true and Cosem false become all
            ' false.
            If e.Control AndAlso e.KeyCode = Keys.D Then
                cntD += 1
                If cntD >= 3 Then
                    cntD = 0
                    With mLandadorApplication
                        .DecodeProtocolApplication = Not .DecodeProtocolApplication
                        .DecodeProtocolCosem = .DecodeProtocolApplication
                        .DecodeProtocolHdlc = .DecodeProtocolApplication
                        .Logger.WriteTrace("Decode Protocol Log: " & .DecodeProtocolApplication.ToString, True)
                    End With
                End If
            End If
            If e.Control AndAlso e.KeyCode = Keys.D1 Then
                cntD1 += 1
                If cntD1 >= 3 Then
                    cntD1 = 0
                    mLandadorApplication.DecodeProtocolApplication = Not mLandadorApplication.DecodeProtocolApplication
                    mLandadorApplication.Logger.WriteTrace("Decode Protocol Application: " & mLandadorApplication.DecodeProtocolApplication.ToString, True)
                End If
            End If
            If e.Control AndAlso e.KeyCode = Keys.D2 Then
                cntD2 += 1
                If cntD2 >= 3 Then
                    cntD2 = 0
                    mLandadorApplication.DecodeProtocolCosem = Not mLandadorApplication.DecodeProtocolCosem
                    mLandadorApplication.Logger.WriteTrace("Decode Protocol Cosem: " & mLandadorApplication.DecodeProtocolCosem.ToString, True)
                End If
            End If
            If e.Control AndAlso e.KeyCode = Keys.D3 Then
                cntD3 += 1
                If cntD3 >= 3 Then
                    cntD3 = 0
                    mLandadorApplication.DecodeProtocolHdlc = Not mLandadorApplication.DecodeProtocolHdlc
                    mLandadorApplication.Logger.WriteTrace("Decode Protocol HDLC: " & mLandadorApplication.DecodeProtocolHdlc.ToString, True)
                End If
            End If

            If e.Control AndAlso e.KeyCode = Keys.D4 Then
                cntD4 += 1
                If cntD4 >= 3 Then
                    cntD4 = 0
                    mLandadorApplication.ShowCommand = Not mLandadorApplication.ShowCommand
                    mLandadorApplication.Logger.WriteTrace("Show Command: " & mLandadorApplication.ShowCommand.ToString, True)
                End If
            End If

            ' Besides flipping TestDebug, this shows or hides the tsDecode toolbar button, which
            ' is the only way here to reach the decode window.
            If e.Control AndAlso e.KeyCode = Keys.T Then
                cntT += 1
                If cntT >= 3 Then
                    cntT = 0
                    mLandadorApplication.TestDebug = Not mLandadorApplication.TestDebug
                    tsDecode.Visible = mLandadorApplication.TestDebug
                    mLandadorApplication.Logger.WriteTrace("Test Debug: " & mLandadorApplication.TestDebug.ToString, True)
                End If
            End If
        End Sub

        ''' <summary>
        ''' A connection node uses its first device, or Nothing if it has none. Any other node is
        ''' assumed to be a NodoDispositivo and is cast directly.
        ''' </summary>
        Private Sub tsDecode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsDecode.Click
            Dim nod As TreeNode = TV.SelectedNode
            Dim lDevice As Landador.Driver.Dispositivo = Nothing

            If nod Is Nothing Then Return
            If IsNodoConnessione(nod) Then
                Dim nodc As NodoConnessione = DirectCast(nod, NodoConnessione)
                Dim c As Landador.Driver.Connessione = nodc.Connessione
                If c.Dispositivi.Count > 0 Then lDevice = c.Dispositivi(0)
            Else
                Dim nodd As NodoDispositivo = DirectCast(nod, NodoDispositivo)
                lDevice = nodd.Dispositivo
            End If

            ' The decode window is modeless and may open with Dispositivo set to Nothing.
            Dim f As New frmDecodeDLMS(mLandadorApplication)
            f.Dispositivo = lDevice
            f.Show()
        End Sub

        ''' <summary>
        ''' Saved window settings are applied before showing the dialog and written back afterwards
        ''' whatever the result.
        ''' </summary>
        Private Sub msAddModbusSlave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msAddModbusSlave.Click, tsModbusSlave.Click
            Dim app As New ModbusSlaveApplication(mLandadorApplication)
            Dim f As New Landador.ModbusUI.frmMBSlave(app)
            If mLandadorApplication.Setting.SettingsFinestraMBSlave Is Nothing = False Then
                f.Impostazioni = mLandadorApplication.Setting.SettingsFinestraMBSlave
            End If
            Dim ris As DialogResult = f.ShowDialog(Me)
            mLandadorApplication.Setting.SettingsFinestraMBSlave = f.Impostazioni
            ' Impostazioni is read before Dispose, so the settings are taken while the form is
            ' still alive.
            f.Dispose()
            ' OK here opens the mapping dialog, and OK there opens this one again. The two dialogs
            ' alternate until one is cancelled, and each round nests one handler call deeper.
            If ris = Windows.Forms.DialogResult.OK Then
                msAddMapping.PerformClick()
            End If
        End Sub

        Private Sub msAddMapping_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msAddMapping.Click, tsMapping.Click
            With mLandadorApplication
                Dim f As New frmModbusMapping(mLandadorApplication)
                ' Mirrors the slave handler: settings go in before ShowDialog and are saved back
                ' even when the user cancels.
                If .Setting.MappingSetting Is Nothing = False Then
                    f.Setting = .Setting.MappingSetting
                End If
                Dim ris As DialogResult = f.ShowDialog(Me)
                .Setting.MappingSetting = f.Setting
                f.Dispose()
                If ris = Windows.Forms.DialogResult.OK Then
                    msAddModbusSlave.PerformClick()
                End If
            End With
        End Sub

#End Region


#Region "Funzioni Private"
        ''' <summary>
        ''' Asks for a CSV path and writes the export. Failures are logged rather than rethrown.
        ''' </summary>
        Private Sub esportaValori()
            Dim s As New SaveFileDialog
            ' Neither Replace finds a "/", and colons become dots, so the format used is
            ' "dd-MM-yyyy HH.mm.ss". This keeps the timestamp free of colons, which Windows file
            ' names cannot contain.
            Dim dateTimeFormat = "dd-MM-yyyy HH:mm:ss".Replace("/", "-").Replace(":", ".")

            s.Filter = FilterCSV
            s.FilterIndex = 1
            s.RestoreDirectory = True
            s.InitialDirectory = mLandadorApplication.Progetto.OpzioniProgetto.GenericProfileFolder
            ' The suggested name is the project file name without extension, a space, the
            ' timestamp and ".csv".
            s.FileName = Path.GetFileNameWithoutExtension(mLandadorApplication.Progetto.File) & " " & Now.ToString(dateTimeFormat) & ".csv"
            If s.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Try
                    Utils.FileUtils.WriteToFile(getExportStr, s.FileName, True)
                    mLandadorApplication.Logger.WriteInfo("Values saved: " & s.FileName, True)
                Catch ex As Exception
                    mLandadorApplication.Logger.WriteError(ex.Message, True)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Builds a header line, then one row per variable, going connection by connection, device
        ''' by device and variable by variable. Without a valid license, output stops after 10 rows
        ''' counted across the whole project. For example, three devices with 4 variables each give
        ''' all of the first two devices and 2 rows of the third.
        ''' </summary>
        Private Function getExportStr() As String
            Dim ret As String
            Dim sb As New StringBuilder
            Dim conn As Driver.Connessione
            Dim dev As Driver.Dispositivo
            Dim var As Driver.Variabile
            Dim r As Integer = 0
            Dim noLicenza As Boolean = Not mLandadorApplication.License.LicenzaOK()

            sb.AppendLine(IMP_EXP_INTESTAZIONE)
            For Each conn In mLandadorApplication.Progetto.Connessioni
                For Each dev In conn.Dispositivi
                    For Each var In dev.Variabili
                        ' The field order must match IMP_EXP_INTESTAZIONE. Fields are joined with
                        ' ";" and are quoted only when they contain ";", quotes or line breaks.
                        sb.AppendLine(csvField(conn.Name) & ";" & csvField(dev.Name) & ";" & csvField(var.Name) & ";" & csvField(var.ValoreToString) & ";" & var.LastReadTime & ";" & var.Indirizzo & ";" & csvField(var.Description))
                        r += 1
                        If noLicenza AndAlso r >= 10 Then
                            ret = sb.ToString
                            Return ret
                        End If
                    Next
                Next
            Next
            ret = sb.ToString
            Return ret
        End Function

        ''' <summary>
        ''' Nothing is returned unchanged and becomes empty in the caller's concatenation. A value
        ''' with no semicolon, quote or line break is also returned as is. Otherwise quotes are
        ''' doubled and the whole value is quoted, so a;b"c becomes "a;b""c".
        ''' </summary>
        Private Shared Function csvField(ByVal value As String) As String
            If value Is Nothing Then Return value
            If value.IndexOfAny(New Char() {";"c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return value
            Return """" & value.Replace("""", """""") & """"
        End Function

#End Region


        ''' <summary>
        ''' UI setup runs first, then menu checks are copied from the settings. After that come the
        ''' window placement, the project to open and an optional automatic start.
        ''' </summary>
        Private Async Sub frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            setResourcesCulture()
            loadMenuIcons(False)
            init()
            rendering()
            With mLandadorApplication.Setting
                FileRecenti = .FileRecenti
                msStrumentiAvvio.Checked = .Avviato
                msStrumentiExitWithNoClient.Checked = .ExitWithNoClient
                ' If reloading the last project is requested but no recent files exist, the
                ' setting is cleared and reduced start is disabled along with it.
                If .CaricaUltimaConf Then
                    If .FileRecenti.Count > 0 Then
                        mNomeFile = .FileRecenti(0).ToString
                    Else
                        .CaricaUltimaConf = False
                        .AvviaRidotto = False
                    End If
                End If
                msStrumentiUltimoProgetto.Checked = .CaricaUltimaConf
                msStrumentiRidotto.Checked = .AvviaRidotto
                msStrumentiSimulation.Checked = .Simulation
                msStrumentiTopMost.Checked = .TopMost
                Me.TopMost = .TopMost
            End With
            With mLandadorApplication
                .InitTags()
                If .Setting.AvviaRidotto Then
                    ' A reduced start leaves the window in Normal state but places it far
                    ' off-screen at -32000.
                    Me.Left = -32000
                    Me.Top = -32000
                    Me.WindowState = FormWindowState.Normal
                Else
                    ' Only a normal start marks the settings as read and restores the saved window
                    ' layout. Any exception while applying the layout is swallowed.
                    mSettingsReaded = True
                    Try
                        If Not .Setting.SettingsFinestra Is Nothing Then
                            Impostazioni = .Setting.SettingsFinestra
                        Else
                            Me.StartPosition = FormStartPosition.WindowsDefaultLocation
                            Me.WindowState = FormWindowState.Normal
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End With
            ' Falls back to a new project when reload is off or the remembered file no longer
            ' exists.
            If msStrumentiUltimoProgetto.Checked AndAlso File.Exists(mNomeFile) Then
                Me.fileApri(mNomeFile)
            Else
                msFileNuovo.PerformClick()
            End If
            ' Polling starts when both startup options are checked, even if the fallback created a
            ' new project instead.
            If msStrumentiAvvio.Checked AndAlso msStrumentiUltimoProgetto.Checked Then
                Me.startConnection(Driver.Connessione.TaskType.Polling)
            End If
        End Sub

        ''' <summary>
        ''' The license is checked again every time the Help menu opens. The handler returns to the
        ''' UI loop at the Await.
        ''' </summary>
        Private Async Sub msAiuto_DropDownOpened(sender As Object, e As EventArgs) Handles msAiuto.DropDownOpened
            Await mLandadorApplication.License.CheckIfLicenseIsValid()
        End Sub

    End Class

End Namespace
