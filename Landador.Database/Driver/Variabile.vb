Imports System.Xml.Serialization

Namespace Driver

    ''' <summary>
    ''' A column of a table. Value is the last value written to it through its mapping.
    ''' </summary>
    <XmlType("DatabaseVariabile")>
    Public Class Variabile

        Private mValue As Object

        Public Property Name As String
        Public Property TipoDati As DBTipoDato = DBTipoDato.TypeFloat64
        Public Property Length As Integer = 50

        <XmlIgnore()>
        Public Property Dispositivo As Dispositivo

        ''' <summary>Raised after Value is set; sender is the variable.</summary>
        Public Event ValueChanged As EventHandler

        <XmlIgnore()>
        Public Property Value As Object
            Get
                Return mValue
            End Get
            Set(ByVal value As Object)
                mValue = value
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

    End Class

    Public Class Variabili
        Inherits List(Of Variabile)

        Private ReadOnly mDispositivo As Dispositivo

        Public Sub New(ByVal disp As Dispositivo)
            mDispositivo = disp
        End Sub

        Public Shadows Sub Add(ByVal item As Variabile)
            MyBase.Add(item)
            item.Dispositivo = mDispositivo
        End Sub

        Public Shadows Sub Insert(ByVal index As Integer, ByVal item As Variabile)
            MyBase.Insert(index, item)
            item.Dispositivo = mDispositivo
        End Sub

        ''' <summary>
        ''' The column's mapping is unlinked and leaves the project's dictionary, so nothing writes
        ''' to it any more.
        ''' </summary>
        Public Shadows Sub Remove(ByVal item As Variabile)
            If Not MyBase.Remove(item) Then Return
            Dim proj As DatabaseProject = mDispositivo.Connessione?.Parent?.Project
            If proj IsNot Nothing AndAlso proj.DictionaryVars.ContainsKey(item) Then
                Dim m As Mapping.Mapping = proj.DictionaryVars(item)
                If m.Map1 IsNot Nothing Then m.Map1.MappedVar = Nothing
                proj.DictionaryVars.Remove(item)
            End If
            item.Dispositivo = Nothing
        End Sub

        Public Function GetFromName(ByVal name As String) As Variabile
            Return Me.FirstOrDefault(Function(v) v.Name = name)
        End Function

    End Class

End Namespace
