' Shows one Dispositivo as a child node of a NodoConnessione, named after the device and given an
' icon for its status. Device events drive the main form: Changed updates the icon and refreshes
' bindings, VarChanged asks the form to refresh variables for this node, and ObjectListReaded
' reports read progress in the status form. Connessione is reached through the parent node, so the
' node must sit directly under a NodoConnessione.
Imports Landador.Driver
Imports Landador.Extensions

Namespace Finestre

Class NodoDispositivo
    Inherits TreeNode
    Implements IDisposable


    Private WithEvents mDisp As Dispositivo

#Region " IDisposable Support "
    Private disposedValue As Boolean    ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.mDisp = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

#Region " Construction "
    Sub New(ByVal disp As Dispositivo)
        MyBase.New()
        Me.mDisp = disp
        Me.Text = disp.Name
        Me.Name = disp.Name
        Me.mDisp.Target = modMain.LandadorApplication.FormMain
    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' Restituisce il Dispositivo
    ''' </summary>
    ''' <value>Il Dispositivo</value>
    ''' <returns>Il Dispositivo</returns>
    Public ReadOnly Property Dispositivo() As Dispositivo
        Get
            Return mDisp
        End Get
    End Property
    ''' <summary>
    ''' Restituisce la Connessione
    ''' </summary>
    ''' <value>La Connessione</value>
    ''' <returns>La Connessione</returns>
    Public ReadOnly Property Connessione() As Connessione
        Get
            Return Me.NodoConnessione.Connessione
        End Get
    End Property

    Public ReadOnly Property NodoConnessione() As NodoConnessione
        Get
            ' CType throws InvalidCastException if the parent is another node type. It gives
            ' Nothing when the node is not yet in a tree, and the Connessione property then fails.
            Return CType(Parent, NodoConnessione)
        End Get
    End Property
#End Region

#Region " Methods "

    Public Sub UpdateName()
        Me.Text = mDisp.Name
        Me.Name = mDisp.Name
    End Sub

#End Region

#Region " Event "
    Private Sub mDisp_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mDisp.Changed
        Dim StatusKey As String = mDisp.Status.ToString
        ImageKey = StatusKey
        SelectedImageKey = StatusKey
        ' Refreshes only when the parent connection node is the selected one, and Parent must
        ' already be set when the event arrives.
        If Parent.IsSelected Then
            modMain.LandadorApplication.FormMain.bsDispositivo.ResetBindings(False)
        End If
    End Sub

    Private Sub mDisp_VarChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mDisp.VarChanged
        modMain.LandadorApplication.FormMain.VariablesUpdate(Me)
    End Sub

    Private Sub mDisp_ObjectListReaded(ByVal sender As Object, ByVal total As Integer, ByVal current As Integer, ByVal isObjectList As Boolean) Handles mDisp.ObjectListReaded
        ' The local variable hides the field, so the name and connection used below are those of
        ' the sender.
        Dim mDisp As Dispositivo = CType(sender, Dispositivo)
        If isObjectList Then
            With modMain.LandadorApplication.FormMain.StatusForm
                .Options = Landador.Background.WindowOptions.ToInfinity
                ' Integer division gives a whole percent: current 3 of total 8 gives 300 \ 8 = 37.
                ' Total must not be zero.
                .Percent = current * 100 \ total
                .Text = Risorse.TestiApp.LetturaObjectList.FormatWith(mDisp.Name, current, total)
            End With
        Else
            ' Here current counts from 1, so current 1 names ElementsToRead(0).
            modMain.LandadorApplication.FormMain.StatusForm.Text = Risorse.TestiApp.ReadFromDevice.FormatWith("Object List Value") & mDisp.Connessione.ElementsToRead(current - 1).LogicalName.ToString
        End If
    End Sub
#End Region

End Class
End Namespace
