' Keeps the connections of a DatabaseProject in a list. Each connection added or inserted gets its
' Parent set to this list. Removing a connection first empties its Dispositivi, then detaches it.
Namespace Driver
    Public Class Connessioni
        Inherits System.Collections.Generic.List(Of Connessione)

#Region "Variables"
        Private mProject As DatabaseProject
#End Region

#Region "Constructors & Serialization"

        Public Sub New(ByVal project As DatabaseProject)
            MyBase.New()
            mProject = project
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' These are Shadows members, not overrides, so calls made through a List(Of Connessione)
        ''' reference skip the Parent update.
        ''' </summary>
        Public Shadows Sub Add(ByVal item As Connessione)
            MyBase.Add(item)
            item.Parent = Me
        End Sub

        Public Shadows Sub Insert(ByVal index As Integer, ByVal item As Connessione)
            MyBase.Insert(index, item)
            item.Parent = Me
        End Sub

        ''' <summary>
        ''' A connection not in the list is ignored. Devices are removed from the last index down,
        ''' so each removal does not shift the ones still to visit.
        ''' </summary>
        Public Shadows Sub Remove(ByVal item As Connessione)
            If Contains(item) Then
                For c As Integer = item.Dispositivi.Count - 1 To 0 Step -1
                    item.Dispositivi.Remove(item.Dispositivi(c))
                Next
                MyBase.Remove(item)
                item.Parent = Nothing
            End If
        End Sub

        Public Sub RemoveAll()
            For c As Integer = Me.Count - 1 To 0 Step -1
                Me.Remove(Item(c))
            Next
        End Sub

#End Region

#Region "Properties"
        Public ReadOnly Property Project() As DatabaseProject
            Get
                Return mProject
            End Get
        End Property
#End Region

    End Class


End Namespace
