' Edits the current project's options in a dialog. On load it fills the combo boxes and the list
' of database connections, then copies the project's option object into the controls. Any control
' change marks the form as modified and refreshes the navigation buttons. Apply, or OK when there
' are pending changes, writes the controls back into that same object and flags the application as
' modified.
Imports Landador.Controlli
Imports Landador.Database
Imports Landador.Utils
Imports Landador.Extensions

Namespace Finestre
Friend Class frmOpzioni

#Region " Fields "

  Private mLandadorApplication As LandadorApplication

  Private mIsOK As Boolean
  ''' <summary>
  ''' Set by controlChanged and cleared after every toForm or fromForm, so OK applies only when
  ''' edits are pending.
  ''' </summary>
  Private mModificato As Boolean
  Private mEP As New ErrorProvider

  ''' <summary>
  ''' Separator items are shown with this prefix, and fromForm trims it off, so choosing "  ;"
  ''' stores ";".
  ''' </summary>
  Private Const SPAZI As String = "  "

#End Region

#Region " Constructors "

  Public Sub New(ByVal ma As LandadorApplication)

    ' This call is required by the Windows Form Designer.
    InitializeComponent()
    ' Add any initialization after the InitializeComponent() call.

    mLandadorApplication = ma
  End Sub

#End Region

#Region " Methods - Events "

  Private Sub NavigationBar_ButtonHelpClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonHelpClick
    mLandadorApplication.HTMLHelp.VisualizzaTopic(mLandadorApplication.HelpPrefix & Me.Tag.ToString, Nothing)
  End Sub

  Private Sub NavigationBar_ButtonOkClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonOkClick
    ' mIsOK is always True after modifica, so in practice only mModificato decides whether to
    ' apply.
    If mModificato AndAlso mIsOK Then Me.applica()
    Me.Close()
  End Sub

  Private Sub NavigationBar_ButtonApplyClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonApplyClick
    Me.applica()
  End Sub

  Private Sub applica()
    Me.fromForm()
    mLandadorApplication.Modificato = True
  End Sub

#End Region

#Region " Methods - Private "

  Private Sub rendering()
    Me.Icon = Landador.AssemblyVersion.Icon
    ' Dereferences Owner, so the dialog expects to be shown with an owner form.
    If Me.Owner.BackColor <> SystemColors.Control Then Me.BackColor = Me.Owner.BackColor
  End Sub

  Private Sub frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    rendering()
    With cmbGenericProfileSeparator.Items
      .Add(SPAZI & ";"C)
      .Add(SPAZI & ","C)
    End With
    ControlUtils.SetDataSourceCombo(cmbCsvDateTimeFormatIndex, mLandadorApplication.Config.Constants.CsvDateTimeFormat)
    ControlUtils.SetDataSourceCombo(cmbDateTimeFormatIndex, UtilityConfig.Config.Constants.DateTimeFormats)
    ' Must run before toForm so cmbDB already holds the connection names and any unknown stored
    ' database has been cleared.
    Me.addDatabase()
    Me.toForm()
  End Sub

  Private Sub toForm()
    Dim po As Driver.ProjectOptions = mLandadorApplication.Progetto.OpzioniProgetto

    cmbGenericProfileSeparator.Text = SPAZI & po.GenericProfileSeparator
    txtProfileFolder.Text = po.GenericProfileFolder
    cmbCsvDateTimeFormatIndex.SelectedIndex = po.CsvDateTimeFormatIndex
    cmbDateTimeFormatIndex.SelectedIndex = po.DateTimeFormat.Index
    'opc
    rbDatabase.Checked = po.SaveProfileOnDatabase
    ' Both radio buttons mirror the single SaveProfileOnDatabase flag.
    rbFileCSV.Checked = Not rbDatabase.Checked

    ' An empty stored name falls back to the first connection, if there is one.
    If po.Database.IsNotEmptyOrWhiteSpace Then
      cmbDB.Text = po.Database
    ElseIf cmbDB.Items.Count > 0 Then
      cmbDB.SelectedIndex = 0
    End If

    po = Nothing

    ' Setting the controls above raises controlChanged, which marks the form modified, so the flag
    ' is reset here.
    Me.modifica(False)
  End Sub

  Private Sub fromForm()
    Dim po As Driver.ProjectOptions = mLandadorApplication.Progetto.OpzioniProgetto

    po.GenericProfileFolder = txtProfileFolder.Text
    po.GenericProfileSeparator = cmbGenericProfileSeparator.Text.Trim
    po.CsvDateTimeFormatIndex = cmbCsvDateTimeFormatIndex.SelectedIndex
    po.DateTimeFormat.Index = cmbDateTimeFormatIndex.SelectedIndex
    'opc
    po.SaveProfileOnDatabase = rbDatabase.Checked
    ' May be empty when there are no connections.
    po.Database = cmbDB.Text

    Me.modifica(False)
  End Sub

  Private Sub controlChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGenericProfileSeparator.SelectedIndexChanged, cmbCsvDateTimeFormatIndex.SelectedIndexChanged, cmbDateTimeFormatIndex.SelectedIndexChanged, cmbDB.SelectedIndexChanged, rbDatabase.CheckedChanged, rbFileCSV.CheckedChanged, txtProfileFolder.TextChanged
    ' Only RegExTextBox2 senders get error-provider feedback; every sender still marks the form
    ' modified.
    If TypeOf (sender) Is RegExTextBox2 Then
      Dim rgx As RegExTextBox2 = CType(sender, RegExTextBox2)
      If rgx.IsValid Then
        mEP.SetError(rgx, String.Empty)
      Else
        mEP.SetError(rgx, rgx.GetErrorMessage)
      End If
    End If
    modifica(True)
  End Sub

  Private Sub modifica(ByVal modificato As Boolean)
    mModificato = modificato
    mIsOK = True
    NavigationBar.UpdateNavButtons(mIsOK, modificato)
  End Sub

  Private Sub btnProfileFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProfileFolder.Click
    Dim fbd As New FolderBrowserDialog()
    fbd.ShowNewFolderButton = True
    fbd.Description = "Generic Profile Folder"
    fbd.SelectedPath = txtProfileFolder.Text
    ' The path is copied only on OK, and that assignment raises TextChanged, which marks the form
    ' modified.
    If fbd.ShowDialog() = DialogResult.OK Then
      txtProfileFolder.Text = fbd.SelectedPath
    End If
    fbd.Dispose()
    fbd = Nothing
  End Sub

  Private Sub addDatabase()
    With mLandadorApplication.Progetto
      For Each c As Database.Driver.Connessione In .DatabaseProject.Connessioni
        cmbDB.Items.Add(c.Name)
      Next
      ' Clears a stored database name that does not match any connection.
      If Not .DatabaseProject.IsPresent(.OpzioniProgetto.Database) Then
        .OpzioniProgetto.Database = String.Empty
      End If
      ' With no connections, saving to the database is forced off and its controls are disabled,
      ' so toForm ends up selecting rbFileCSV.
      If .DatabaseProject.Connessioni.Count = 0 Then
        .OpzioniProgetto.SaveProfileOnDatabase = False
        cmbDB.Enabled = False
        rbDatabase.Enabled = False
      End If
    End With
  End Sub

#End Region

End Class
End Namespace
