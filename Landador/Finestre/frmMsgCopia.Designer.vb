Namespace Finestre
Partial Class frmMsgCopia
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer


    Friend WithEvents btnRinomina As System.Windows.Forms.Button
    Friend WithEvents btnSovrascrivi As System.Windows.Forms.Button
    Friend WithEvents btnTralascia As System.Windows.Forms.Button
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents btnRinominaAll As System.Windows.Forms.Button
    Friend WithEvents btnSovrascriviAll As System.Windows.Forms.Button
    Friend WithEvents btnTralasciaAll As System.Windows.Forms.Button
    Friend WithEvents lblNomeVariabile As System.Windows.Forms.Label
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMsgCopia))
        Me.btnRinomina = New System.Windows.Forms.Button()
        Me.btnSovrascrivi = New System.Windows.Forms.Button()
        Me.btnTralascia = New System.Windows.Forms.Button()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        Me.lblNomeVariabile = New System.Windows.Forms.Label()
        Me.btnRinominaAll = New System.Windows.Forms.Button()
        Me.btnSovrascriviAll = New System.Windows.Forms.Button()
        Me.btnTralasciaAll = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnRinomina
        '
        Me.btnRinomina.AccessibleDescription = Nothing
        Me.btnRinomina.AccessibleName = Nothing
        resources.ApplyResources(Me.btnRinomina, "btnRinomina")
        Me.btnRinomina.BackgroundImage = Nothing
        Me.btnRinomina.Font = Nothing
        Me.btnRinomina.Name = "btnRinomina"
        '
        'btnSovrascrivi
        '
        Me.btnSovrascrivi.AccessibleDescription = Nothing
        Me.btnSovrascrivi.AccessibleName = Nothing
        resources.ApplyResources(Me.btnSovrascrivi, "btnSovrascrivi")
        Me.btnSovrascrivi.BackgroundImage = Nothing
        Me.btnSovrascrivi.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSovrascrivi.Font = Nothing
        Me.btnSovrascrivi.Name = "btnSovrascrivi"
        '
        'btnTralascia
        '
        Me.btnTralascia.AccessibleDescription = Nothing
        Me.btnTralascia.AccessibleName = Nothing
        resources.ApplyResources(Me.btnTralascia, "btnTralascia")
        Me.btnTralascia.BackgroundImage = Nothing
        Me.btnTralascia.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnTralascia.Font = Nothing
        Me.btnTralascia.Name = "btnTralascia"
        '
        'btnAnnulla
        '
        Me.btnAnnulla.AccessibleDescription = Nothing
        Me.btnAnnulla.AccessibleName = Nothing
        resources.ApplyResources(Me.btnAnnulla, "btnAnnulla")
        Me.btnAnnulla.BackgroundImage = Nothing
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Font = Nothing
        Me.btnAnnulla.Name = "btnAnnulla"
        '
        'lblNomeVariabile
        '
        Me.lblNomeVariabile.AccessibleDescription = Nothing
        Me.lblNomeVariabile.AccessibleName = Nothing
        resources.ApplyResources(Me.lblNomeVariabile, "lblNomeVariabile")
        Me.lblNomeVariabile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNomeVariabile.Name = "lblNomeVariabile"
        '
        'btnRinominaAll
        '
        Me.btnRinominaAll.AccessibleDescription = Nothing
        Me.btnRinominaAll.AccessibleName = Nothing
        resources.ApplyResources(Me.btnRinominaAll, "btnRinominaAll")
        Me.btnRinominaAll.BackgroundImage = Nothing
        Me.btnRinominaAll.Font = Nothing
        Me.btnRinominaAll.Name = "btnRinominaAll"
        '
        'btnSovrascriviAll
        '
        Me.btnSovrascriviAll.AccessibleDescription = Nothing
        Me.btnSovrascriviAll.AccessibleName = Nothing
        resources.ApplyResources(Me.btnSovrascriviAll, "btnSovrascriviAll")
        Me.btnSovrascriviAll.BackgroundImage = Nothing
        Me.btnSovrascriviAll.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSovrascriviAll.Font = Nothing
        Me.btnSovrascriviAll.Name = "btnSovrascriviAll"
        '
        'btnTralasciaAll
        '
        Me.btnTralasciaAll.AccessibleDescription = Nothing
        Me.btnTralasciaAll.AccessibleName = Nothing
        resources.ApplyResources(Me.btnTralasciaAll, "btnTralasciaAll")
        Me.btnTralasciaAll.BackgroundImage = Nothing
        Me.btnTralasciaAll.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnTralasciaAll.Font = Nothing
        Me.btnTralasciaAll.Name = "btnTralasciaAll"
        '
        'frmMsgCopia
        '
        Me.AcceptButton = Me.btnRinomina
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.CancelButton = Me.btnAnnulla
        Me.Controls.Add(Me.btnTralasciaAll)
        Me.Controls.Add(Me.btnSovrascriviAll)
        Me.Controls.Add(Me.btnRinominaAll)
        Me.Controls.Add(Me.lblNomeVariabile)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnTralascia)
        Me.Controls.Add(Me.btnSovrascrivi)
        Me.Controls.Add(Me.btnRinomina)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMsgCopia"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
