Imports Landador.Driver

Namespace Finestre
''' <summary>
''' Fixed "Property" child of a device node. The connection and device-node lookups go through its
''' parent chain.
''' </summary>
Class NodoProperty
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
        ' The flag is set even when disposing is False, so any later Dispose call does nothing.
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
        Me.Text = "Property"
        Me.Name = Me.Text
        Me.mDisp.Target = modMain.LandadorApplication.FormMain

        ' The node starts with the disconnected icon, whatever the device status is at
        ' construction.
        Dim StatusKey As String = StatoEnum.Disconnesso.ToString
        ImageKey = StatusKey
        SelectedImageKey = StatusKey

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
    Public ReadOnly Property NodoDispositivo() As NodoDispositivo
        Get
            ' The node must sit directly under a NodoDispositivo. Under any other parent type the
            ' cast throws, and with no parent the chained properties fail on Nothing.
            Return CType(Parent, NodoDispositivo)
        End Get
    End Property
    Public ReadOnly Property NodoConnessione() As NodoConnessione
        Get
            Return Me.NodoDispositivo.NodoConnessione
        End Get
    End Property
#End Region

#Region " Methods "

    Public Sub UpdateName()
    End Sub

#End Region

#Region " Event "
    Private Sub mDisp_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mDisp.Changed
        Dim StatusKey As String = mDisp.Status.ToString
        ImageKey = StatusKey
        SelectedImageKey = StatusKey
        ' The bindings are refreshed only while the parent node is selected.
        If Parent.IsSelected Then
            modMain.LandadorApplication.FormMain.bsDispositivo.ResetBindings(False)
        End If
    End Sub
#End Region

End Class
End Namespace
