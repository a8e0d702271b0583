' Keeps one database connection for a set of devices, creating one table per device and writing
' their variable values into it as SQL text. The DataLayer property builds the data layer on first
' use and hooks the state events of its DbConnection. Connetti opens the layer, creates any
' missing tables and starts each active device's sync timer. The timers then call InsertSample,
' InsertRow0 or UpdateFirstRow. Connection state events drive Status, which cascades to the
' devices and, when a Target is set, raises StatusChanged on the Target's thread. An unexpected
' close or break starts tmrErrore, which calls Connetti again after WatchTime seconds.
Imports Landador.Data.Layer
Imports Landador.Data
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports Landador.containers
Imports Landador.Extensions
Imports Landador.McLog
Imports System.ComponentModel
Imports Landador.Drivers
Imports System.Xml.Serialization
Imports System.Timers
Imports Landador.Mapping
Imports System.Data.Common
Imports Landador.Risorse
Imports System.IO

Namespace Driver
    ''' <summary>
    ''' The XML type name is what DeepClone and any XML persistence of this class use; renaming it
    ''' changes the serialized form.
    ''' </summary>
    <XmlType("DatabaseConnessione")> _
    Public Class Connessione

        ''' <summary>
        ''' Built lazily by the DataLayer property and set back to Nothing by disposeDataLayer, so
        ''' the next read of DataLayer builds a new one.
        ''' </summary>
        Private WithEvents mDataLayer As DataLayer
        ''' <summary>
        ''' Assigned from the data layer's Connection only so that its StateChange event reaches
        ''' mConn_Connected through WithEvents.
        ''' </summary>
        Private WithEvents mConn As DbConnection

        ''' <summary>
        ''' One-shot retry timer: it is started on a close or break while the driver runs, and its
        ''' handler stops it before reconnecting.
        ''' </summary>
        Private WithEvents tmrErrore As New Timers.Timer
        Private mTipoConnessione As DatabaseTypes
        Private mStringaConnessione As String

        ''' <summary>
        ''' Shared by InsertSample, InsertRow0, GetFirstRow and UpdateFirstRow, so that setting Sql
        ''' and CommandType and then executing on the single data layer is never interleaved between
        ''' device timers.
        ''' </summary>
        Dim mSyncLock As New Object

        ''' <summary>
        ''' The device collection is built with this connection as its owner.
        ''' </summary>
        Private mDispositivi As New Dispositivi(Me)
        Private mParent As Connessioni = Nothing

        ''' <summary>
        ''' Status is set through its property, so the Disconnesso state is pushed to any devices
        ''' already present and StatusChanged is raised.
        ''' </summary>
        Public Sub New()
            Status = StatoEnum.Disconnesso
        End Sub

        <XmlIgnore()> _
        Property Parent() As Connessioni
            Get
                Return mParent
            End Get
            Set(ByVal value As Connessioni)
                mParent = value
            End Set

        End Property

        Public ReadOnly Property Dispositivi() As Dispositivi
            Get
                Return mDispositivi
            End Get
        End Property

        Private ReadOnly Property LandadorApplication() As IDatabaseApplication
            Get
                ' Reads the module-level application, which supplies the logger and the
                ' DriverAvviato flag checked before reconnecting and inserting.
                Return modMain.LandadorApplication
            End Get
        End Property

        Public ReadOnly Property Logger() As McLog.Log
            Get
                Return LandadorApplication.Logger

            End Get
        End Property

