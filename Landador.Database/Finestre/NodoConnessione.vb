Imports Landador.Database.Driver

Namespace Finestre

    ''' <summary>
    ''' Tree node of a database connection; its children are NodoDispositivo. Its image follows the
    ''' connection's status (keys of Controlli.IconImageList).
    ''' </summary>
    Public Class NodoConnessione
        Inherits TreeNode

        Private WithEvents mConn As Connessione

        Public Sub New(ByVal conn As Connessione)
            MyBase.New()
            mConn = conn
            UpdateName()
            showStatus()
        End Sub

        Public ReadOnly Property Connessione As Connessione
            Get
                Return mConn
            End Get
        End Property

        Public Sub UpdateName()
            Me.Text = mConn.Name
            Me.Name = mConn.Name
        End Sub

        ''' <summary>Status changes come from the connection's timer threads too.</summary>
        Private Sub mConn_StatusChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mConn.StatusChanged
            Dim tv As TreeView = TreeView
            If tv Is Nothing OrElse tv.IsDisposed Then Return
            If tv.InvokeRequired Then
                tv.BeginInvoke(New Action(AddressOf showStatus))
            Else
                showStatus()
            End If
        End Sub

        Private Sub showStatus()
            ImageKey = mConn.Status.ToString()
            SelectedImageKey = ImageKey
        End Sub

    End Class

End Namespace
