' Main window of the application, holding the connection, device and variable grids and the log
' control. The constructor stores the application object that the device dialog and the settings
' use. Window bounds are tracked on every resize or move, so the saved settings keep the last
' normal-state geometry. Minimizing hides the window, and the tray icon shows it again, loading
' the saved settings on the first show only. The recent-files menu keeps each entry as a two-digit
' number plus path, and the toolbar routes each button to the matching menu handler.
Imports Landador.WinConfig
Imports Landador.Config
Imports Landador.Driver
Imports Landador.ModbusUtility
Imports Landador.Protocolli
Imports Landador.Utility

Imports System.IO
Namespace Finestre
Partial Friend Class frmMain
  Inherits System.Windows.Forms.Form
  Implements Landador.ILandadorFormMain

#Region " Windows Form Designer generated code "

  ''' <summary>
  ''' Disposes the designer components only when called with disposing True, then always lets the
  ''' base form dispose.
  ''' </summary>
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

#End Region


  ''' <summary>
  ''' The application object is stored after InitializeComponent, so code that runs during component
  ''' setup cannot yet use mLandadorApplication.
  ''' </summary>
  Public Sub New(ByVal ma As Landador.LandadorApplication)
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
    mLandadorApplication = ma

  End Sub

#Region " Var Common "

  Private mNomeFile As String = NO_NAME
  Private mAppunti As New ArrayList

  ''' <summary>
  ''' Declared WithEvents so handlers can attach by Handles, although no handler for it appears
  ''' here.
  ''' </summary>
  Private WithEvents mTimerChiusura As Timer

  Private WithEvents mStatusForm As New Landador.Background.Stato(Me)
  Private mImgVariableMap As New Hashtable

  Private mVariabili As New List(Of Landador.Driver.Variabile)

  Private mIsColumnResizing As Boolean = False
  Private mUpdateVar As Boolean = False

#End Region

#Region " CONFIGURATION "

  Public ReadOnly Property LogControl() As Landador.McLog.ILogControl Implements Landador.ILandadorFormMain.LogControl
    Get
      Return ctlLogger
    End Get
  End Property

#End Region

#Region " Status From "

  Public ReadOnly Property StatusForm() As Landador.Background.Stato
    Get
      Return mStatusForm
    End Get

  End Property

  ''' <summary>
  ''' Shows the device dialog modally, then runs the follow-up task it chose; the dialog is disposed
  ''' by hand because a form shown with ShowDialog is not disposed on close.
  ''' </summary>
  Private Sub showFormDispositivo(ByVal conn As NodoConnessione, ByVal disp As NodoDispositivo)
    Dim frm As New frmDispositivi(mLandadorApplication, conn, disp)

    frm.ShowDialog(Me)
    Select Case frm.Task
      Case frmDispositivi.DeviceTask.Readout
        Me.ReadoutDevice(frm.ReadoutNumber)
      Case frmDispositivi.DeviceTask.LeggiListaOggetti
        Me.ReadObjectList()
      Case frmDispositivi.DeviceTask.LeggiSapAssignment
        Me.ReadSapAssignmentList()
      Case frmDispositivi.DeviceTask.ShowListaOggetti
        Me.ShowObjectList()
      Case frmDispositivi.DeviceTask.GenericProfileDlms
        Me.GenericProfileDlms()
      ' IEC profile 1 takes precedence over profile 2; if neither is enabled, nothing is read.
      Case frmDispositivi.DeviceTask.LoadProfileIec
        If disp.Dispositivo.EnableDownloadProfile1 Then
          Me.ReadLoadProfile(Landador.Driver.Connessione.TaskType.ReadIecLoadProfile1)
        Else
          If disp.Dispositivo.EnableDownloadProfile2 Then
            Me.ReadLoadProfile(Landador.Driver.Connessione.TaskType.ReadIecLoadProfile2)
          End If
        End If
      Case frmDispositivi.DeviceTask.LoadProfileDlms
        ' Checks DLMS profile slots 0 to 3, and the first enabled slot starts one generic DLMS
        ' load-profile read; Exit For keeps it to a single read even when several slots are
        ' enabled.
        For i As Integer = 0 To 3
          If disp.Dispositivo.DownloadDlmsProfiles(i).Enabled Then
            Me.ReadLoadProfile(Landador.Driver.Connessione.TaskType.ReadDlmsLoadProfile)
            Exit For
          End If
        Next
    End Select
    frm.Dispose()
  End Sub

