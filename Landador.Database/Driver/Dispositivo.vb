Imports System.Globalization
Imports System.Xml.Serialization

Namespace Driver

    ''' <summary>
    ''' A table of a database connection; its Variabili are the columns. While the driver runs, a
    ''' row is written every SamplingTime, or on each edge of TriggerVar when one is set; with
    ''' BidirectionalUpdate the table holds one row that follows the values every
    ''' BidirectionalUpdateInterval, and values changed in the table go back to the meter.
    ''' </summary>
    <XmlType("DatabaseDispositivo")>
    Public Class Dispositivo

        Private ReadOnly mVariabili As Variabili
        Private WithEvents tmrSampling As SyncTimer
        Private WithEvents tmrBidirectional As SyncTimer
        Private WithEvents mTrigger As Variabile
        Private mTriggerValue As Object
        ' Bidirectional row: the value last written to the table and the text last read from it.
        Private ReadOnly mLastWritten As New Dictionary(Of Variabile, Object)
        Private ReadOnly mLastRead As New Dictionary(Of Variabile, String)

        Public Sub New()
            mVariabili = New Variabili(Me)
        End Sub

        Public Property Name As String
        Public Property Attivo As Boolean = True
        Public Property Description As String = String.Empty
        Public Property SamplingTime As SyncTimer.Intervals = SyncTimer.Intervals.Second30
        Public Property BidirectionalUpdate As Boolean
        Public Property BidirectionalUpdateInterval As SyncTimer.Intervals = SyncTimer.Intervals.Second1
        Public Property TriggerVar As String = String.Empty
        Public Property FallingEdge As Boolean
        Public Property OnChange As Boolean

        <XmlIgnore()>
        Public Property Status As StatoEnum = StatoEnum.Disconnesso

        <XmlIgnore()>
        Public Property Connessione As Connessione

        Public ReadOnly Property Variabili As Variabili
            Get
                Return mVariabili
            End Get
        End Property

        Public Function GetVariabile(ByVal name As String) As Variabile
            Return mVariabili.GetFromName(name)
        End Function

        Public Sub StartSyncTimer()
            StopSyncTimer()
            If BidirectionalUpdate Then
                mLastWritten.Clear()
                mLastRead.Clear()
                tmrBidirectional = New SyncTimer With {.Interval = BidirectionalUpdateInterval, .Enabled = True}
            ElseIf Not String.IsNullOrEmpty(TriggerVar) Then
                mTrigger = Connessione.Parent.Project.GetTrigger(TriggerVar)
                If mTrigger IsNot Nothing Then mTriggerValue = mTrigger.Value
            Else
                tmrSampling = New SyncTimer With {.Interval = SamplingTime, .Enabled = True}
            End If
        End Sub

        Public Sub StopSyncTimer()
            mTrigger = Nothing
            For Each t As SyncTimer In {tmrSampling, tmrBidirectional}
                If t IsNot Nothing Then t.Enabled = False
            Next
            tmrSampling = Nothing
            tmrBidirectional = Nothing
        End Sub

        Private Sub tmrSampling_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles tmrSampling.Elapsed
            Connessione.InsertSample(Me, e.SignalTime)
        End Sub

        Private Sub mTrigger_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mTrigger.ValueChanged
            Dim value As Object = mTrigger.Value
            Dim previous As Object = mTriggerValue
            mTriggerValue = value
            ' The first value only sets the starting state.
            If previous Is Nothing OrElse value Is Nothing Then Return
            If IsTriggerEdge(previous, value) Then Connessione.InsertSample(Me, Now)
        End Sub

        ''' <summary>
        ''' OnChange: any new value; FallingEdge: true to false; otherwise false to true (rising
        ''' edge). A number is true when not 0.
        ''' </summary>
        Friend Function IsTriggerEdge(ByVal previous As Object, ByVal value As Object) As Boolean
            If OnChange Then Return Not Object.Equals(previous, value)
            Dim was As Boolean = toBoolean(previous)
            Dim [is] As Boolean = toBoolean(value)
            If FallingEdge Then Return was AndAlso Not [is]
            Return Not was AndAlso [is]
        End Function

        Private Shared Function toBoolean(ByVal value As Object) As Boolean
            Try
                Return Convert.ToBoolean(value, CultureInfo.InvariantCulture)
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Sub tmrBidirectional_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles tmrBidirectional.Elapsed
            UpdateBidirectional()
        End Sub

        ''' <summary>
        ''' An empty table gets its row; then a column whose variable changed is updated, and a
        ''' value changed in the table since the last read is written to the mapped meter variable.
        ''' </summary>
        Friend Sub UpdateBidirectional()
            Dim dt As DataTable = Connessione.GetFirstRow(Me)
            If dt Is Nothing Then Return
            If dt.Rows.Count = 0 Then
                Connessione.InsertRow0(Me)
                For Each v As Variabile In mVariabili
                    mLastWritten(v) = v.Value
                Next
                Return
            End If
            Dim row As DataRow = dt.Rows(0)
            Dim proj As DatabaseProject = Connessione.Parent.Project
            For Each v As Variabile In mVariabili
                If Not dt.Columns.Contains(v.Name) Then Continue For
                Dim text As String = Convert.ToString(row(v.Name), CultureInfo.InvariantCulture)
                Dim written As Object = Nothing
                mLastWritten.TryGetValue(v, written)
                If v.Value IsNot Nothing AndAlso Not Object.Equals(v.Value, written) Then
                    Connessione.UpdateFirstRow(Me, v)
                    mLastWritten(v) = v.Value
                    ' The next read sees this value: it is not a change made in the table.
                    mLastRead.Remove(v)
                ElseIf mLastRead.ContainsKey(v) AndAlso mLastRead(v) <> text Then
                    mLastRead(v) = text
                    Dim m As Mapping.Mapping = Nothing
                    If proj.DictionaryVars.TryGetValue(v, m) AndAlso m.Map1 IsNot Nothing AndAlso m.Map1.IsWritable Then
                        m.Map1.Write(row(v.Name))
                    End If
                Else
                    mLastRead(v) = text
                End If
            Next
        End Sub

    End Class

End Namespace
