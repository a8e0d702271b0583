' Wraps a Connessione in a tree node. The connection's name becomes the node's text and key, and
' the node reacts to the connection's events by changing its icon and refreshing the main form.
' The constructor gives the connection the main form as Target. Dispose drops the reference, which
' also unhooks the WithEvents handlers.
Imports Landador.Driver

Namespace Finestre
Class NodoConnessione
    Inherits TreeNode
    Implements IDisposable

    Private WithEvents mConn As Connessione

#Region " IDisposable Support "
    Private disposedValue As Boolean    ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Setting a WithEvents field to Nothing detaches the Handles methods below, so the
                ' connection stops updating this node.
                Me.mConn = Nothing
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
    Sub New(ByVal conn As Connessione)
        MyBase.New()
        Me.mConn = conn
        Me.Text = conn.Name
        Me.Name = conn.Name
        Me.mConn.Target = modMain.LandadorApplication.FormMain
    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' Restituisce la Connessione
    ''' </summary>
    ''' <value>La Connessione</value>
    ''' <returns>La Connessione</returns>
    Public ReadOnly Property Connessione() As Connessione
        Get
            Return mConn
        End Get
    End Property
#End Region

#Region " Methods "

    ''' <summary>
    ''' Nothing renames the node automatically, so call this after the connection's Name changes to
    ''' bring the text and key back in line with it.
    ''' </summary>
    Public Sub UpdateName()
        Me.Text = mConn.Name
        Me.Name = mConn.Name
    End Sub

#End Region

#Region " Event "
    Private Sub mConn_StatusChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mConn.StatusChanged
        Dim StatusKey As String = mConn.Status.ToString
        ' The key is the status enum member's name, so the tree's image list needs one image for
        ' each status name.
        ImageKey = StatusKey
        SelectedImageKey = StatusKey
        If Me.IsSelected Then
            modMain.LandadorApplication.FormMain.bsDispositivo.ResetBindings(False)
        End If
    End Sub

    Private Sub mConn_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles mConn.PropertyChanged

    End Sub

    Private Sub mConn_PerformAction(ByVal sender As Object, ByVal e As DeviceEventArgs) Handles mConn.PerformAction
        modMain.LandadorApplication.FormMain.StatusForm.Close()
    End Sub

#End Region

End Class
End Namespace
