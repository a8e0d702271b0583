' Shows a modal dialog that asks the user what to do with a variable being copied, either because
' it already exists or because it is not compatible. ShowFormCopia creates the form, fills its
' title and message through Init, and blocks in ShowDialog. The shared button handler stores the
' matching choice and closes the form. ReturnValue is then read before the Using block disposes
' the form. Closing the window without a button leaves the default Cancel.
Imports Landador.Extensions

Namespace Finestre
''' <summary>
''' Finestra di dialogo per la gestione della copia di variabili 
''' </summary>
Friend Class frmMsgCopia
    Inherits System.Windows.Forms.Form

#Region " Dichiarazioni "

    ''' <summary>
    ''' Each of the seven buttons maps to one member, and Cancel is also returned when no button was
    ''' pressed.
    ''' </summary>
    Enum FormCopiaReturn
        Rename
        Overwrite
        Tralascia
        RenameAll
        OverwriteAll
        TralasciaAll
        Cancel
    End Enum

#End Region

#Region "  Metodi e funzioni "

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent
    End Sub

    Friend Overloads Sub Init(var As Driver.Variabile)
        Init(var, True)
    End Sub
    ''' <summary>
    ''' compatible selects between two resource messages, and both are formatted with the variable's
    ''' Name.
    ''' </summary>
    Friend Overloads Sub Init(var As Driver.Variabile, compatible As Boolean)
        Me.Text = " " & Configurazione.App.Nome
        If compatible Then
            lblNomeVariabile.Text = Risorse.TestiCommon.VariabileEsistente.FormatWith(var.Name)
        Else
            lblNomeVariabile.Text = Risorse.TestiCommon.VariabileNonCompatibile.FormatWith(var.Name)
        End If
    End Sub

    ''' <summary>
    ''' Holds Cancel until a button is clicked.
    ''' </summary>
    Private mReturnValue As FormCopiaReturn = FormCopiaReturn.Cancel
    Public ReadOnly Property ReturnValue() As FormCopiaReturn
        Get
            Return mReturnValue
        End Get
    End Property

    Public Shared Function ShowFormCopia(var As Driver.Variabile) As FormCopiaReturn
        Return ShowFormCopia(var, True)
    End Function
    ''' <summary>
    ''' ReturnValue is read inside the Using block, so the value is taken before the form is
    ''' disposed.
    ''' </summary>
    Public Shared Function ShowFormCopia(var As Driver.Variabile, compatible As Boolean) As FormCopiaReturn
        Using msgcopiaForm As New frmMsgCopia
            msgcopiaForm.Init(var, compatible)
            msgcopiaForm.ShowDialog()
            Return msgcopiaForm.ReturnValue
        End Using
    End Function
#End Region

#Region " Event Handlers "

    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = AssemblyVersion.Icon
    End Sub

    ''' <summary>
    ''' One handler serves all seven buttons and tells them apart by their Name. A button whose Name
    ''' matches no case leaves mReturnValue at its current value.
    ''' </summary>
    Private Sub btn_Click(sender As System.Object, e As System.EventArgs) Handles btnAnnulla.Click, btnRinomina.Click, btnRinominaAll.Click, _
        btnSovrascrivi.Click, btnSovrascriviAll.Click, _
        btnTralasciaAll.Click, btnTralascia.Click
        Dim clickedButton As Button = DirectCast(sender, Button)

        Select Case clickedButton.Name
            Case "btnRinomina"
                mReturnValue = FormCopiaReturn.Rename
            Case "btnRinominaAll"
                mReturnValue = FormCopiaReturn.RenameAll
            Case "btnSovrascrivi"
                mReturnValue = FormCopiaReturn.Overwrite
            Case "btnSovrascriviAll"
                mReturnValue = FormCopiaReturn.OverwriteAll
            Case "btnTralascia"
                mReturnValue = FormCopiaReturn.Tralascia
            Case "btnTralasciaAll"
                mReturnValue = FormCopiaReturn.TralasciaAll
            Case "btnAnnulla"
                mReturnValue = FormCopiaReturn.Cancel
        End Select

        ' Closing ends ShowDialog in ShowFormCopia, which then reads the value stored above.
        Me.Close()
    End Sub

#End Region

End Class
End Namespace
