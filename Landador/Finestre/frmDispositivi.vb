' Declares the field half of a designer-generated partial Windows Forms class: references to its
' tooltip, tab pages, labels, combo boxes, checkboxes, numeric inputs and four DLMS profile
' download controls, plus per-instance state and two shared integers. Declaring the controls
' WithEvents lets any method of the class handle their events through a Handles clause.
Imports Landador.Utility.Utility
Imports Landador.Db.CDB
Imports Landador.Utility.Utility.Stringhe
Imports Landador.Utility.Utility.Supervisors
Imports Landador.Archivio
Imports Landador.Archivio.Assistenze
Imports Landador.LandadorApplication
Imports Landador.Driver
Imports Landador.Driver.Dlms
Imports Landador.Driver.Dlms.Cosem
Imports Landador.Driver.Iec

Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmDispositivi
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private WithEvents TT As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' These three tab pages are Private and reachable only inside this class, while every control
    ''' declared after them is Friend and visible to the whole assembly.
    ''' </summary>
    Private WithEvents tpProperty As System.Windows.Forms.TabPage
    Private WithEvents tpProfile As System.Windows.Forms.TabPage
    Private WithEvents tpProfileDLMS As System.Windows.Forms.TabPage
    Friend WithEvents cmbSchedulazioneDLMS As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblSchedulazioneDLMS As System.Windows.Forms.Label
    ''' <summary>
    ''' Four controls of one type, numbered 0 to 3; mCtlDDP below is a list typed to hold this same
    ''' control type.
    ''' </summary>
    Friend WithEvents CtlDownloadDlmsProfile0 As Landador.Finestre.ctlDownloadDlmsProfile
    Friend WithEvents CtlDownloadDlmsProfile1 As Landador.Finestre.ctlDownloadDlmsProfile
    Friend WithEvents CtlDownloadDlmsProfile2 As Landador.Finestre.ctlDownloadDlmsProfile
    Friend WithEvents CtlDownloadDlmsProfile3 As Landador.Finestre.ctlDownloadDlmsProfile
    Friend WithEvents tpProperty2 As TabPage
    Friend WithEvents cmbReadout As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblReadout3 As Label
    Friend WithEvents chkReadout3 As CheckBox
    Friend WithEvents lblReadout2 As Label
    Friend WithEvents chkReadout2 As CheckBox
    Friend WithEvents lblReadoutNum1 As Label
    Friend WithEvents cmbReadoutNum As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblReadoutNum2 As Label
    Friend WithEvents chkCreateOnlyProfileVariables As CheckBox
    Friend WithEvents lblNumeroRighe1 As Label
    ''' <summary>
    ''' NumericUpDown exposes Value as Decimal, so storing it as an integer needs a conversion.
    ''' </summary>
    Friend WithEvents txtNumeroRighe As NumericUpDown
    Friend WithEvents lblNumeroRighe2 As Label
    Friend WithEvents lblCreateOnlyProfileVariables As Label
    Friend WithEvents lblNumeroRigheIEC2 As Label
    Friend WithEvents lblNumeroRigheIEC1 As Label
    Friend WithEvents txtNumeroRigheIEC As NumericUpDown
    Friend WithEvents lblUseATD As Label
    Friend WithEvents chkUseATD As CheckBox

#Region " Variabili "
    Private mLandadorApplication As Landador.LandadorApplication
    Private mDispositivo As Landador.Driver.Dispositivo
    Private mConnessione As Landador.Driver.Connessione
    Private mNodoDispositivo As NodoDispositivo
    Private mNodoConnessione As NodoConnessione
    ''' <summary>
    ''' These three flags start False, the Visual Basic default for Boolean fields.
    ''' </summary>
    Private mNuova As Boolean
    Private mModificato As Boolean
    Private mIsOK As Boolean
    Private mScheduleTable As DlmsDS.IdDescDataTable
    ''' <summary>
    ''' Because they are Shared, one mLeft and one mTop are kept across every instance of this form,
    ''' and both start at -1.
    ''' </summary>
    Private Shared mLeft As Integer = -1
    Private Shared mTop As Integer = -1
    ''' <summary>
    ''' Starts as Nothing and must be created with New before items are added.
    ''' </summary>
    Private mCtlDDP As List(Of ctlDownloadDlmsProfile)
#End Region

End Class
End Namespace