#End Region



#Region " FILE RECENTI "

  ''' <summary>
  ''' Builds the menu text, e.g. i=3 gives "03 - C:\a.prj"; the prefix is five characters long while
  ''' i stays below 100, which is why callers strip it with Substring(5).
  ''' </summary>
  Private Function getFileRecenteText(ByVal i As Integer, ByVal nomefile As String) As String

    Return i.ToString("00") & " - " & nomefile

  End Function

  ''' <summary>
  ''' The getter strips the five-character prefix from every dropdown item, so all items in this
  ''' menu must carry that prefix.
  ''' </summary>
  Public Property FileRecenti() As List(Of String)

    Get

      Dim files As New List(Of String)

      With msFileProgettiRecenti.DropDownItems

        For i As Integer = 0 To .Count - 1
          files.Add(.Item(i).Text.Substring(5))
        Next


      End With

      Return files

    End Get
    Set(ByVal Value As List(Of String))

      Dim idx As Integer = 0

      With msFileProgettiRecenti.DropDownItems

        For i As Integer = 0 To Value.Count - 1
          Dim filename As String = Value.Item(i).ToString

          ' Empty names and files that no longer exist are skipped, and numbering stays
          ' consecutive: for [missing, b, c] the menu gets "01 - b" and "02 - c".
          If filename.Length > 0 AndAlso IO.File.Exists(filename) Then
            Dim ti As New ToolStripMenuItem With {
              .Text = getFileRecenteText(idx + 1, filename)
            }
            AddHandler ti.Click, mEventHandlerFileRecenti

            ' Inserting at idx puts the loaded entries ahead of any items already in the dropdown,
            ' in list order.
            .Insert(idx, ti)
            idx = idx + 1
          End If

        Next

      End With


    End Set
  End Property

  ''' <summary>
  ''' Moves or adds a file to the top of the recent list: it inserts it as entry 01, drops an older
  ''' copy of it, renumbers the rest and trims the list.
  ''' </summary>
  Private Sub aggiornaFileRecenti(ByVal nomeFile As String)

    With msFileProgettiRecenti.DropDownItems

      Dim mi As New ToolStripMenuItem With {
        .Text = getFileRecenteText(1, nomeFile)
      }
      AddHandler mi.Click, mEventHandlerFileRecenti
      .Insert(0, mi)

      ' Before the insert, an item at position i-1 was labelled with number i, so after shifting
      ' it sits at position i still carrying number i; only the first match is removed.
      For i As Integer = 1 To .Count - 1

        If .Item(i).Text = getFileRecenteText(i, nomeFile) Then
          RemoveHandler .Item(i).Click, mEventHandlerFileRecenti
          .RemoveAt(i)
          Exit For
        End If

      Next

      ' Renumbers every entry after the first to its new position, e.g. the item now at index 1
      ' becomes "02 - ...".
      For i As Integer = 1 To .Count - 1
        .Item(i).Text = getFileRecenteText(i + 1, .Item(i).Text.Substring(5))
      Next

      ' The list has reached 21 entries only right after an insert that removed no duplicate; the
      ' entry at index MAX_FILE_RECENTI is then dropped and its handler detached.
      If .Count = 21 Then
        RemoveHandler .Item(MAX_FILE_RECENTI).Click, mEventHandlerFileRecenti
        .RemoveAt(MAX_FILE_RECENTI)
      End If

    End With

  End Sub

  ''' <summary>
  ''' One shared delegate instance is kept so RemoveHandler can detach exactly the handler that
  ''' AddHandler attached.
  ''' </summary>
  Private mEventHandlerFileRecenti As New System.EventHandler(AddressOf msFileRecentiClick)

  Private Sub msFileRecentiClick(ByVal sender As Object, ByVal e As EventArgs)

    fileApri(CType(sender, ToolStripMenuItem).Text.Substring(5))

  End Sub

#End Region

