<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDecodeIEC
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.txtInput = New System.Windows.Forms.TextBox()
        Me.lblInput = New System.Windows.Forms.Label()
        Me.lblOutput = New System.Windows.Forms.Label()
        Me.txtOutput = New System.Windows.Forms.TextBox()
        Me.btnDecode = New System.Windows.Forms.Button()
        Me.chkTogliParity = New System.Windows.Forms.CheckBox()
        Me.btnIncolla = New System.Windows.Forms.Button()
        Me.btnDecodeIEC = New System.Windows.Forms.Button()
        Me.btnOutputCopy = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(943, 581)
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
        Me.txtInput.Location = New System.Drawing.Point(12, 28)
        Me.txtInput.Multiline = True
        Me.txtInput.Name = "txtInput"
        Me.txtInput.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInput.Size = New System.Drawing.Size(1025, 185)
        Me.txtInput.TabIndex = 1
        Me.txtInput.Text = "06 30 35 B1 8D 0A "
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
        Me.lblOutput.Location = New System.Drawing.Point(12, 216)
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
        Me.txtOutput.Location = New System.Drawing.Point(13, 232)
        Me.txtOutput.Multiline = True
        Me.txtOutput.Name = "txtOutput"
        Me.txtOutput.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOutput.Size = New System.Drawing.Size(1025, 338)
        Me.txtOutput.TabIndex = 3
        '
        'btnDecode
        '
        Me.btnDecode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDecode.Location = New System.Drawing.Point(12, 581)
        Me.btnDecode.Name = "btnDecode"
        Me.btnDecode.Size = New System.Drawing.Size(95, 22)
        Me.btnDecode.TabIndex = 5
        Me.btnDecode.Text = "Decodifica"
        Me.btnDecode.UseVisualStyleBackColor = True
        '
        'chkTogliParity
        '
        Me.chkTogliParity.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkTogliParity.AutoSize = True
        Me.chkTogliParity.Location = New System.Drawing.Point(113, 585)
        Me.chkTogliParity.Name = "chkTogliParity"
        Me.chkTogliParity.Size = New System.Drawing.Size(79, 17)
        Me.chkTogliParity.TabIndex = 7
        Me.chkTogliParity.Text = "Togli parità"
        Me.chkTogliParity.UseVisualStyleBackColor = True
        '
        'btnIncolla
        '
        Me.btnIncolla.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnIncolla.Location = New System.Drawing.Point(918, 3)
        Me.btnIncolla.Name = "btnIncolla"
        Me.btnIncolla.Size = New System.Drawing.Size(119, 22)
        Me.btnIncolla.TabIndex = 8
        Me.btnIncolla.Text = "<---"
        Me.btnIncolla.UseVisualStyleBackColor = True
        '
        'btnDecodeIEC
        '
        Me.btnDecodeIEC.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDecodeIEC.Location = New System.Drawing.Point(842, 581)
        Me.btnDecodeIEC.Name = "btnDecodeIEC"
        Me.btnDecodeIEC.Size = New System.Drawing.Size(95, 22)
        Me.btnDecodeIEC.TabIndex = 10
        Me.btnDecodeIEC.Text = "Decode DLMS"
        Me.btnDecodeIEC.UseVisualStyleBackColor = True
        '
        'btnOutputCopy
        '
        Me.btnOutputCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOutputCopy.Location = New System.Drawing.Point(741, 581)
        Me.btnOutputCopy.Name = "btnOutputCopy"
        Me.btnOutputCopy.Size = New System.Drawing.Size(95, 22)
        Me.btnOutputCopy.TabIndex = 11
        Me.btnOutputCopy.Text = "--->"
        Me.btnOutputCopy.UseVisualStyleBackColor = True
        '
        'frmDecodeIEC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1050, 610)
        Me.Controls.Add(Me.btnOutputCopy)
        Me.Controls.Add(Me.btnDecodeIEC)
        Me.Controls.Add(Me.btnIncolla)
        Me.Controls.Add(Me.chkTogliParity)
        Me.Controls.Add(Me.txtInput)
        Me.Controls.Add(Me.txtOutput)
        Me.Controls.Add(Me.btnDecode)
        Me.Controls.Add(Me.lblOutput)
        Me.Controls.Add(Me.lblInput)
        Me.Controls.Add(Me.btnClose)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmDecodeIEC"
        Me.ShowInTaskbar = False
        Me.Text = " IEC Decode"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents txtInput As System.Windows.Forms.TextBox
    Friend WithEvents lblInput As System.Windows.Forms.Label
    Friend WithEvents lblOutput As System.Windows.Forms.Label
    Friend WithEvents txtOutput As System.Windows.Forms.TextBox
    Friend WithEvents btnDecode As System.Windows.Forms.Button
    Friend WithEvents chkTogliParity As System.Windows.Forms.CheckBox
    Friend WithEvents btnIncolla As System.Windows.Forms.Button
    Friend WithEvents btnDecodeIEC As System.Windows.Forms.Button
    Friend WithEvents btnOutputCopy As System.Windows.Forms.Button
End Class