#Region " Eventi "

        Public Event StatusChanged As EventHandler

        ''' <summary>
        ''' With no Target the event runs synchronously on the caller's thread. With a Target the
        ''' event's backing delegate is queued through BeginInvoke, so handlers run later on the
        ''' Target's thread and the setter does not wait for them.
        ''' </summary>
        Protected Sub OnStatusChanged()

            Dim args As EventArgs = EventArgs.Empty
            If mTarget Is Nothing Then
                RaiseEvent StatusChanged(Me, args)

            Else
                mTarget.BeginInvoke(StatusChangedEvent, New Object() {Me, args})
            End If

        End Sub

#End Region

#Region " Proprieta' "

        Private mName As String

        Property Name() As String
            Get
                Return mName
            End Get
            Set(ByVal Value As String)

                If mParent Is Nothing Then
                    mName = Value
                Else
                    mName = Value
                End If

            End Set
        End Property

        ''' <summary>
        ''' When False, Connetti does nothing, Disconnetti only sets the status, and InsertSample
        ''' and UpdateFirstRow return at once.
        ''' </summary>
        Private mEnabled As Boolean = True

        Property Enabled() As Boolean
            Get
                Return mEnabled
            End Get
            Set(ByVal Value As Boolean)
                mEnabled = Value
            End Set
        End Property

        ''' <summary>
        ''' Reconnect delay in seconds; mConn_Connected multiplies it by 1000 for the timer
        ''' interval, so the default 30 gives 30000 ms.
        ''' </summary>
        Private mWatchTime As Integer = 30
        Property WatchTime() As Integer
            Get
                Return mWatchTime
            End Get
            Set(ByVal Value As Integer)
                mWatchTime = Value
            End Set
        End Property

        Private mDescription As String
        Property Description() As String
            Get
                Return mDescription
            End Get
            Set(ByVal Value As String)
                mDescription = Value
            End Set
        End Property

        ''' <summary>
        ''' Used both by OnStatusChanged and, through initTimers, as the timer's synchronizing
        ''' object, so both status events and retries run on the same thread.
        ''' </summary>
        Private mTarget As ISynchronizeInvoke

        <XmlIgnore()> _
        Public Property Target() As ISynchronizeInvoke
            Get
                Return mTarget
            End Get
            Set(ByVal Value As ISynchronizeInvoke)
                mTarget = Value
            End Set
        End Property

        Protected mStato As StatoEnum

        <XmlIgnore()> _
        Public Property Status() As StatoEnum
            Get
                Return mStato
            End Get
            Friend Set(ByVal Value As StatoEnum)

                ' Child devices follow the parent: Disconnesso and Connesso are copied to them,
                ' while Errore puts them in Indefinito. Any other value leaves the devices
                ' unchanged. The devices are updated before mStato is stored and before the event
                ' is raised, so handlers already see consistent device states.
                Select Case Value

                    Case StatoEnum.Disconnesso

                        ' I collegamenti figli vanno messi allo stesso stato del collegamento
                        ' padre
                        For Each disp As Dispositivo In Dispositivi
                            disp.Status = StatoEnum.Disconnesso
                        Next

                    Case StatoEnum.Errore

                        ' I collegamenti figli vanno messi a indefinito
                        For Each disp As Dispositivo In Dispositivi
                            disp.Status = StatoEnum.Indefinito
                        Next

                    Case StatoEnum.Connesso

                        ' I collegamenti figli vanno messi connessi
                        For Each disp As Dispositivo In Dispositivi
                            disp.Status = StatoEnum.Connesso
                        Next
                End Select

                mStato = Value

                OnStatusChanged()

            End Set
        End Property

#End Region

#Region " Metodi "

        ''' <summary>
        ''' La collection Variabili viene aggiornata dai dispositivi, quindi occorre
        ''' iterare fra tutti i dispositivi e raccogliere tutte le variabili
        ''' </summary>
        <XmlIgnore()> _
        ReadOnly Property Variabili() As List(Of Variabile)
            Get

                ' Builds a new list on every read. Adding to or removing from the result does not
                ' change any device's Variabili.
                Dim Vars As New List(Of Variabile)
                For Each mD As Dispositivo In mDispositivi
                    Vars.AddRange(mD.Variabili)
                Next
                Return Vars
            End Get
        End Property

#End Region

#Region " Funzioni "

        ''' <summary>
        ''' True when any device has exactly this name; GetUniqueDispName relies on it to test
        ''' candidate names.
        ''' </summary>
        Public Function IsPresent(ByVal name As String) As Boolean
            Return Not Me.Dispositivi.FirstOrDefault(Function(disp As Dispositivo)
                                                         Return disp.Name = name
                                                     End Function) Is Nothing
        End Function

        ''' <summary>
        ''' Returns the first device with a matching name, or Nothing when none matches.
        ''' </summary>
        Public Function GetDispositivo(ByVal name As String) As Dispositivo
            For Each disp As Dispositivo In mDispositivi
                If disp.Name = name Then
                    Return disp
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Copies by XML serialization to memory and back. Only members the XmlSerializer writes
        ''' are copied, so Parent, Target, Status and the data layer are not carried over. The clone
        ''' starts Disconnesso from its constructor and builds its own data layer on first use.
        ''' </summary>
        Public Function DeepClone() As Connessione
            Dim stream As New MemoryStream
            Dim formatter As New System.Xml.Serialization.XmlSerializer(Me.GetType)
            formatter.Serialize(stream, Me)
            stream.Position = 0

            Return DirectCast(formatter.Deserialize(stream), Connessione)
        End Function

#End Region

#Region " Variabili "

        Public Property TipoConnessione() As DatabaseTypes
            Get
                Return mTipoConnessione
            End Get
            Set(ByVal Value As DatabaseTypes)
                mTipoConnessione = Value
            End Set
        End Property

        Public Property StringaConnessione() As String
            Get
                Return mStringaConnessione
            End Get
            Set(ByVal Value As String)
                mStringaConnessione = Value
            End Set
        End Property

#End Region

#Region " DataLayer "

        ''' <summary>
        ''' Guards against a nested call, made from an event raised while the layer is closing or
        ''' disposing, disposing the same layer twice.
        ''' </summary>
        Private disposingDataLayer As Boolean

        Private Sub disposeDataLayer()
            If mDataLayer IsNot Nothing AndAlso Not disposingDataLayer Then
                disposingDataLayer = True

                ' Closing before Dispose raises the connection's StateChange, which
                ' mConn_Connected handles like any other close.
                If mDataLayer.Connected Then
                    mDataLayer.Close()
                End If
                mDataLayer.Dispose()

                mDataLayer = Nothing

                disposingDataLayer = False
            End If

        End Sub

        Public ReadOnly Property DataLayer() As DataLayer
            Get
                ' The layer is created once from TipoConnessione and StringaConnessione. Changing
                ' either later has no effect until disposeDataLayer clears it.
                If mDataLayer Is Nothing Then
                    Select Case mTipoConnessione

                        Case DatabaseTypes.Access
                            mDataLayer = DataLayerFactory.GetInstance(Landador.Data.Layer.DatabaseTypes.Access, mStringaConnessione, False)

                        Case DatabaseTypes.MsSql
                            mDataLayer = DataLayerFactory.GetInstance(Landador.Data.Layer.DatabaseTypes.MsSql, mStringaConnessione, False)

                        Case DatabaseTypes.MySql
                            mDataLayer = DataLayerFactory.GetInstance(Landador.Data.Layer.DatabaseTypes.MySql, mStringaConnessione, False)

                        Case DatabaseTypes.SQLite
                            mDataLayer = DataLayerFactory.GetInstance(Landador.Data.Layer.DatabaseTypes.SQLite, mStringaConnessione, False)

                        Case DatabaseTypes.TextFile
                            mDataLayer = DataLayerFactory.GetInstance(Landador.Data.Layer.DatabaseTypes.TextFile, mStringaConnessione, False)

                    End Select
                    ' Storing the connection attaches the WithEvents handler for its state
                    ' changes.
                    mConn = mDataLayer.Connection

                    ' With this flag set on the layer, Connetti, InsertSample and the other
                    ' methods each wrap their calls on it in Try blocks.
                    mDataLayer.ReRaiseException = True
                End If
                Return mDataLayer
            End Get
        End Property

#End Region

#Region " Eventi "

        Private Sub tmrErroreElapsed(ByVal source As Object, ByVal e As Timers.ElapsedEventArgs) Handles tmrErrore.Elapsed

            ' Stopped first so only one retry runs per failure; a new close or break restarts it.
            tmrErrore.Stop()
            ' Proviamo un'altra connessione con il driver ancora avviato
            Status = StatoEnum.Connesso
            ' Status is set to Connesso before the retry, which also marks every device Connesso.
            ' If the open fails, Connetti's Catch sets Errore again.
            Connetti()

        End Sub

        Private Sub mConn_Connected(ByVal sender As Object, ByVal e As System.Data.StateChangeEventArgs) Handles mConn.StateChange

            Logger.WriteTrace(testoLog(TestiDatabase.StatoConnessione.FormatWith(e.CurrentState)), True)

            ' ConnectionState values are flags, but only the exact values handled below act. Open
            ' is dealt with after the Select, and other values do nothing.
            Select Case e.CurrentState

                Case ConnectionState.Closed
                    ' A close while the driver is running is treated as a fault to retry. A close
                    ' with the driver stopped is a normal disconnect.
                    If LandadorApplication.DriverAvviato Then
                        Status = StatoEnum.Errore

                        ' For example, WatchTime 30 gives a 30000 ms wait before tmrErroreElapsed
                        ' calls Connetti.
                        tmrErrore.Interval = mWatchTime * 1000
                        tmrErrore.Start()
                    Else
                        Status = StatoEnum.Disconnesso
                    End If

                Case ConnectionState.Open
                Case ConnectionState.Broken

                    ' Chiudiamo forzatamente il collegamento e ripartiamo
                    ' da zero, perche' col database allo stato iniziale non sappiamo
                    ' cosa potrebbe essere andato storto.
                    Disconnetti()
                    ' Disconnetti has already disposed the layer and stopped the timer, so the
                    ' timer is started again here for the retry.
                    Logger.WriteError(testoLog("Connection broken"), True)
                    Status = StatoEnum.Errore
                    If LandadorApplication.DriverAvviato Then
                        tmrErrore.Interval = mWatchTime * 1000
                        tmrErrore.Start()
                    End If

                Case Else

            End Select

            ' Every Open notification, including the one Connetti creates for an already open
            ' layer, ends with Status Connesso.
            If e.CurrentState = ConnectionState.Open Then

                Status = StatoEnum.Connesso

            End If

        End Sub

#End Region

#Region " Connetti "

        Private Sub initTimers()

            ' Assigned only once. A Target set after the first Connetti is not applied to the
            ' timer.
            If tmrErrore.SynchronizingObject Is Nothing Then
                tmrErrore.SynchronizingObject = mTarget
            End If

        End Sub

        ''' <summary>
        '''     Questo metodo puo' venir invocato per mantenere attiva o riattivare un collegamento
        '''     che si e' interrotto.
        ''' </summary>
        Public Sub Connetti()

            If Not mEnabled Then
                Exit Sub
            End If

            Logger.WriteInfo(testoLog(TestiCommon.Connetti.FormatWith(mName)), True)
            initTimers()

            ' Reading DataLayer here builds the layer on the first call. When it is already
            ' connected, a synthetic Open-to-Open event is passed to mConn_Connected so that
            ' Status still becomes Connesso.
            If Not DataLayer.Connected Then
                Try
                    DataLayer.Open()
                Catch ex As Exception
                    ' Returns without creating tables or starting timers. No retry timer is
                    ' started on this path unless a state event does so.
                    Status = StatoEnum.Errore
                    Return
                End Try

            Else

                Dim e As New System.Data.StateChangeEventArgs(ConnectionState.Open, ConnectionState.Open)

                mConn_Connected(Nothing, e)

            End If

            ' Rendiamo attive le table
            Try

                ' Tables are created before each device's sync timer starts, so the first insert
                ' finds its table. An exception stops the loop, and later devices are neither
                ' created nor started.
                For Each disp As Dispositivo In mDispositivi

                    If disp.Attivo Then
                        CreateTable(disp)
                        disp.StartSyncTimer()
                    End If

                Next disp

            Catch ex As Exception
                Logger.WriteException(testoLog(ex.ToString), True)
                Status = StatoEnum.Errore
            End Try

        End Sub

        Public Sub Disconnetti()

            ' A disabled connection has no layer work to undo, so only the status is set.
            If mEnabled = False Then
                Status = StatoEnum.Disconnesso
                Exit Sub
            End If

            SyncLock Me

                For Each disp As Dispositivo In mDispositivi

                    ' Timers are stopped before the layer is disposed, so no device starts a new
                    ' command on it during disposal.
                    disp.StopSyncTimer()

                Next disp

                ' Written straight to the field, skipping the cascade and the event. The Status
                ' assignment after the lock does both once.
                mStato = StatoEnum.Disconnesso

                tmrErrore.Stop()

                disposeDataLayer()
            End SyncLock

            Status = StatoEnum.Disconnesso
            Logger.WriteInfo(testoLog(Risorse.TestiComuni.disconnesso), True)

        End Sub

#End Region

        Public Function GetUniqueDispName(ByVal name As String) As String

            ' A free name is returned unchanged; otherwise a numbered variant is searched for.
            If IsPresent(name) = False Then
                Return name
            End If

            Dim regExp As New Regex("\d+$")
            Dim res As Match = regExp.Match(name)

            ' A trailing run of one to five digits is incremented with its width kept: "Pump07"
            ' tries "Pump08", then "Pump09". Names without digits, or with six or more, get a
            ' suffix instead: "Pump" becomes "Pump_1", "Pump_2" and so on.
            If res.Success And res.Length < 6 Then

                Dim nome As String = name.Substring(0, name.Length - res.Length)
                Dim counter As Int32 = CInt(res.Value) + 1
                ' The zero pattern keeps leading zeros, e.g. "00" formats 8 as "08". A counter
                ' that outgrows the width just gets longer, as in "Pump99" to "Pump100".
                Dim fmt As String = New String("0", res.Length)
                Do
                    If IsPresent(nome & counter.ToString(fmt)) = False Then
                        Return nome & counter.ToString(fmt)
                    End If
                    counter += 1
                Loop
            Else
                Dim counter As Int32 = 1
                Do
                    If IsPresent(name & "_" & counter) = False Then
                        Return name & "_" & counter
                    End If
                    counter += 1
                Loop
            End If

        End Function

        ''' <summary>
        ''' ASCII payloads are logged as text, and others as hyphen-separated hex pairs from
        ''' BitConverter, e.g. "01-AB".
        ''' </summary>
        Private Sub dataLog(ByVal bytes() As Byte, ByVal send As Boolean, ByVal isASCII As Boolean)

            Dim strMsg As String

            If isASCII Then
                strMsg = System.Text.ASCIIEncoding.ASCII.GetString(bytes)
            Else
                strMsg = BitConverter.ToString(bytes)
            End If

            dataLog(strMsg, send)

        End Sub

        Private Sub dataLog(ByVal str As String, ByVal send As Boolean)

            Dim tmp As String

            ' "=> " marks sent data and "<= " received data in the data log.
            If send Then
                tmp = "=> "
            Else
                tmp = "<= "
            End If

            Logger.WriteDati(testoLog(tmp & str), True)

        End Sub

        ''' <summary>
        ''' Crea testo da inserire nel log, pronto per l'uso.
        ''' </summary>
        Friend Function testoLog(ByVal disp As Dispositivo, ByVal msg As String) As String

            ' Messages carry the connection name, plus the device name when one is given.
            If disp Is Nothing Then
                Return TestiDatabase.ConnessioneLog.FormatWith(mName, msg)
            Else
                Return TestiDatabase.ConnessioneDispositivo.FormatWith(mName, disp.Name, msg)
            End If

        End Function

        ''' <summary>
        ''' Crea testo da inserire nel log, pronto per l'uso.
        ''' </summary>
        Private Function testoLog(ByVal msg As String) As String

            Return testoLog(Nothing, msg)

        End Function

        Private Sub mDataLayer_DatabaseError(ByVal sender As Object, ByVal e As Landador.Data.Layer.DatabaseErrorEventArgs) Handles mDataLayer.DatabaseError

            Logger.WriteError(testoLog(e.ErrorText), True)

        End Sub

        Public Sub InsertSample(ByVal dispositivo As Dispositivo, ByVal timestamp As Date)

            ' Samples are written only while the driver runs, the connection and device are
            ' enabled and active, and the project's database licence check passes.
            If Not LandadorApplication.DriverAvviato OrElse Not Enabled OrElse Not dispositivo.Attivo OrElse Not mParent.Project.IsLicenzaDatabaseOK Then
                Exit Sub
            End If

            ' For text files the table is checked and created before every insert. For other types
            ' this happens only in Connetti. Every table's timer does it on the one data layer.
            SyncLock mSyncLock
                If DataLayer.DatabaseType = Landador.Data.Layer.DatabaseTypes.TextFile Then
                    CreateTable(dispositivo)
                End If
            End SyncLock

            Const sqlInsert As String = "INSERT INTO {0} VALUES ({1})"

            ' The row is the timestamp, with milliseconds, followed by variables 1 to Count-1,
            ' joined by FieldsSeparator. It matches the column order CreateTable gives a
            ' non-bidirectional table.
            Dim value As String = String.Empty

            value &= DataLayer.DateTimeMsToString(timestamp) & Landador.Data.Layer.DataLayer.FieldsSeparator

            ' Iteriamo su tutte le variabili tranne la prima: la prima variabile e' sempre il counter
            Try
                For i = 1 To dispositivo.Variabili.Count - 1
                    Dim var = dispositivo.Variabili(i)
                    Dim proj = Parent.Project

                    ' Variables missing from the project dictionary, or whose mapped value is not
                    ' Valid, are written as the literal NULL, so the column count stays fixed.
                    If proj.DictionaryVars.ContainsKey(var) Then

                        Dim strValue As String = "NULL"

                        If proj.DictionaryVars(var).Map1.GetQuality = Communication.Quality.Valid Then
                            strValue = getSqlStringValue(var, var.Value)
                        End If

                        value &= strValue

                    Else
                        value &= "NULL"
                    End If
                    value &= Landador.Data.Layer.DataLayer.FieldsSeparator
                Next

                ' Drops the separator appended after the last value. With only the counter
                ' variable the row is just the timestamp.
                value = value.RemoveRight(Landador.Data.Layer.DataLayer.FieldsSeparator.Length)
            Catch ex As Exception
                Status = StatoEnum.Errore
                Logger.WriteException(testoLog(dispositivo, ex.ToString), True)
                Exit Sub
            End Try

            With DataLayer
                ' Opening happens outside the lock, so two timers may both see the layer closed
                ' here.
                If Not .Connected Then
                    .Open()
                End If

                Dim strSql As String = sqlInsert.FormatWith(dispositivo.Name, value)


                Try
                    Dim error_ As Boolean
                    ' The command text and execution share the single data layer with the other
                    ' tables' timers, so setting the query, running it and reading IsError are kept
                    ' together under the one lock of this connection.
                    SyncLock mSyncLock
                        .Sql = .ReplaceDelimiters(strSql)
                        .CommandType = CommandType.Text
                        .ExecuteNonQuery()
                        error_ = .IsError
                    End SyncLock

                    If error_ Then
                        Status = StatoEnum.Errore
                        Logger.WriteError(testoLog(dispositivo, .LastError), True)
                    Else
                        ' The general "G" pattern has no milliseconds, so "fff" is appended to
                        ' match the stored timestamp.
                        Dim ts As String = timestamp.ToString("G") & "." & timestamp.ToString("fff")
                        Logger.WriteTrace(testoLog(dispositivo, TestiDatabase.InseritoCampione.FormatWith(ts)), True)

                    End If

                Catch ex As Exception
                    Status = StatoEnum.Errore
                    Logger.WriteException(testoLog(dispositivo, ex.ToString), True)
                End Try

            End With

        End Sub

        Private Function getSqlStringValue(ByVal var As Variabile, ByVal value As Object) As String

            ' Passes the variable's declared Length, which limits string values.
            Return getSqlStringValue(value, var.Length)

        End Function

        ''' <summary>
        ''' The value must not be Nothing, because GetType is called on it. The Select matches exact
        ''' runtime types, and unlisted types fall to ToString with current-culture formatting.
        ''' </summary>
        Public Function getSqlStringValue(ByVal value As Object, ByVal length As Int32) As String

            Dim strValue As String

            Select Case value.GetType()
                Case GetType(Boolean)

                    ' Booleans become 1 and 0, not True and False.
                    If CBool(value) = True Then
                        strValue = "1"
                    Else
                        strValue = "0"
                    End If
                Case GetType(Byte)
                    strValue = DirectCast(value, Byte).ToString

                Case GetType(Int16)
                    strValue = DirectCast(value, Int16).ToString

                Case GetType(Int32)
                    strValue = DirectCast(value, Int32).ToString

                Case GetType(Int64)
                    strValue = DirectCast(value, Int64).ToString

                Case GetType(Single)
                    ' Invariant culture keeps "." as the decimal separator, so 1.5 is written as
                    ' 1.5 and never as 1,5 under a comma locale.
                    strValue = DirectCast(value, Single).ToString(CultureInfo.InvariantCulture)

                Case GetType(Double)
                    strValue = DirectCast(value, Double).ToString(CultureInfo.InvariantCulture)

                Case GetType(Date)
                    ' Dates use the layer's format without milliseconds, unlike the sample
                    ' timestamp in InsertSample.
                    strValue = DataLayer.DateTimeToString(value)

                Case GetType(String)
                    strValue = value.ToString

                    ' Strings are cut to the column length, embedded delimiters are doubled, and
                    ' the result is wrapped in delimiters. With length 3, "abcd" becomes "abc";
                    ' with a quote delimiter, "it's" becomes 'it''s'.
                    If strValue.Length > length Then
                        strValue = strValue.Substring(0, length)
                    End If

                    If Not String.IsNullOrEmpty(mDataLayer.StringDelimiter) Then
                        strValue = strValue.Replace(mDataLayer.StringDelimiter, mDataLayer.StringDelimiter & mDataLayer.StringDelimiter)
                    End If

                    strValue = mDataLayer.StringDelimiter & strValue & mDataLayer.StringDelimiter

                Case Else
                    strValue = value.ToString
            End Select

            Return strValue

        End Function

        ''' <summary>
        ''' Writes a single row of all variables, counter included, with no timestamp. This matches
        ''' the bidirectional table layout from CreateTable, and UpdateFirstRow later changes that
        ''' row. Unlike InsertSample, it does not check the driver, Enabled or Attivo.
        ''' </summary>
        Public Sub InsertRow0(ByVal dispositivo As Dispositivo)
            If Not Parent.Project.IsLicenzaDatabaseOK Then
                Exit Sub
            End If
            ' Caricamento del valore counter in tabella
            Const sqlInsert As String = "INSERT INTO {0} VALUES ({1})"

            Dim value As String = String.Empty

            Try
                For i = 0 To dispositivo.Variabili.Count - 1

                    Dim var = dispositivo.Variabili(i)
                    Dim proj = Parent.Project

                    If proj.DictionaryVars.ContainsKey(var) Then

                        Dim strValue As String = "NULL"

                        If proj.DictionaryVars(var).Map1.GetQuality = Communication.Quality.Valid Then
                            strValue = getSqlStringValue(var, var.Value)
                        End If

                        value &= strValue

                    Else
                        value &= "NULL"
                    End If

                    value &= Landador.Data.Layer.DataLayer.FieldsSeparator

                Next

                value = value.RemoveRight(Landador.Data.Layer.DataLayer.FieldsSeparator.Length)
            Catch ex As Exception
                Status = StatoEnum.Errore
                Logger.WriteException(testoLog(dispositivo, ex.ToString), True)
                Exit Sub
            End Try


            ' Opening, building and executing all happen under the lock here.
            SyncLock mSyncLock
                With DataLayer
                    If Not .Connected Then
                        .Open()
                    End If

                    Dim strSql As String = sqlInsert.FormatWith(dispositivo.Name, value)

                    .Sql = .ReplaceDelimiters(strSql)
                    .CommandType = CommandType.Text

                    Try
                        .ExecuteNonQuery()

                        If .IsError Then
                            Status = StatoEnum.Errore
                            Logger.WriteError(testoLog(dispositivo, .LastError), True)
                        Else
                            Logger.WriteTrace(testoLog(dispositivo, TestiDatabase.AggiuntaRiga), True)

                        End If

                    Catch ex As Exception
                        Status = StatoEnum.Errore
                        Logger.WriteException(testoLog(dispositivo, ex.ToString), True)
                    End Try

                End With
            End SyncLock

        End Sub

        Public Function GetFirstRow(ByVal dispositivo As Dispositivo) As System.Data.DataTable

            Dim strSqlDefault As String

            ' The dialect picks the one-row syntax. The text-file query has no limit and returns
            ' every row, and any unlisted type uses the SQL Server form.
            Select Case mTipoConnessione

                Case DatabaseTypes.SQLite
                    strSqlDefault = "SELECT * FROM [{0}] LIMIT 1"

                Case DatabaseTypes.MySql
                    strSqlDefault = "SELECT * FROM `{0}` LIMIT 1"

                Case DatabaseTypes.Access
                    strSqlDefault = "SELECT TOP 1 * FROM {0}"

                Case DatabaseTypes.TextFile
                    strSqlDefault = "SELECT * FROM {0}"

                Case Else
                    strSqlDefault = "SELECT TOP (1) * FROM [{0}]"

            End Select

            Dim strSql = strSqlDefault.FormatWith(dispositivo.Name)

            Dim dt As DataTable = Nothing

            SyncLock mSyncLock

                With DataLayer
                    If Not .Connected Then
                        .Open()
                    End If

                    .Sql = .ReplaceDelimiters(strSql)
                    .CommandType = CommandType.Text

                    Try
                        ' On an exception the error is logged and dt stays Nothing, so callers
                        ' must handle a Nothing result.
                        dt = .ExecuteDataTable
                    Catch ex As Exception
                        Logger.WriteException(testoLog(dispositivo, ex.Message), True)

                    End Try

                End With

            End SyncLock

            Return dt

        End Function

        ''' <summary>
        ''' Aggiorna il dato nel campo associato alla variabile. La tabella e' creata in funzione del nome del dispositivo, il
        ''' campo in funzione del nome della variabile. Deve venire inserita una riga valida nella tabella prima di poterla
        ''' aggiornare, ovviamente.
        ''' </summary>
        Public Sub UpdateFirstRow(ByVal dispositivo As Dispositivo, ByVal var As Variabile)
            If Not LandadorApplication.DriverAvviato OrElse Not Enabled OrElse Not dispositivo.Attivo Then
                Exit Sub
            End If

            SyncLock mSyncLock
                ' Placeholders are {0} the column (variable name), {1} the table (device name) and
                ' {2} the SQL value. For example, on MySql a device "Line1" with variable "Speed"
                ' equal to 12 gives UPDATE `Line1` SET `Speed` = 12 LIMIT 1;.
                Const strSqlUpdateSqlServer As String = "UPDATE TOP (1) [{1}] SET [{0}] = {2};"
                ' The text-file and SQLite forms carry no row limit, so they set the column in
                ' every row of the table.
                Const strSqlUpdateTsv As String = "UPDATE {1} SET {0} = {2}"
                Const strSqlUpdateMySql As String = "UPDATE `{1}` SET `{0}` = {2} LIMIT 1;"
                Const strSqlUpdateSQLite As String = "UPDATE [{1}] SET [{0}] = {2};"
                Const strSqlUpdateAccess As String = "UPDATE (SELECT TOP 1 [{0}] FROM [{1}]) SET [{0}] = {2};"

                ' The value is formatted before the query is chosen, with the same rules as
                ' inserts.
                Dim strValue As String = getSqlStringValue(var, var.Value)
                Dim strSql As String

                Select Case mTipoConnessione

                    Case DatabaseTypes.TextFile
                        strSql = strSqlUpdateTsv.FormatWith(var.Name, dispositivo.Name, strValue)

                    Case DatabaseTypes.SQLite
                        strSql = strSqlUpdateSQLite.FormatWith(var.Name, dispositivo.Name, strValue)

                    Case DatabaseTypes.MySql
                        strSql = strSqlUpdateMySql.FormatWith(var.Name, dispositivo.Name, strValue)

                    Case DatabaseTypes.Access
                        strSql = strSqlUpdateAccess.FormatWith(var.Name, dispositivo.Name, strValue)

                    Case Else
                        strSql = strSqlUpdateSqlServer.FormatWith(var.Name, dispositivo.Name, strValue)
                End Select

                With DataLayer
                    If Not .Connected Then
                        .Open()
                    End If

                    .Sql = .ReplaceDelimiters(strSql)
                    .CommandType = CommandType.Text

                    Try
                        ' IsError is not checked here, so a layer-reported failure is logged only
                        ' through the DatabaseError handler, and the ScritturaCampo info line is
                        ' still written.
                        .ExecuteNonQuery()

                        Logger.WriteInfo(testoLog(dispositivo, TestiDatabase.ScritturaCampo.FormatWith(var.Name, strValue)), True)

                    Catch ex As Exception
                        Logger.WriteException(testoLog(dispositivo, ex.Message), True)
                    End Try

                End With
            End SyncLock

        End Sub

        Public Sub CreateTable(ByVal dispositivo As Dispositivo)

            ' Table names are compared in upper case, so an existing table that differs only in
            ' case counts as present.
            If TableExist(dispositivo.Name.ToUpper()) = True Then
                Exit Sub
            End If

            Const strSqlCreateChangeSamples As String = "CREATE TABLE [{0}] ({1})"

            Const strSqlCreateSamples As String = "CREATE TABLE [{0}] ([Timestamp] DATETIME NOT NULL{1})"

            Dim strSql As String
            Dim iStart As Int32

            ' Bidirectional devices get a table of all variables, which InsertRow0 fills and
            ' UpdateFirstRow changes. Other devices get a Timestamp column plus variables from
            ' index 1, skipping the counter, for InsertSample rows.
            If dispositivo.BidirectionalUpdate Then
                strSql = strSqlCreateChangeSamples
                iStart = 0
            Else
                strSql = strSqlCreateSamples
                iStart = 1
            End If

            ' A sample device with only its counter, or a device with no variables, gets no table.
            If dispositivo.Variabili.Count <= iStart Then
                Exit Sub
            End If

            Dim i As Integer
            Dim strCols As String = String.Empty
            For i = iStart To dispositivo.Variabili.Count - 1

                Dim sqlDt As DatabaseDataType
                Dim var = dispositivo.Variabili(i)
                Dim strLength As String

                ' The variable's data type code is cast straight to the database type enumeration,
                ' so the two enumerations must share values.
                sqlDt = CType(var.TipoDati, DatabaseDataType)

                ' Uses mDataLayer rather than the property, so DataLayer must have been read
                ' first, as Connetti and InsertSample do before calling here.
                strLength = mDataLayer.GetSqlDatatype(sqlDt, var.Length)
                ' Only a bidirectional table starts at index 0, where no leading comma is wanted.
                ' Sample columns follow Timestamp, so each one starts with ", ". A sample device
                ' with counter and "Temp" gives CREATE TABLE [Dev] ([Timestamp] DATETIME NOT NULL,
                ' [Temp] type NULL).
                If i = 0 Then
                    strCols &= "[{0}] {1} NULL".FormatWith(var.Name, strLength)
                Else
                    strCols &= ", [{0}] {1} NULL".FormatWith(var.Name, strLength)
                End If

            Next

            With mDataLayer
                If Not .Connected Then
                    .Open()
                End If

                Dim strSqlCreateTable As String = strSql.FormatWith(dispositivo.Name, strCols)


                ' Bracketed names go through ReplaceDelimiters, which adapts them to the layer's
                ' dialect.
                .Sql = .ReplaceDelimiters(strSqlCreateTable)
                .CommandType = CommandType.Text

                Try
                    .ExecuteNonQuery()
                    If .IsError Then
                        Status = StatoEnum.Errore
                        Logger.WriteError(testoLog(dispositivo, .LastError), True)
                    Else
                        Logger.WriteTrace(testoLog(dispositivo, TestiDatabase.CreataTabella.FormatWith(dispositivo.Name)), True)

                    End If

                Catch ex As Exception
                    Status = StatoEnum.Errore
                    Logger.WriteError(testoLog(dispositivo, ex.Message), True)
                End Try

            End With

        End Sub

        ''' <summary>
        ''' Queries the layer's table list on every call and upper-cases it in place, so matching
        ''' ignores case.
        ''' </summary>
        Private Function getTablesUpper() As List(Of String)
            Dim tables = mDataLayer.GetTables(False)
            For i As Integer = 0 To tables.Count - 1
                tables(i) = tables(i).ToUpper
            Next
            Return tables
        End Function

        ''' <summary>
        ''' The name must already be upper case, as CreateTable passes it, because the comparison is
        ''' exact.
        ''' </summary>
        Public Function TableExist(ByVal name As String) As Boolean
            For Each table As String In getTablesUpper()
                If table = name Then
                    Return True
                End If
            Next
            Return False
        End Function

    End Class

End Namespace
