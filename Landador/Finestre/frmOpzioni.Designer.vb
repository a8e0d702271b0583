Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOpzioni
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents gbOpzioniOPC As Landador.Controlli.GroupBoxEx

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New Global.System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOpzioni))
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.gbOpzioniOPC = New Landador.Controlli.GroupBoxEx()
        Me.gbSaveOnDB = New Landador.Controlli.GroupBoxEx()
        Me.cmbDB = New Landador.Controlli.ComboBoxEx2()
        Me.lblDB = New System.Windows.Forms.Label()
        Me.rbFileCSV = New System.Windows.Forms.RadioButton()
        Me.gbSaveOnCSV = New Landador.Controlli.GroupBoxEx()
        Me.cmbGenericProfileSeparator = New Landador.Controlli.ComboBoxEx2()
        Me.lblProfileFolder = New System.Windows.Forms.Label()
        Me.txtProfileFolder = New System.Windows.Forms.Label()
        Me.cmbCsvDateTimeFormatIndex = New Landador.Controlli.ComboBoxEx2()
        Me.btnProfileFolder = New Landador.Controlli.ButtonEx2()
        Me.lblCsvDateTimeFormatIndex = New System.Windows.Forms.Label()
        Me.lblGenericProfileSeparator = New System.Windows.Forms.Label()
        Me.rbDatabase = New System.Windows.Forms.RadioButton()
        Me.NavigationBar = New Landador.Controlli.NavigationBar()
        Me.gbAltreOpzioni = New Landador.Controlli.GroupBoxEx()
        Me.cmbDateTimeFormatIndex = New Landador.Controlli.ComboBoxEx2()
        Me.lblDateTimeFormatIndex = New System.Windows.Forms.Label()
        Me.gbOpzioniOPC.SuspendLayout()
        Me.gbSaveOnDB.SuspendLayout()
        Me.gbSaveOnCSV.SuspendLayout()
        Me.gbAltreOpzioni.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbOpzioniOPC
        '
        resources.ApplyResources(Me.gbOpzioniOPC, "gbOpzioniOPC")
        Me.gbOpzioniOPC.Controls.Add(Me.gbSaveOnDB)
        Me.gbOpzioniOPC.Controls.Add(Me.rbFileCSV)
        Me.gbOpzioniOPC.Controls.Add(Me.gbSaveOnCSV)
        Me.gbOpzioniOPC.Controls.Add(Me.rbDatabase)
        Me.gbOpzioniOPC.Name = "gbOpzioniOPC"
        Me.gbOpzioniOPC.TabStop = False
        '
        'gbSaveOnDB
        '
        resources.ApplyResources(Me.gbSaveOnDB, "gbSaveOnDB")
        Me.gbSaveOnDB.Controls.Add(Me.cmbDB)
        Me.gbSaveOnDB.Controls.Add(Me.lblDB)
        Me.gbSaveOnDB.Name = "gbSaveOnDB"
        Me.gbSaveOnDB.TabStop = False
        '
        'cmbDB
        '
        Me.cmbDB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbDB, "cmbDB")
        Me.cmbDB.FormattingEnabled = True
        Me.cmbDB.Name = "cmbDB"
        '
        'lblDB
        '
        resources.ApplyResources(Me.lblDB, "lblDB")
        Me.lblDB.Name = "lblDB"
        '
        'rbFileCSV
        '
        resources.ApplyResources(Me.rbFileCSV, "rbFileCSV")
        Me.rbFileCSV.Checked = True
        Me.rbFileCSV.Name = "rbFileCSV"
        Me.rbFileCSV.TabStop = True
        Me.rbFileCSV.UseVisualStyleBackColor = True
        '
        'gbSaveOnCSV
        '
        resources.ApplyResources(Me.gbSaveOnCSV, "gbSaveOnCSV")
        Me.gbSaveOnCSV.Controls.Add(Me.cmbGenericProfileSeparator)
        Me.gbSaveOnCSV.Controls.Add(Me.lblProfileFolder)
        Me.gbSaveOnCSV.Controls.Add(Me.txtProfileFolder)
        Me.gbSaveOnCSV.Controls.Add(Me.cmbCsvDateTimeFormatIndex)
        Me.gbSaveOnCSV.Controls.Add(Me.btnProfileFolder)
        Me.gbSaveOnCSV.Controls.Add(Me.lblCsvDateTimeFormatIndex)
        Me.gbSaveOnCSV.Controls.Add(Me.lblGenericProfileSeparator)
        Me.gbSaveOnCSV.Name = "gbSaveOnCSV"
        Me.gbSaveOnCSV.TabStop = False
        '
        'cmbGenericProfileSeparator
        '
        Me.cmbGenericProfileSeparator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGenericProfileSeparator.FormattingEnabled = True
        resources.ApplyResources(Me.cmbGenericProfileSeparator, "cmbGenericProfileSeparator")
        Me.cmbGenericProfileSeparator.Name = "cmbGenericProfileSeparator"
        '
        'lblProfileFolder
        '
        resources.ApplyResources(Me.lblProfileFolder, "lblProfileFolder")
        Me.lblProfileFolder.Name = "lblProfileFolder"
        '
        'txtProfileFolder
        '
        resources.ApplyResources(Me.txtProfileFolder, "txtProfileFolder")
        Me.txtProfileFolder.BackColor = System.Drawing.SystemColors.Window
        Me.txtProfileFolder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProfileFolder.Name = "txtProfileFolder"
        '
        'cmbCsvDateTimeFormatIndex
        '
        Me.cmbCsvDateTimeFormatIndex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbCsvDateTimeFormatIndex, "cmbCsvDateTimeFormatIndex")
        Me.cmbCsvDateTimeFormatIndex.FormattingEnabled = True
        Me.cmbCsvDateTimeFormatIndex.Name = "cmbCsvDateTimeFormatIndex"
        '
        'btnProfileFolder
        '
        resources.ApplyResources(Me.btnProfileFolder, "btnProfileFolder")
        Me.btnProfileFolder.Name = "btnProfileFolder"
        '
        'lblCsvDateTimeFormatIndex
        '
        resources.ApplyResources(Me.lblCsvDateTimeFormatIndex, "lblCsvDateTimeFormatIndex")
        Me.lblCsvDateTimeFormatIndex.Name = "lblCsvDateTimeFormatIndex"
        '
        'lblGenericProfileSeparator
        '
        resources.ApplyResources(Me.lblGenericProfileSeparator, "lblGenericProfileSeparator")
        Me.lblGenericProfileSeparator.Name = "lblGenericProfileSeparator"
        '
        'rbDatabase
        '
        resources.ApplyResources(Me.rbDatabase, "rbDatabase")
        Me.rbDatabase.Name = "rbDatabase"
        Me.rbDatabase.UseVisualStyleBackColor = True
        '
        'NavigationBar
        '
        resources.ApplyResources(Me.NavigationBar, "NavigationBar")
        Me.NavigationBar.Name = "NavigationBar"
        Me.NavigationBar.NavigationBarVisible = False
        '
        'gbAltreOpzioni
        '
        resources.ApplyResources(Me.gbAltreOpzioni, "gbAltreOpzioni")
        Me.gbAltreOpzioni.Controls.Add(Me.cmbDateTimeFormatIndex)
        Me.gbAltreOpzioni.Controls.Add(Me.lblDateTimeFormatIndex)
        Me.gbAltreOpzioni.Name = "gbAltreOpzioni"
        Me.gbAltreOpzioni.TabStop = False
        '
        'cmbDateTimeFormatIndex
        '
        Me.cmbDateTimeFormatIndex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbDateTimeFormatIndex, "cmbDateTimeFormatIndex")
        Me.cmbDateTimeFormatIndex.FormattingEnabled = True
        Me.cmbDateTimeFormatIndex.Name = "cmbDateTimeFormatIndex"
        '
        'lblDateTimeFormatIndex
        '
        resources.ApplyResources(Me.lblDateTimeFormatIndex, "lblDateTimeFormatIndex")
        Me.lblDateTimeFormatIndex.Name = "lblDateTimeFormatIndex"
        '
        'frmOpzioni
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.gbAltreOpzioni)
        Me.Controls.Add(Me.NavigationBar)
        Me.Controls.Add(Me.gbOpzioniOPC)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOpzioni"
        Me.ShowInTaskbar = False
        Me.Tag = "OpzioniOPC.htm"
        Me.gbOpzioniOPC.ResumeLayout(False)
        Me.gbOpzioniOPC.PerformLayout()
        Me.gbSaveOnDB.ResumeLayout(False)
        Me.gbSaveOnCSV.ResumeLayout(False)
        Me.gbAltreOpzioni.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents btnProfileFolder As Landador.Controlli.ButtonEx2
    Friend WithEvents txtProfileFolder As System.Windows.Forms.Label
    Friend WithEvents lblProfileFolder As System.Windows.Forms.Label
    Friend WithEvents cmbGenericProfileSeparator As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblGenericProfileSeparator As System.Windows.Forms.Label
    Friend WithEvents NavigationBar As Landador.Controlli.NavigationBar
    Friend WithEvents cmbCsvDateTimeFormatIndex As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblCsvDateTimeFormatIndex As System.Windows.Forms.Label
    Friend WithEvents gbAltreOpzioni As Landador.Controlli.GroupBoxEx
    Friend WithEvents cmbDateTimeFormatIndex As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblDateTimeFormatIndex As System.Windows.Forms.Label
    Friend WithEvents gbSaveOnDB As Landador.Controlli.GroupBoxEx
    Friend WithEvents cmbDB As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblDB As System.Windows.Forms.Label
    Friend WithEvents rbFileCSV As System.Windows.Forms.RadioButton
    Friend WithEvents gbSaveOnCSV As Landador.Controlli.GroupBoxEx
    Friend WithEvents rbDatabase As System.Windows.Forms.RadioButton
End Class
End Namespace
