<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDecodeDLMS
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDecodeDLMS))
        Me.btnClose = New System.Windows.Forms.Button()
        Me.txtInput = New System.Windows.Forms.TextBox()
        Me.lblInput = New System.Windows.Forms.Label()
        Me.lblOutput = New System.Windows.Forms.Label()
        Me.txtOutput = New System.Windows.Forms.TextBox()
        Me.btnDecode = New System.Windows.Forms.Button()
        Me.chkOnlyCosem = New System.Windows.Forms.CheckBox()
        Me.btnInputCopy = New System.Windows.Forms.Button()
        Me.btnOutputCopy = New System.Windows.Forms.Button()
        Me.btnDecodeIEC = New System.Windows.Forms.Button()
        Me.chkData = New System.Windows.Forms.CheckBox()
        Me.chkDatetime = New System.Windows.Forms.CheckBox()
        Me.cmbComandi = New System.Windows.Forms.ComboBox()
        Me.chkHexToString = New System.Windows.Forms.CheckBox()
        Me.chkMsgHdlcMultipli = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(985, 561)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(95, 22)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Chiudi"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'txtInput
        '
        Me.txtInput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInput.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInput.Location = New System.Drawing.Point(12, 28)
        Me.txtInput.Multiline = True
        Me.txtInput.Name = "txtInput"
        Me.txtInput.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInput.Size = New System.Drawing.Size(1067, 177)
        Me.txtInput.TabIndex = 1
        Me.txtInput.Text = resources.GetString("txtInput.Text")
        '
        'lblInput
        '
        Me.lblInput.AutoSize = True
        Me.lblInput.Location = New System.Drawing.Point(12, 12)
        Me.lblInput.Name = "lblInput"
        Me.lblInput.Size = New System.Drawing.Size(70, 13)
        Me.lblInput.TabIndex = 2
        Me.lblInput.Text = "Stringa Input"
        '
        'lblOutput
        '
        Me.lblOutput.AutoSize = True
        Me.lblOutput.Location = New System.Drawing.Point(12, 208)
        Me.lblOutput.Name = "lblOutput"
        Me.lblOutput.Size = New System.Drawing.Size(41, 13)
        Me.lblOutput.TabIndex = 4
        Me.lblOutput.Text = "Output"
        '
        'txtOutput
        '
        Me.txtOutput.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOutput.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOutput.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOutput.Location = New System.Drawing.Point(13, 224)
        Me.txtOutput.Multiline = True
        Me.txtOutput.Name = "txtOutput"
        Me.txtOutput.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOutput.Size = New System.Drawing.Size(1067, 326)
        Me.txtOutput.TabIndex = 3
        '
        'btnDecode
        '
        Me.btnDecode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDecode.Location = New System.Drawing.Point(12, 561)
        Me.btnDecode.Name = "btnDecode"
        Me.btnDecode.Size = New System.Drawing.Size(95, 22)
        Me.btnDecode.TabIndex = 5
        Me.btnDecode.Text = "Decodifica"
        Me.btnDecode.UseVisualStyleBackColor = True
        '
        'chkOnlyCosem
        '
        Me.chkOnlyCosem.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOnlyCosem.AutoSize = True
        Me.chkOnlyCosem.Location = New System.Drawing.Point(113, 565)
        Me.chkOnlyCosem.Name = "chkOnlyCosem"
        Me.chkOnlyCosem.Size = New System.Drawing.Size(84, 17)
        Me.chkOnlyCosem.TabIndex = 6
        Me.chkOnlyCosem.Text = "Solo COSEM"
        Me.chkOnlyCosem.UseVisualStyleBackColor = True
        '
        'btnInputCopy
        '
        Me.btnInputCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInputCopy.Location = New System.Drawing.Point(984, 3)
        Me.btnInputCopy.Name = "btnInputCopy"
        Me.btnInputCopy.Size = New System.Drawing.Size(95, 22)
        Me.btnInputCopy.TabIndex = 7
        Me.btnInputCopy.Text = "<---"
        Me.btnInputCopy.UseVisualStyleBackColor = True
        '
        'btnOutputCopy
        '
        Me.btnOutputCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOutputCopy.Location = New System.Drawing.Point(783, 561)
        Me.btnOutputCopy.Name = "btnOutputCopy"
        Me.btnOutputCopy.Size = New System.Drawing.Size(95, 22)
        Me.btnOutputCopy.TabIndex = 8
        Me.btnOutputCopy.Text = "--->"
        Me.btnOutputCopy.UseVisualStyleBackColor = True
        '
        'btnDecodeIEC
        '
        Me.btnDecodeIEC.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDecodeIEC.Location = New System.Drawing.Point(884, 561)
        Me.btnDecodeIEC.Name = "btnDecodeIEC"
        Me.btnDecodeIEC.Size = New System.Drawing.Size(95, 22)
        Me.btnDecodeIEC.TabIndex = 9
        Me.btnDecodeIEC.Text = "Decode IEC"
        Me.btnDecodeIEC.UseVisualStyleBackColor = True
        '
        'chkData
        '
        Me.chkData.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkData.AutoSize = True
        Me.chkData.Location = New System.Drawing.Point(203, 565)
        Me.chkData.Name = "chkData"
        Me.chkData.Size = New System.Drawing.Size(49, 17)
        Me.chkData.TabIndex = 10
        Me.chkData.Text = "Data"
        Me.chkData.UseVisualStyleBackColor = True
        '
        'chkDatetime
        '
        Me.chkDatetime.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkDatetime.AutoSize = True
        Me.chkDatetime.Location = New System.Drawing.Point(445, 566)
        Me.chkDatetime.Name = "chkDatetime"
        Me.chkDatetime.Size = New System.Drawing.Size(71, 17)
        Me.chkDatetime.TabIndex = 11
        Me.chkDatetime.Text = "DateTime"
        Me.chkDatetime.UseVisualStyleBackColor = True
        '
        'cmbComandi
        '
        Me.cmbComandi.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbComandi.FormattingEnabled = True
        Me.cmbComandi.Location = New System.Drawing.Point(532, 5)
        Me.cmbComandi.Name = "cmbComandi"
        Me.cmbComandi.Size = New System.Drawing.Size(314, 21)
        Me.cmbComandi.TabIndex = 12
        '
        'chkHexToString
        '
        Me.chkHexToString.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkHexToString.AutoSize = True
        Me.chkHexToString.Location = New System.Drawing.Point(532, 566)
        Me.chkHexToString.Name = "chkHexToString"
        Me.chkHexToString.Size = New System.Drawing.Size(91, 17)
        Me.chkHexToString.TabIndex = 13
        Me.chkHexToString.Text = "Hex -> String"
        Me.chkHexToString.UseVisualStyleBackColor = True
        '
        'chkMsgHdlcMultipli
        '
        Me.chkMsgHdlcMultipli.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkMsgHdlcMultipli.AutoSize = True
        Me.chkMsgHdlcMultipli.Location = New System.Drawing.Point(258, 565)
        Me.chkMsgHdlcMultipli.Name = "chkMsgHdlcMultipli"
        Me.chkMsgHdlcMultipli.Size = New System.Drawing.Size(80, 17)
        Me.chkMsgHdlcMultipli.TabIndex = 14
        Me.chkMsgHdlcMultipli.Text = "Msg Multipli"
        Me.chkMsgHdlcMultipli.UseVisualStyleBackColor = True
        '
        'frmDecodeDLMS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1092, 590)
        Me.Controls.Add(Me.chkMsgHdlcMultipli)
        Me.Controls.Add(Me.chkHexToString)
        Me.Controls.Add(Me.cmbComandi)
        Me.Controls.Add(Me.chkDatetime)
        Me.Controls.Add(Me.chkData)
        Me.Controls.Add(Me.btnDecodeIEC)
        Me.Controls.Add(Me.btnOutputCopy)
        Me.Controls.Add(Me.btnInputCopy)
        Me.Controls.Add(Me.chkOnlyCosem)
        Me.Controls.Add(Me.txtInput)
        Me.Controls.Add(Me.txtOutput)
        Me.Controls.Add(Me.btnDecode)
        Me.Controls.Add(Me.lblOutput)
        Me.Controls.Add(Me.lblInput)
        Me.Controls.Add(Me.btnClose)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmDecodeDLMS"
        Me.Text = " DLMS Decode"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents txtInput As System.Windows.Forms.TextBox
    Friend WithEvents lblInput As System.Windows.Forms.Label
    Friend WithEvents lblOutput As System.Windows.Forms.Label
    Friend WithEvents txtOutput As System.Windows.Forms.TextBox
    Friend WithEvents btnDecode As System.Windows.Forms.Button
    Friend WithEvents chkOnlyCosem As System.Windows.Forms.CheckBox
    Friend WithEvents btnInputCopy As System.Windows.Forms.Button
    Friend WithEvents btnOutputCopy As System.Windows.Forms.Button
    Friend WithEvents btnDecodeIEC As System.Windows.Forms.Button
    Friend WithEvents chkData As System.Windows.Forms.CheckBox
    Friend WithEvents chkDatetime As System.Windows.Forms.CheckBox
    Friend WithEvents cmbComandi As System.Windows.Forms.ComboBox
    Friend WithEvents chkHexToString As System.Windows.Forms.CheckBox
    Friend WithEvents chkMsgHdlcMultipli As System.Windows.Forms.CheckBox
End Class
