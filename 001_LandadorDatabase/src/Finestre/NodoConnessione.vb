Imports Landador.Database.Driver

Namespace Finestre

    ''' <summary>Tree node of a database connection; its children are NodoDispositivo.</summary>
    Public Class NodoConnessione
        Inherits TreeNode

        Private ReadOnly mConn As Connessione

        Public Sub New(ByVal conn As Connessione)
            MyBase.New()
            mConn = conn
            UpdateName()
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

    End Class

End Namespace
