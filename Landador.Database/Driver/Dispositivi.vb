' Holds the devices of one Connessione, and every device added or inserted through these methods
' gets that connection. A device's Variabili are emptied before it leaves the list.
Namespace Driver

    Public Class Dispositivi
        Inherits System.Collections.Generic.List(Of Dispositivo)

#Region "Variables"
        Private mConnessione As Connessione

#End Region

#Region "Constructors & Serialization"
        Public Sub New(ByVal conn As Connessione)
            MyBase.New()
            mConnessione = conn
        End Sub


#End Region

#Region "Methods"

        Public Shadows Sub Add(ByVal item As Dispositivo)
            MyBase.Add(item)
            item.Connessione = mConnessione
        End Sub

        Public Shadows Sub Insert(ByVal index As Integer, ByVal item As Dispositivo)
            MyBase.Insert(index, item)
            item.Connessione = mConnessione
        End Sub

        ''' <summary>
        ''' Does nothing for a device not in the list. Variabili go from the end so earlier indexes
        ''' stay valid, and the device's Connessione is left unchanged.
        ''' </summary>
        Public Shadows Sub Remove(ByVal item As Dispositivo)
            If Contains(item) Then
                For c As Integer = item.Variabili.Count - 1 To 0 Step -1
                    item.Variabili.Remove(item.Variabili(c))
                Next
                MyBase.Remove(item)
            End If
        End Sub


#End Region

    End Class

End Namespace
