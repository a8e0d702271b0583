Imports Landador.Database.Driver

Namespace Finestre

    ''' <summary>Tree node of a table under a NodoConnessione.</summary>
    Public Class NodoDispositivo
        Inherits TreeNode

        ''' <summary>
        ''' The table this node shows; the form reads it back through Dispositivo to edit or delete
        ''' the table.
        ''' </summary>
        Private ReadOnly mDisp As Dispositivo

        ''' <summary>owner: the form that shows the node.</summary>
        Public Sub New(ByVal owner As Form, ByVal disp As Dispositivo)
            MyBase.New()
            mDisp = disp
            UpdateName()
            ' Every table node uses the same fixed image key, whatever its state.
            ImageKey = "Dispositivo"
            SelectedImageKey = ImageKey
        End Sub

        Public ReadOnly Property Dispositivo As Dispositivo
            Get
                Return mDisp
            End Get
        End Property

        Public ReadOnly Property NodoConnessione As NodoConnessione
            Get
                ' This is Nothing until the node is added under a connection node, and CType
                ' throws if the parent is any other kind of node.
                Return CType(Parent, NodoConnessione)
            End Get
        End Property

        ''' <summary>
        ''' This is called again after a rename, so both the visible text and the node key follow
        ''' the table's Name.
        ''' </summary>
        Public Sub UpdateName()
            Me.Text = mDisp.Name
            Me.Name = mDisp.Name
        End Sub

    End Class

End Namespace