#Region " SETTINGS FINESTRA "

  ''' <summary>
  ''' The getter saves the tracked normal-state bounds rather than the current ones, so a window
  ''' closed while maximized still restores to its last normal size.
  ''' </summary>
  Public Property Impostazioni() As ImpostazioniFinestra
    Get

      Dim s As New ImpostazioniFinestra

      With s
        .WindowState = Me.WindowState
        .Left = mLeft2
        .Top = mTop2
        .Width = mWidth2
        .Height = mHeight2
        .PosSplitter = Me.Splitter.SplitPosition

        .LogColumnsWidths.Clear()
        .LogColumnsWidths.AddRange(mLandadorApplication.Logger.LogControl.ColumnsWidth)

        .VarColumnsWidths.Clear()
        For i As Integer = 0 To Me.grdVariabili.Cols.Count - 1
          .VarColumnsWidths.Add(Me.grdVariabili.Cols(i).Width)
        Next

        .ConnColumnsWidths.Clear()
        For i As Integer = 0 To Me.grdConnessioni.Cols.Count - 1
          .ConnColumnsWidths.Add(Me.grdConnessioni.Cols(i).Width)
        Next

        .DispColumnsWidths.Clear()
        For i As Integer = 0 To Me.grdDisp.Cols.Count - 1
          .DispColumnsWidths.Add(Me.grdDisp.Cols(i).Width)
        Next

      End With

      Return s

    End Get
    Set(ByVal Value As ImpostazioniFinestra)
      With Value

        WindowState = .WindowState
        SetBounds(.Left, .Top, .Width, .Height)
        Splitter.SplitPosition = .PosSplitter

        mLandadorApplication.Logger.LogControl.ColumnsWidth = .LogColumnsWidths

        ' Math.Min guards against saved width lists whose length differs from the grid's current
        ' column count.
        For i As Integer = 0 To Math.Min(Me.grdVariabili.Cols.Count, .VarColumnsWidths.Count) - 1
          Me.grdVariabili.Cols(i).Width = .VarColumnsWidths(i)
        Next

        For i As Integer = 0 To Math.Min(Me.grdConnessioni.Cols.Count, .ConnColumnsWidths.Count) - 1
          Me.grdConnessioni.Cols(i).Width = .ConnColumnsWidths(i)
        Next

        For i As Integer = 0 To Math.Min(Me.grdDisp.Cols.Count, .DispColumnsWidths.Count) - 1
          Me.grdDisp.Cols(i).Width = .DispColumnsWidths(i)
        Next

      End With
    End Set
  End Property

  Private mSettingsReaded As Boolean = False
  Private mStatoFinestra As System.Windows.Forms.FormWindowState = System.Windows.Forms.FormWindowState.Normal


  Private Sub dimensioni_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize, Me.Move

    ' Bounds are recorded only in the Normal state, and a Left or Top of -32000 is ignored.
    If WindowState = FormWindowState.Normal Then
      If Me.Left <> -32000 Then mLeft2 = Me.Left
      If Me.Top <> -32000 Then mTop2 = Me.Top
      mWidth2 = Me.Width
      mHeight2 = Me.Height
    End If

    ' Minimizing hides the form so only the tray icon remains; any other state is remembered so
    ' the tray can restore it.
    If WindowState = FormWindowState.Minimized Then
      Me.Hide()
    Else
      mStatoFinestra = WindowState
    End If


  End Sub

