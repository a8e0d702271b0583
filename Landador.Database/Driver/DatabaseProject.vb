Imports System.Xml.Serialization

Namespace Driver

    ''' <summary>
    ''' The database part of a project: the database connections with their tables and columns.
    ''' DictionaryVars holds the mapping of each mapped column; the program fills it.
    ''' </summary>
    Public Class DatabaseProject

        Private ReadOnly mConnessioni As Connessioni
        Private ReadOnly mDictionaryVars As New Dictionary(Of Variabile, Mapping.Mapping)

        Public Sub New()
            mConnessioni = New Connessioni(Me)
        End Sub

        Public ReadOnly Property Connessioni As Connessioni
            Get
                Return mConnessioni
            End Get
        End Property

        <XmlIgnore()>
        Public ReadOnly Property DictionaryVars As Dictionary(Of Variabile, Mapping.Mapping)
            Get
                Return mDictionaryVars
            End Get
        End Property

        <XmlIgnore()>
        Public ReadOnly Property IsLicenzaDatabaseOK As Boolean
            Get
                Return modMain.LandadorApplication.LicenzaDatabaseOK()
            End Get
        End Property

        ''' <summary>
        ''' The variables a table can be sampled on, as "connection.table.column"; item 0 stands
        ''' for no trigger. The Timestamp column of a sampled table is left out.
        ''' </summary>
        Public Function GetListOfTriggers() As List(Of String)
            Dim l As New List(Of String) From {Risorse.TestiDatabase.NessunTrigger}
            For Each conn As Connessione In mConnessioni
                For Each disp As Dispositivo In conn.Dispositivi
                    Dim first As Integer = If(disp.BidirectionalUpdate, 0, 1)
                    For i As Integer = first To disp.Variabili.Count - 1
                        l.Add(TriggerName(disp.Variabili(i)))
                    Next
                Next
            Next
            Return l
        End Function

        Friend Shared Function TriggerName(ByVal var As Variabile) As String
            Return var.Dispositivo.Connessione.Name & "." & var.Dispositivo.Name & "." & var.Name
        End Function

        ''' <summary>The variable a trigger name of GetListOfTriggers stands for, or Nothing.</summary>
        Public Function GetTrigger(ByVal name As String) As Variabile
            For Each conn As Connessione In mConnessioni
                For Each v As Variabile In conn.Variabili
                    If TriggerName(v) = name Then Return v
                Next
            Next
            Return Nothing
        End Function

        Public Sub ConnectAll()
            For Each conn As Connessione In mConnessioni
                conn.Connetti()
            Next
        End Sub

        Public Sub DisconnectAll()
            For Each conn As Connessione In mConnessioni
                conn.Disconnetti()
            Next
        End Sub

        Public Function GetConnessione(ByVal name As String) As Connessione
            Return mConnessioni.FirstOrDefault(Function(c) c.Name = name)
        End Function

        Public Function IsPresent(ByVal name As String) As Boolean
            Return GetConnessione(name) IsNot Nothing
        End Function

    End Class

End Namespace
