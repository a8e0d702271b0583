' Provides two lists with lookup by logical name. ObjectList holds the device's object
' definitions. ProfileGenericList holds profile-generic objects and, as each one is added, links
' its capture objects to cloned definitions from the device's ObjectList. That device list
' therefore has to be filled before profiles are added.
Imports Landador.Driver.Cosem
Imports Landador.Driver.CosemIC
Imports System.Collections.Generic

Namespace Driver
    Public Class ObjectList
        Inherits List(Of ObjectListElement)
        ''' <summary>
        ''' Linear scan using OctetString's = operator; when names repeat, the first match wins.
        ''' </summary>
        Public Overloads Function Contains(ByVal ln As OctetString) As Boolean
            For Each definition As ObjectListElement In Me
                If definition.LogicalName = ln Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Returns Nothing rather than throwing when no definition has the name, so callers either
        ''' check Contains first or test the result for Nothing.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal ln As OctetString) As ObjectListElement
            Get
                For Each definition As ObjectListElement In Me
                    If definition.LogicalName = ln Then Return definition
                Next
                Return Nothing
            End Get
        End Property
    End Class

    Public Class ProfileGenericList
        Inherits List(Of ProfGeneric)
        Private ReadOnly mDispositivo As Dispositivo
        Public Sub New(ByVal dispositivo As Dispositivo)
            mDispositivo = dispositivo
        End Sub
        Public Overloads Sub Add(ByVal item As ProfGeneric)
            If item IsNot Nothing Then
                MyBase.Add(item)
                ' Each capture object is reset, then given a clone of the matching device
                ' definition, so edits to it do not reach the device's ObjectList; unmatched ones
                ' stay Nothing.
                For Each c As CaptureObject In item.CaptureObjects
                    c.ObjectListElement = Nothing
                    If mDispositivo.ObjectList.Contains(c.LogicalName) Then
                        c.ObjectListElement = mDispositivo.ObjectList(c.LogicalName).Clone
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Unlike Add, Insert stores the item without resolving its capture objects.
        ''' </summary>
        Public Overloads Sub Insert(ByVal index As Integer, ByVal item As ProfGeneric)
            MyBase.Insert(index, item)
        End Sub
        Public Overloads Sub Remove(ByVal item As ProfGeneric)
            If MyBase.Contains(item) Then
                MyBase.Remove(item)
            End If
        End Sub
        Public Overloads Function Contains(ByVal ln As OctetString) As Boolean
            For Each definition As ProfGeneric In Me
                If definition.LogicalName = ln Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Same search as Contains, but returns the first matching profile, or Nothing.
        ''' </summary>
        Public Function GetFromLogicalName(ByVal ln As OctetString) As ProfGeneric
            For Each definition As ProfGeneric In Me
                If definition.LogicalName = ln Then Return definition
            Next
            Return Nothing
        End Function
    End Class
End Namespace
