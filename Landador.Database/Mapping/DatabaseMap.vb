Namespace Global.Landador.Mapping

    ''' <summary>
    ''' The database side of a mapping: a column of a table. Its parameters are connection, table
    ''' and column; a value written to it becomes the column variable's Value.
    ''' </summary>
    Public Class DatabaseMap
        Inherits Map

        ''' <summary>
        ''' The wrapped variable; Item, Write, GetValue and GetQuality all read or change this one
        ''' object.
        ''' </summary>
        Private ReadOnly mItem As Database.Driver.Variabile

        Public Sub New(ByVal item As Database.Driver.Variabile)
            mItem = item
        End Sub

        Public ReadOnly Property Item As Database.Driver.Variabile
            Get
                Return mItem
            End Get
        End Property

        Public Overrides ReadOnly Property Parameters As List(Of String)
            Get
                Dim l As New List(Of String)
                ' Without a device or a connection the list stays empty; otherwise it always holds
                ' three names in this order: connection, device, column variable.
                If mItem.Dispositivo IsNot Nothing AndAlso mItem.Dispositivo.Connessione IsNot Nothing Then
                    l.Add(mItem.Dispositivo.Connessione.Name)
                    l.Add(mItem.Dispositivo.Name)
                    l.Add(mItem.Name)
                End If
                Return l
            End Get
        End Property

        ''' <summary>
        ''' The object is assigned to the variable's Value as given, with no conversion or check
        ''' here; IsWritable is always True, so every write reaches it.
        ''' </summary>
        Public Overrides Sub Write(ByVal o As Object)
            mItem.Value = o
        End Sub

        Public Overrides ReadOnly Property IsWritable As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides Function GetValue() As Object
            Return mItem.Value
        End Function

        Public Overrides Function GetQuality() As Communication.Quality
            ' Only a missing device or a device in Errore gives NotValid; any other status,
            ' Disconnesso included, reports Valid.
            If mItem.Dispositivo Is Nothing OrElse mItem.Dispositivo.Status = Database.Driver.StatoEnum.Errore Then
                Return Communication.Quality.NotValid
            End If
            Return Communication.Quality.Valid
        End Function

    End Class

End Namespace
