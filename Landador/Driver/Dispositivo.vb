' Holds the settings and runtime state of one metering device: IEC 62056-21 login data and date
' formats, HDLC/COSEM association parameters, profile-download choices, and the device's variables
' and object lists. Events are raised directly when no synchronizing target is set; otherwise they
' are queued onto the target's thread with BeginInvoke. Three System.Timers timers drive
' background behaviour: one resets variables stuck in error, one returns the device to online at
' the start phase, and one ends a waiting state through StopWaiting. Most setters either clamp
' their input or silently reject values outside the allowed range, so the field keeps its previous
' value.
Imports System.ComponentModel
Imports System.Threading
Imports System.Timers
Imports System.Xml.Serialization
Imports Landador.Driver.Cosem
Imports Landador.Driver.CosemIC
Imports Landador.Driver.Iec62056_21
Imports Landador.Extensions
Imports Landador.Modbus
Namespace Driver
Partial Public Class Dispositivo
    Implements INotifyPropertyChanged, IParentObject

    ''' <summary>
    ''' Public range limits for retry count, timeout and watch time, for callers that validate those
    ''' settings.
    ''' </summary>
    Public Const RetryMin As Integer = 0
    Public Const RetryMax As Integer = 8
    Public Const TimeoutMin As Integer = 0
    Public Const TimeoutMax As Integer = 32000
    Public Const WatchTimeMin As Integer = 1
    Public Const WatchTimeMax As Integer = 600
    'Evento di notifica delle modifiche di una proprieta
    Public Const PROP As String = "Property"

    ''' <summary>
    ''' Upper bound used by the RowNumProfileVariables setter when it clamps the number of profile
    ''' variable rows.
    ''' </summary>
    Public Const MAX_NUMERO_RIGHE_P As Integer = 10

    Private mName As String

    'Parametri di comunicazione Protocollo Dlms/Cosem
    ''' <summary>indirizzo dispositivo per protocollo IEC1107, ex:mIndirizzoIEC: 01ABC1ABCAB01</summary>
    Private mIndirizzoIEC As String
    ''' <summary>Password di accesso</summary>
    Private mPasswordLogin As String
    ''' <summary>
    ''' A blank mPasswordW5 makes PasswordW5Sended report True, so a device without this password is
    ''' treated as already having sent it.
    ''' </summary>
    Private mPasswordW5 As String
    Private mPasswordKey As String
    ''' <summary>Indica il numero di tentativi nell'invio del messaggio al dispositivo</summary>
    Private mRetryOnLRCError As Integer
    ''' <summary>Tempo di attesa in millisecondi tra due messaggi consecutivi verso lo stesso dispositivo</summary>
    Private mDelayBetweenMessages As Integer
    ''' <summary>Formato della data. Es dd/MM/yyyy oppure G; all'inizio il primo formato delle opzioni IEC</summary>
    Private mDateFormat As String = "yyMMdd"
    ''' <summary>Formato dell'ora. Es HH:mm:ss oppure T</summary>
    Private mTimeFormat As String = "HHmmss"
    ''' <summary>Formato dell'ora. Es HH:mm oppure t</summary>
    Private mTimeFormatShort As String = "HHmm"
    ''' <summary>Formato data + ora. Es dd/MM/yyyy + HH:mm:ss oppure g</summary>
    Private mDateTimeFormat As String = "yyMMddHHmmss"
    ''' <summary>Formato data + ora. Es dd/MM/yyyy + HH:mm oppure g</summary>
    Private mDateTimeFormatShort As String = "yyMMddHHmm"

    ''' <summary>
    ''' HDLC addressing. The setters accept only sizes 1, 2 or 4, client addresses 1 to 126, and
    ''' physical or logical addresses 0 to &amp;H3FFF. Any other value is ignored and the field
    ''' keeps its previous value, which starts at 0.
    ''' </summary>
    Private mHdlcAddressSize As Integer
    Private mHdlcLogicalAddress As Integer
    Private mHdlcPhysicalAddress As Integer
    Private mHdlcClientAddress As Integer


    ''' <summary>
    ''' mConformance is built lazily by the Conformance getter, using whatever mReferencing holds at
    ''' that first read.
    ''' </summary>
    Private mReferencing As ReferencingType
    Private mAuthentication As AuthenticationType
    Private mAuthenticationValue As String
    Private mConformance As Conformance
    Private mMaxPduSize As UShort
    Private mReadout As Boolean
    Private mAttivo As Boolean

    'Parametri di comunicazione Protocollo Iec62056_21

    Private ReadOnly mObjectList As New ObjectList
    ''' <summary>
    ''' Constructed with Me so the profile list can reach back to its owning device.
    ''' </summary>
    Private ReadOnly mGenericProfileList As New ProfileGenericList(Me)

    Private mIecWriteCommandW1 As Boolean


    ''' <summary>
    ''' Constructed with Me so the variable collection can reach back to its owning device.
    ''' </summary>
    Private ReadOnly mVariabili As New Variabili(Me)

    Private mOnline As Boolean
    Private mStato As StatoEnum
    Private mParent As Connessione

    ''' <summary>
    ''' Elapsed handlers are declared with Handles below. mTmrPresenza puts the device back online
    ''' at the start phase, mTmrPresenzaVar clears error states, and tmrWait ends the waiting state.
    ''' </summary>
    Private WithEvents mTmrPresenza As New System.Timers.Timer
    Private WithEvents mTmrPresenzaVar As New System.Timers.Timer
    Private WithEvents tmrWait As New System.Timers.Timer

    Private mVariableRefresh As VarInternal
    Private mVariableActive As VarInternal
    Private mVariableStatus As VarInternal
    Private mVariableReadProfile As VarInternal
    Private mVariableProfileName As VarInternal
    Private mVariableProfileIsRange As VarInternal
    Private mVariableReadProfileFrom As VarInternal
    Private mVariableReadProfileTo As VarInternal
    Private mVariableProfileIsEntry As VarInternal
    Private mVariableProfileEntryFrom As VarInternal
    Private mVariableProfileEntryTo As VarInternal

    ''' <summary>
    ''' When set, events and timer callbacks are marshalled to this object's thread instead of
    ''' running on the raising or thread-pool thread.
    ''' </summary>
    Private mTarget As ISynchronizeInvoke

    Private mPasswordW5Sended As Boolean

    ''' <summary>
    ''' Both accessors read through the module-level modMain.LandadorApplication, so every device
    ''' shares the same application and logger.
    ''' </summary>
    Private ReadOnly Property LandadorApplication As Landador.LandadorApplication
        Get
            Return modMain.LandadorApplication
        End Get
    End Property


    Private ReadOnly Property Logger As Landador.McLog.Log
        Get
            Return modMain.LandadorApplication.Logger
        End Get
    End Property

    Private mClockVariableName As String

    Private mSelectByRange As Boolean
    Private mSelectByEntry As Boolean


    ''' <summary>
    ''' A value of -1 means no schedule. The Schedule getter also writes -1 here when the stored ID
    ''' no longer resolves to a schedule.
    ''' </summary>
    Private mScheduleID As Integer

    Private mEnableDownloadProfile1 As Boolean
    Private mEnableDownloadProfile2 As Boolean
    ''' <summary>
    ''' Unset or pre-Anno2000 values are replaced on first read by the getters below, so they never
    ''' return Date.MinValue.
    ''' </summary>
    Private mDownloadProfile1From As Date
    Private mDownloadProfile2From As Date

    Private mSaveHistoricalDataIEC As Boolean
    Private mHistoricalDataIECFrom As DateTime

    Private mRowNumProfileVariables As Integer

    Private mCreateOnlyProfileVariables As Boolean

    Private mIsProfileToDownload As Boolean

    ''' <summary>
    ''' The list is expected to hold exactly this many entries. CheckDownloadDlmsProfiles enforces
    ''' that, and IsProfileToDownload indexes entries 0 to 3 directly.
    ''' </summary>
    Public Const MAX_DOWNLOAD_DLMS_PROFILES As Integer = 4
    Private ReadOnly mDownloadDlmsProfiles As New List(Of DownloadProfile)

    Private mReadoutNumber As Integer

    Private mHdlcSetupVersion As Integer
    Private mHdlcUseFrameSize As Boolean
    Private mMaxInfoFieldLengthTransmit As UShort
    Private mMaxInfoFieldLengthReceive As UShort
    Private mHdlcWindowSizeTransmit As UInteger
    Private mHdlcWindowSizeReceive As UInteger

    Private mPriority As Integer
    Private mServiceClass As Integer
    Private mUtcTimeZone As Boolean
    Private mUseProtocolVersion As Boolean

    Private mSecurity As Cosem.Security
    Private mUseCustomChallenge As Boolean
    Private mStoCChallenge As Byte()
    Private mCtoSChallenge As Byte()

    Private mReadReadout2 As Boolean
    Private mReadReadout3 As Boolean
    Private mReadoutNum As Integer


    ''' <summary>
    ''' With no Target, handlers run synchronously on the caller's thread. Otherwise BeginInvoke
    ''' queues them on the target's thread and this method returns before they run.
    ''' </summary>
    Private Sub OnNotifyPropertyChanged(ByVal info As String)
        Dim args As New PropertyChangedEventArgs(info)
        If Me.Target Is Nothing Then
            RaiseEvent PropertyChanged(Me, args)
        Else
            Target.BeginInvoke(PropertyChangedEvent, New Object() {Me, args})
        End If
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Public Event VarChanged As VarChangedEventHandler
    ''' <summary>
    ''' Same marshalling pattern as OnNotifyPropertyChanged, with empty EventArgs.
    ''' </summary>
    Friend Sub OnVarChanged()
        Dim args As New EventArgs()

        If Me.Target Is Nothing Then
            RaiseEvent VarChanged(Me, args)
        Else
            Target.BeginInvoke(VarChangedEvent, New Object() {Me, args})
        End If
    End Sub

    Public Event ObjectListReaded As ObjectListReadedEventHandler
    ''' <summary>
    ''' Sends the object list's current total count together with the caller's progress index and
    ''' the isObjectList flag. Under BeginInvoke, the count is taken when the call is queued, not
    ''' when it runs.
    ''' </summary>
    Friend Sub OnObjectListReaded(current As Integer, isObjectList As Boolean)

        If Me.Target Is Nothing Then
            RaiseEvent ObjectListReaded(Me, Me.mObjectList.Count, current, isObjectList)
        Else
            Target.BeginInvoke(ObjectListReadedEvent, New Object() {Me, Me.mObjectList.Count, current, isObjectList})
        End If

    End Sub

    Public Event Changed As EventHandler

    ''' <summary>
    ''' Reads the mTarget field directly rather than the Target property, but otherwise marshals the
    ''' same way as the other raisers.
    ''' </summary>
    Protected Sub OnChanged()
        Dim e As EventArgs = EventArgs.Empty


        If Me.mTarget Is Nothing Then
            RaiseEvent Changed(Me, e)
        Else
            Me.mTarget.BeginInvoke(ChangedEvent, New Object() {Me, e})
        End If
    End Sub


    ''' <summary>
    ''' Linear scan comparing names with VB string equality. When names are duplicated, only the
    ''' first match matters.
    ''' </summary>
    Public Function IsPresent(ByVal name As String) As Boolean
        For Each currentVar As Variabile In Variabili
            If currentVar.Name = name Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the first variable whose name matches, or Nothing when none matches.
    ''' </summary>
    Public Function GetVariabile(ByVal name As String) As Variabile
        For Each currentVar As Variabile In Variabili
            If currentVar.Name = name Then Return currentVar
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Same scan as IsPresent but on Indirizzo, iterating the backing field directly.
    ''' </summary>
    Public Function IsPresentAddress(ByVal address As String) As Boolean
        For Each currentVar As Variabile In mVariabili
            If currentVar.Indirizzo = address Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the first variable with the given address, or Nothing. If several variables share an
    ''' address, the later ones are never returned.
    ''' </summary>
    Public Function GetVariabileFromAddress(ByVal address As String) As Variabile
        For Each currentVar As Variabile In mVariabili
            If currentVar.Indirizzo = address Then Return currentVar
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Only ends the current wait through StopWaiting, stopping tmrWait and clearing mIsWaiting.
    ''' </summary>
    Public Sub Refresh()
        StopWaiting()
    End Sub

    ''' <summary>
    ''' Qualifies the device name with its parent's ID. For example, parent ItemID "C1" and name
    ''' "M1" give "C1.M1". With no parent the result is empty, whatever the name.
    ''' </summary>
    Public ReadOnly Property ItemID As String Implements IParentObject.ItemID
        Get
            If Me.mParent Is Nothing Then
                Return String.Empty
            Else
                Return Me.mParent.ItemID & "." & Me.mName
            End If
        End Get
    End Property

    ''' <summary>
    ''' System.Timers raises Elapsed on a thread-pool thread. If the target needs marshalling, the
    ''' handler re-posts itself there and returns. On the right thread, every variable in Errore
    ''' goes back to Indefinito; other states are left alone.
    ''' </summary>
    Private Sub mTmrPresenzaVar_Timer(ByVal source As Object, ByVal e As ElapsedEventArgs) Handles mTmrPresenzaVar.Elapsed
        If mTarget IsNot Nothing AndAlso mTarget.InvokeRequired Then
            Dim [delegate] As ElapsedEventHandler = New ElapsedEventHandler(AddressOf mTmrPresenzaVar_Timer)
            mTarget.BeginInvoke([delegate], New Object() {source, e})
        Else
            For Each v As Variabile In Me.Variabili
                If v.Status = StatoEnum.Errore Then
                    v.Status = StatoEnum.Indefinito
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Uses the same re-post pattern as the variable timer. It then restarts the device state
    ''' machine at Fase.Start and marks the device online.
    ''' </summary>
    Private Sub mTmrPresenza_Timer(ByVal source As Object, ByVal e As ElapsedEventArgs) Handles mTmrPresenza.Elapsed
        If mTarget IsNot Nothing AndAlso mTarget.InvokeRequired Then
            Dim [delegate] As ElapsedEventHandler = New ElapsedEventHandler(AddressOf mTmrPresenza_Timer)
            mTarget.BeginInvoke([delegate], New Object() {source, e})
        Else
            Me.mFase = Fase.Start
            Me.mOnline = True
        End If
    End Sub

    ''' <summary>
    ''' Fires on a thread-pool thread, which is why StopWaiting takes a lock.
    ''' </summary>
    Private Sub tmrWait_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles tmrWait.Elapsed
        Me.StopWaiting()
    End Sub

    ''' <summary>
    ''' The lock on Me makes stopping the timer and clearing mIsWaiting one step with respect to
    ''' other code locking this instance, such as the timer thread and Refresh callers.
    ''' </summary>
    Friend Sub StopWaiting()
        SyncLock Me
            tmrWait.Stop()
            Me.mIsWaiting = False
        End SyncLock
    End Sub

    ''' <summary>
    ''' The order matters: tags are removed while the old name is still in place, then re-added
    ''' under the new one. Presumably they are keyed by ItemID, which includes the name.
    ''' </summary>
    Public Property Name As String
        Get
            Return Me.mName
        End Get
        Set(ByVal value As String)
            RemoveTags()
            Me.mName = value
            AddTags()
            Me.OnNotifyPropertyChanged(NameOf(Name))
        End Set
    End Property

    Public ReadOnly Property DownloadDlmsProfiles() As List(Of DownloadProfile)
        Get
            Return mDownloadDlmsProfiles
        End Get
    End Property

    ''' <summary>Sistema eventuali errori di gestione dei profili da scaricare</summary>
    Public Sub CheckDownloadDlmsProfiles()

        ' Normalises the list to exactly four entries. For example, with 6 entries RemoveAt(4)
        ' runs twice, leaving 4. With 1 entry, the loop from 1 to 3 adds three new DownloadProfile
        ' objects. The literal 4 matches MAX_DOWNLOAD_DLMS_PROFILES.
        Dim dlmsProfiles As List(Of DownloadProfile) = mDownloadDlmsProfiles

        If dlmsProfiles.Count > 4 Then
            For index As Integer = 4 To dlmsProfiles.Count - 1
                dlmsProfiles.RemoveAt(4)
            Next
        End If

        ' When Count is already 4, this loop runs zero times.
        For index As Integer = dlmsProfiles.Count To 3
            dlmsProfiles.Add(New DownloadProfile())
        Next

    End Sub

    Public ReadOnly Property ObjectList() As ObjectList
        Get
            Return mObjectList
        End Get
    End Property

    Public ReadOnly Property GenericProfileList() As ProfileGenericList
        Get
            Return Me.mGenericProfileList
        End Get
    End Property

    Public ReadOnly Property Variabili As Variabili
        Get
            Return Me.mVariabili
        End Get
    End Property

    Public Property IndirizzoIEC As String
        Get
            Return mIndirizzoIEC
        End Get
        Set(ByVal value As String)
            mIndirizzoIEC = value
        End Set
    End Property

    Public Property PasswordLogin As String
        Get
            Return mPasswordLogin
        End Get
        Set(ByVal value As String)
            mPasswordLogin = value
        End Set
    End Property


    Public Property PasswordW5() As String
        Get
            Return Me.mPasswordW5
        End Get
        Set(ByVal value As String)
            Me.mPasswordW5 = value
        End Set
    End Property

    ''' <summary>
    ''' True when the flag has been set or when no W5 password is configured. The setter only
    ''' changes the flag, so a blank password still reads True after setting False.
    ''' </summary>
    <XmlIgnore>
    Public Property PasswordW5Sended() As Boolean
        Get
            Return Me.mPasswordW5Sended OrElse mPasswordW5.IsEmptyOrWhiteSpace
        End Get
        Set(ByVal value As Boolean)
            Me.mPasswordW5Sended = value
        End Set
    End Property

    ''' <summary>
    ''' Excluded from XML serialization, so it is not stored with the saved configuration.
    ''' </summary>
    <XmlIgnore>
    Friend Property PasswordKey As String
        Get
            Return Me.mPasswordKey
        End Get
        Set(ByVal value As String)
            Me.mPasswordKey = value
        End Set
    End Property


    Public Property DateFormat As String
        Get
            Return Me.mDateFormat
        End Get
        Set(ByVal value As String)
            Me.mDateFormat = value
        End Set
    End Property

    Public Property TimeFormat As String
        Get
            Return Me.mTimeFormat
        End Get
        Set(ByVal value As String)
            Me.mTimeFormat = value
        End Set
    End Property

    Public Property TimeFormatShort As String
        Get
            Return Me.mTimeFormatShort
        End Get
        Set(ByVal value As String)
            Me.mTimeFormatShort = value
        End Set
    End Property

    Public Property DateTimeFormat As String
        Get
            Return Me.mDateTimeFormat
        End Get
        Set(ByVal value As String)
            Me.mDateTimeFormat = value
        End Set
    End Property


    Public Property DateTimeFormatShort As String
        Get
            Return Me.mDateTimeFormatShort
        End Get
        Set(ByVal value As String)
            Me.mDateTimeFormatShort = value
        End Set
    End Property


    Public Property RetryOnLRCError As Integer
        Get
            Return mRetryOnLRCError
        End Get
        Set(ByVal value As Integer)
            mRetryOnLRCError = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only alias of RetryOnLRCError; both expose the same field.
    ''' </summary>
    Public ReadOnly Property MaxRetryOnError As Integer
        Get
            Return mRetryOnLRCError
        End Get
    End Property


    ''' <summary>
    ''' Runtime retry counter, kept out of XML serialization so it is not persisted.
    ''' </summary>
    <XmlIgnore>
    Public Property CurrentRetry As Integer
        Get
            Return mCurrentRetry
        End Get
        Set(ByVal value As Integer)
            mCurrentRetry = value
        End Set
    End Property

    Private mCurrentRetry As Integer

    ''' <summary>
    ''' Clamps to 0 to 500. For example, 750 is stored as 500 and -10 as 0.
    ''' </summary>
    Public Property DelayBetweenMessages As Integer
        Get
            Return Me.mDelayBetweenMessages
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then value = 0
            If value > 500 Then value = 500
            Me.mDelayBetweenMessages = value
        End Set
    End Property

    Public Property ScheduleID As Integer
        Get
            Return Me.mScheduleID
        End Get
        Set(ByVal value As Integer)
            Me.mScheduleID = value
        End Set
    End Property

    ''' <summary>
    ''' The getter has a side effect. A missing connection returns Nothing without touching the ID.
    ''' An ID not found in the project's schedules is reset to -1, so later reads return Nothing at
    ''' once.
    ''' </summary>
    Public ReadOnly Property Schedule As Schedule
        Get
            If mScheduleID = -1 Then Return Nothing
            If Me.Connessione Is Nothing Then Return Nothing

            Dim tmpSchedule = Connessione.Parent.Project.Schedules.GetSchedule(mScheduleID)
            If tmpSchedule Is Nothing Then
                mScheduleID = -1
                Return Nothing
            End If
            Return tmpSchedule
        End Get
    End Property


    Public Property EnableDownloadProfile1() As Boolean
        Get
            Return Me.mEnableDownloadProfile1
        End Get
        Set(ByVal value As Boolean)
            Me.mEnableDownloadProfile1 = value
        End Set
    End Property


    Public Property EnableDownloadProfile2() As Boolean
        Get
            Return Me.mEnableDownloadProfile2
        End Get
        Set(ByVal value As Boolean)
            Me.mEnableDownloadProfile2 = value
        End Set
    End Property


    ''' <summary>
    ''' A value earlier than modHelper.Anno2000, including the unset default, is replaced with the
    ''' first day of the month before the current one. That value is stored, so repeated reads
    ''' return the same date.
    ''' </summary>
    Public Property DownloadProfile1From() As DateTime
        Get
            If Me.mDownloadProfile1From < modHelper.Anno2000 Then
                mDownloadProfile1From = Now.StartOfMonth.AddMonths(-1)
            End If
            Return Me.mDownloadProfile1From
        End Get
        Set(ByVal value As DateTime)
            Me.mDownloadProfile1From = value
        End Set
    End Property


    ''' <summary>
    ''' Same defaulting rule as DownloadProfile1From: one month before the start of the current
    ''' month.
    ''' </summary>
    Public Property DownloadProfile2From() As DateTime
        Get
            If mDownloadProfile2From < modHelper.Anno2000 Then
                mDownloadProfile2From = Now.StartOfMonth.AddMonths(-1)
            End If
            Return Me.mDownloadProfile2From
        End Get
        Set(ByVal value As DateTime)
            Me.mDownloadProfile2From = value
        End Set
    End Property


    Public Property SaveHistoricalDataIEC() As Boolean
        Get
            Return Me.mSaveHistoricalDataIEC
        End Get
        Set(ByVal value As Boolean)
            Me.mSaveHistoricalDataIEC = value
        End Set
    End Property


    ''' <summary>
    ''' Same defaulting rule, but goes back six months from the start of the current month.
    ''' </summary>
    Public Property HistoricalDataIECFrom() As DateTime
        Get
            If mHistoricalDataIECFrom < modHelper.Anno2000 Then
                mHistoricalDataIECFrom = Now.StartOfMonth.AddMonths(-6)
            End If
            Return Me.mHistoricalDataIECFrom
        End Get
        Set(ByVal value As DateTime)
            Me.mHistoricalDataIECFrom = value
        End Set
    End Property


    ''' <summary>
    ''' Clamps to 0 to MAX_NUMERO_RIGHE_P. For example, 15 is stored as 10 and -3 as 0, which turns
    ''' off CreateProfileVariables.
    ''' </summary>
    Public Property RowNumProfileVariables() As Integer
        Get
            Return Me.mRowNumProfileVariables
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then value = 0
            If value > MAX_NUMERO_RIGHE_P Then value = MAX_NUMERO_RIGHE_P
            Me.mRowNumProfileVariables = value
        End Set
    End Property

    ''' <summary>
    ''' Derived rather than stored: True whenever at least one profile variable row is configured.
    ''' </summary>
    Public ReadOnly Property CreateProfileVariables As Boolean
        Get
            Return (Me.mRowNumProfileVariables > 0)
        End Get
    End Property


    Public Property CreateOnlyProfileVariables() As Boolean
        Get
            Return mCreateOnlyProfileVariables
        End Get
        Set(ByVal value As Boolean)
            Me.mCreateOnlyProfileVariables = value
        End Set
    End Property


    ''' <summary>
    ''' The Static local is per instance and persists between calls. It starts at Anno2000, so an
    ''' interval schedule fires on its first check. A True interval result resets it to Now. For
    ''' example, with IntervalloMinuti 15, a call 16 minutes after the last True returns True, and
    ''' an immediate second call returns False.
    ''' </summary>
    Private Function isAlwaysOrInterval() As Boolean
        Dim tmpSchedule As Schedule = Me.Schedule
        Static first As DateTime = modHelper.Anno2000
        If tmpSchedule IsNot Nothing Then
            If tmpSchedule.AlwaysEnabled Then
                Return True
            ElseIf tmpSchedule.IntervalloMinutiEnabled AndAlso Now.Subtract(first).TotalMinutes > tmpSchedule.IntervalloMinuti Then
                first = Now
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' isAlwaysOrInterval is called on every read, before any other check, so reading this property
    ''' can consume an interval tick even when the result is False.
    ''' </summary>
    <XmlIgnore>
    Public Property IsProfileToDownload() As Boolean
        Get
            Dim sch As Boolean = Me.isAlwaysOrInterval()
            If Me.IsProtocolIEC Then
                ' IEC case: a download is due when requested or scheduled, and at least one of the
                ' two IEC profiles is enabled.
                Return (mIsProfileToDownload OrElse sch) AndAlso (mEnableDownloadProfile1 OrElse mEnableDownloadProfile2)
            Else
                ' DLMS case: a download is due when requested or scheduled, and at least one of
                ' the four DLMS profiles is enabled. Indexing 0 to 3 needs the four-entry list
                ' that CheckDownloadDlmsProfiles guarantees.
                If mIsProfileToDownload OrElse sch Then
                    For index As Integer = 0 To 3
                        If mDownloadDlmsProfiles(index).Enabled Then
                            Return True
                        End If
                    Next
                End If
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            Me.mIsProfileToDownload = value
        End Set
    End Property


    ''' <summary>
    ''' Runtime counter excluded from XML serialization.
    ''' </summary>
    <XmlIgnore>
    Public Property ReadoutNumber() As Integer
        Get
            Return Me.mReadoutNumber
        End Get
        Set(ByVal value As Integer)
            Me.mReadoutNumber = value
        End Set
    End Property


    Public Property HdlcAddressSize As Integer
        Get
            Return Me.mHdlcAddressSize
        End Get
        Set(ByVal value As Integer)
            ' Only address sizes of 1, 2 or 4 are stored; any other value leaves the current size
            ' unchanged.
            If value = 1 OrElse value = 2 OrElse value = 4 Then
                Me.mHdlcAddressSize = value
            End If
        End Set
    End Property

    Public Property HdlcClientAddress As Integer
        Get
            Return Me.mHdlcClientAddress
        End Get
        Set(ByVal value As Integer)
            ' The range 1 to 126 excludes 0 and 127; out-of-range values are dropped silently.
            If value > 0 AndAlso value < 127 Then
                Me.mHdlcClientAddress = value
            End If
        End Set
    End Property


    Public Property HdlcPhysicalAddress As Integer
        Get
            Return Me.mHdlcPhysicalAddress
        End Get
        Set(ByVal value As Integer)
            ' &H3FFF is 16383, the largest value that fits in 14 bits. Values outside 0 to 16383
            ' are ignored.
            If value >= &H0 AndAlso value <= &H3FFF Then
                Me.mHdlcPhysicalAddress = value
            End If
        End Set
    End Property

    Public Property HdlcLogicalAddress As Integer
        Get
            Return Me.mHdlcLogicalAddress
        End Get
        Set(ByVal value As Integer)
            ' Same 0 to &H3FFF window as the physical address.
            If value >= &H0 AndAlso value <= &H3FFF Then
                Me.mHdlcLogicalAddress = value
            End If
        End Set
    End Property


    Public Property HdlcSetupVersion() As Integer
        Get
            Return Me.mHdlcSetupVersion
        End Get
        Set(ByVal value As Integer)
            Me.mHdlcSetupVersion = value
        End Set
    End Property

    Public Property HdlcUseFrameSize() As Boolean
        Get
            Return Me.mHdlcUseFrameSize
        End Get
        Set(ByVal value As Boolean)
            Me.mHdlcUseFrameSize = value
        End Set
    End Property

    Public Property MaxInfoFieldLengthTransmit() As UShort
        Get
            Return Me.mMaxInfoFieldLengthTransmit
        End Get
        Set(ByVal value As UShort)
            Me.mMaxInfoFieldLengthTransmit = value
        End Set
    End Property

    Public Property MaxInfoFieldLengthReceive() As UShort
        Get
            Return Me.mMaxInfoFieldLengthReceive
        End Get
        Set(ByVal value As UShort)
            Me.mMaxInfoFieldLengthReceive = value
        End Set
    End Property

    Public Property HdlcWindowSizeTransmit() As UInteger
        Get
            Return Me.mHdlcWindowSizeTransmit
        End Get
        Set(ByVal value As UInteger)
            Me.mHdlcWindowSizeTransmit = value
        End Set
    End Property

    Public Property HdlcWindowSizeReceive() As UInteger
        Get
            Return Me.mHdlcWindowSizeReceive
        End Get
        Set(ByVal value As UInteger)
            Me.mHdlcWindowSizeReceive = value
        End Set
    End Property

    Public Property Referencing As ReferencingType
        Get
            Return Me.mReferencing
        End Get
        Set(ByVal value As ReferencingType)
            Me.mReferencing = value
        End Set
    End Property

    Public Property Authentication As AuthenticationType
        Get
            Return Me.mAuthentication
        End Get
        Set(ByVal value As AuthenticationType)
            Me.mAuthentication = value
        End Set
    End Property


    Public Property AuthenticationValue As String
        Get
            Return Me.mAuthenticationValue
        End Get
        Set(ByVal value As String)
            Me.mAuthenticationValue = value
        End Set
    End Property


    ''' <summary>
    ''' Built on first read with the argument 24, then filled with defaults for the referencing type
    ''' set at that moment. Changing Referencing afterwards does not rebuild an existing
    ''' Conformance.
    ''' </summary>
    Public Property Conformance() As Conformance
        Get
            If Me.mConformance Is Nothing Then
                Me.mConformance = New Conformance(24)
                Me.mConformance.SetDefaultValue(mReferencing)
            End If
            Return Me.mConformance
        End Get
        Set(ByVal value As Conformance)
            Me.mConformance = value
        End Set
    End Property

    Public Property MaxPduSize As UShort
        Get
            Return Me.mMaxPduSize
        End Get
        Set(ByVal value As UShort)
            Me.mMaxPduSize = value
        End Set
    End Property

    Public Property Priority() As Integer
        Get
            Return Me.mPriority
        End Get
        Set(ByVal value As Integer)
            Me.mPriority = value
        End Set
    End Property

    Public Property ServiceClass() As Integer
        Get
            Return Me.mServiceClass
        End Get
        Set(ByVal value As Integer)
            Me.mServiceClass = value
        End Set
    End Property

    Public Property UtcTimeZone() As Boolean
        Get
            Return Me.mUtcTimeZone
        End Get
        Set(ByVal value As Boolean)
            Me.mUtcTimeZone = value
        End Set
    End Property

    Public Property UseProtocolVersion() As Boolean
        Get
            Return Me.mUseProtocolVersion
        End Get
        Set(ByVal value As Boolean)
            Me.mUseProtocolVersion = value
        End Set
    End Property


End Class
End Namespace
