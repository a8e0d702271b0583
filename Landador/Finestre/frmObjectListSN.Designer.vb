Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmObjectListSN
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

    Friend WithEvents lblNome As System.Windows.Forms.Label
    Friend WithEvents btnHelp As Landador.Controlli.ButtonEx2
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents btnOK As Landador.Controlli.ButtonEx2
    Friend WithEvents lblNumeroElementi As System.Windows.Forms.Label
    Friend WithEvents MyImageList1 As Landador.Controlli.IconImageList

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmObjectListSN))
        Me.btnOK = New Landador.Controlli.ButtonEx2
        Me.lblNome = New System.Windows.Forms.Label
        Me.btnHelp = New Landador.Controlli.ButtonEx2
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblNumeroElementi = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.grdObjList = New C1.Win.FlexGrid.C1FlexGrid
        Me.bsObjListElement = New System.Windows.Forms.BindingSource(Me.components)
        Me.chkOnlyManagedObjects = New System.Windows.Forms.CheckBox
        Me.btnAdd = New Landador.Controlli.ButtonEx2
        Me.lblNumeroElementilbl = New System.Windows.Forms.Label
        Me.btnAddSelected = New Landador.Controlli.ButtonEx2
        Me.btnRereadOle = New Landador.Controlli.ButtonEx2
        Me.MyImageList1 = New Landador.Controlli.IconImageList
        Me.chkValoriEsadecimali = New System.Windows.Forms.CheckBox
        CType(Me.grdObjList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsObjListElement, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        '
        'lblNome
        '
        resources.ApplyResources(Me.lblNome, "lblNome")
        Me.lblNome.Name = "lblNome"
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.Name = "btnHelp"
        '
        'lblNumeroElementi
        '
        Me.lblNumeroElementi.BackColor = System.Drawing.SystemColors.Window
        Me.lblNumeroElementi.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblNumeroElementi, "lblNumeroElementi")
        Me.lblNumeroElementi.Name = "lblNumeroElementi"
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.SystemColors.Window
        Me.lblName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        '
        'grdObjList
        '
        Me.grdObjList.AllowDragging = C1.Win.FlexGrid.AllowDraggingEnum.None
        Me.grdObjList.AllowEditing = False
        Me.grdObjList.AllowResizing = C1.Win.FlexGrid.AllowResizingEnum.Both
        resources.ApplyResources(Me.grdObjList, "grdObjList")
        Me.grdObjList.AutoGenerateColumns = False
        Me.grdObjList.DataSource = Me.bsObjListElement
        Me.grdObjList.DrawMode = C1.Win.FlexGrid.DrawModeEnum.OwnerDraw
        Me.grdObjList.ExtendLastCol = True
        Me.grdObjList.FocusRect = C1.Win.FlexGrid.FocusRectEnum.Heavy
        Me.grdObjList.Name = "grdObjList"
        Me.grdObjList.Rows.Count = 1
        Me.grdObjList.Rows.DefaultSize = 18
        Me.grdObjList.SelectionMode = C1.Win.FlexGrid.SelectionModeEnum.RowRange
        Me.grdObjList.StyleInfo = resources.GetString("grdObjList.StyleInfo")
        Me.grdObjList.VisualStyle = C1.Win.FlexGrid.VisualStyle.Office2010Blue
        '
        'bsObjListElement
        '
        Me.bsObjListElement.AllowNew = False
        Me.bsObjListElement.DataSource = GetType(Landador.Driver.CosemIC.ObjectListElement)
        '
        'chkOnlyManagedObjects
        '
        resources.ApplyResources(Me.chkOnlyManagedObjects, "chkOnlyManagedObjects")
        Me.chkOnlyManagedObjects.Name = "chkOnlyManagedObjects"
        Me.chkOnlyManagedObjects.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        resources.ApplyResources(Me.btnAdd, "btnAdd")
        Me.btnAdd.Name = "btnAdd"
        '
        'lblNumeroElementilbl
        '
        resources.ApplyResources(Me.lblNumeroElementilbl, "lblNumeroElementilbl")
        Me.lblNumeroElementilbl.Name = "lblNumeroElementilbl"
        '
        'btnAddSelected
        '
        resources.ApplyResources(Me.btnAddSelected, "btnAddSelected")
        Me.btnAddSelected.Name = "btnAddSelected"
        '
        'btnRereadOle
        '
        resources.ApplyResources(Me.btnRereadOle, "btnRereadOle")
        Me.btnRereadOle.Name = "btnRereadOle"
        '
        'chkValoriEsadecimali
        '
        resources.ApplyResources(Me.chkValoriEsadecimali, "chkValoriEsadecimali")
        Me.chkValoriEsadecimali.Name = "chkValoriEsadecimali"
        Me.chkValoriEsadecimali.UseVisualStyleBackColor = True
        '
        'frmObjectListSN
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.chkValoriEsadecimali)
        Me.Controls.Add(Me.btnRereadOle)
        Me.Controls.Add(Me.btnAddSelected)
        Me.Controls.Add(Me.lblNumeroElementilbl)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.chkOnlyManagedObjects)
        Me.Controls.Add(Me.grdObjList)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.lblNumeroElementi)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.lblNome)
        Me.Controls.Add(Me.btnOK)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmObjectListSN"
        Me.ShowInTaskbar = False
        Me.Tag = "ObjectList.htm"
        CType(Me.grdObjList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsObjListElement, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents grdObjList As C1.Win.FlexGrid.C1FlexGrid
    Friend WithEvents bsObjListElement As System.Windows.Forms.BindingSource
    Friend WithEvents chkOnlyManagedObjects As System.Windows.Forms.CheckBox
    Friend WithEvents lblNumeroElementilbl As System.Windows.Forms.Label
    Friend WithEvents btnAddSelected As Landador.Controlli.ButtonEx2
    Friend WithEvents btnAdd As Landador.Controlli.ButtonEx2
    Friend WithEvents btnRereadOle As Landador.Controlli.ButtonEx2
    Friend WithEvents chkValoriEsadecimali As System.Windows.Forms.CheckBox
End Class
End Namespace