#End Region

  ''' <summary>
  ''' Only one of Hide and Show is offered in the tray menu, matching whether the form is currently
  ''' visible.
  ''' </summary>
  Private Sub cmNI_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmNI.Opening

    cmNiNascondi.Visible = Visible
    cmNiVisualizza.Visible = Not Visible

  End Sub

  Private Sub cmNiNascondi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmNiNascondi.Click

    Me.Hide()

  End Sub

  Private Sub NI_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles NI.DoubleClick, cmNiVisualizza.Click

    ' Saved settings are applied only on the first show, and any exception while applying them is
    ' swallowed so the window still appears.
    If Not mSettingsReaded Then
      mSettingsReaded = True
      Try

        If mLandadorApplication.Setting.SettingsFinestra IsNot Nothing Then
          Me.Impostazioni = mLandadorApplication.Setting.SettingsFinestra
          mStatoFinestra = mLandadorApplication.Setting.SettingsFinestra.WindowState
        Else
          StartPosition = FormStartPosition.WindowsDefaultLocation
          WindowState = FormWindowState.Normal
          mStatoFinestra = FormWindowState.Normal
        End If

      Catch ex As Exception
      End Try
    End If

    ' Show first, then reapply the remembered state, because a hidden minimized form would
    ' otherwise come back minimized.
    Me.Show()
    WindowState = mStatoFinestra

  End Sub

  Private Sub frm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown

    ' With the reduced option checked, the form hides as soon as it is first shown.
    If msStrumentiRidotto.Checked Then Me.Hide()

  End Sub

  Public ReadOnly Property SelectedVars() As Landador.Driver.Variabile()
    Get
      Dim vars As Landador.Driver.Variabile() = New Landador.Driver.Variabile() {}

      If Me.grdVariabili.Selection.IsValid Then
        ' VB array bounds are upper indexes, so rows 3 to 5 give New(2), which holds three
        ' elements, one per selected row.
        vars = New Landador.Driver.Variabile(Me.grdVariabili.Selection.BottomRow - Me.grdVariabili.Selection.TopRow) {}

        For i As Integer = 0 To vars.Length - 1
          vars(i) = getVarFromGrid(Me.grdVariabili.Selection.TopRow + i)
        Next
      End If

      Return vars
    End Get
  End Property

  Public ReadOnly Property SelectedDisp() As Landador.Driver.Dispositivo()
    Get
      Dim sel As C1.Win.FlexGrid.CellRange = Me.grdDisp.Selection
      Dim disps As Landador.Driver.Dispositivo() = New Landador.Driver.Dispositivo() {}

      If sel.IsValid Then
        disps = New Landador.Driver.Dispositivo(sel.BottomRow - sel.TopRow) {}

        For i As Integer = 0 To disps.Length - 1
          disps(i) = getDispFromGrid(sel.TopRow + i)
        Next
      End If

      Return disps
    End Get
  End Property

  Public Function IsNodoConnessione(ByVal n As TreeNode) As Boolean

    ' Compares the exact runtime type, so a subclass of NodoConnessione would not match.
    Return n IsNot Nothing AndAlso n.GetType() Is GetType(NodoConnessione)

  End Function

  ''' <summary>
  ''' Compares the exact runtime type, so a subclass of NodoDispositivo would not match.
  ''' </summary>
  Public Function IsNodoDispositivo(ByVal n As TreeNode) As Boolean

    Return n IsNot Nothing AndAlso n.GetType() Is GetType(NodoDispositivo)

  End Function

  ''' <summary>
  ''' Each toolbar button calls its menu handler with Nothing for both sender and e, so those
  ''' handlers must not use their arguments.
  ''' </summary>
  Private Sub ts_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ts.ItemClicked

    If e.ClickedItem Is tsNuovo Then msFileNuovo_Click(Nothing, Nothing)
    If e.ClickedItem Is tsApri Then msFileApri_Click(Nothing, Nothing)
    If e.ClickedItem Is tsSalva Then msFileSalva_Click(Nothing, Nothing)
    If e.ClickedItem Is tsConnessione Then msAddConnessione_Click(Nothing, Nothing)
    If e.ClickedItem Is tsDispositivo Then msAddDispositivo_Click(Nothing, Nothing)
    If e.ClickedItem Is tsVariabile Then msAddVariabile_Click(Nothing, Nothing)
    If e.ClickedItem Is tsTaglia Then msEditTaglia_Click(Nothing, Nothing)
    If e.ClickedItem Is tsCopia Then msEditCopia_Click(Nothing, Nothing)
    If e.ClickedItem Is tsIncolla Then msEditIncolla_Click(Nothing, Nothing)
    If e.ClickedItem Is tsElimina Then msEditElimina_Click(Nothing, Nothing)
    If e.ClickedItem Is tsProperty Then msEditProprietà_Click(Nothing, Nothing)
    If e.ClickedItem Is tsStart Then msStart_Click(Nothing, Nothing)
    If e.ClickedItem Is tsStop Then msStop_Click(Nothing, Nothing)
    If e.ClickedItem Is tsEsci Then msFileEsci_Click(Nothing, Nothing)
    If e.ClickedItem Is tsHelp Then msAiutoGuida_Click(Nothing, Nothing)

  End Sub

End Class

End Namespace
