Imports System.ServiceModel
Imports System.IO
Imports System.Reflection
Imports Landador.Driver.Cosem
Imports Landador.Driver.CosemIC
Imports Landador.Driver.DataLink
Imports Landador.Win32
Imports Landador.DriverIO
Imports Landador.Data
Imports Landador.ModbusSlave
Imports Landador.Utility
Imports Landador.Extensions
Imports Landador.Risorse
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports Landador.Driver.Cosem.ActaDlmsColConstants
Imports Landador.Driver

Namespace Driver
Public Class Connessione
    Implements IParentObject

#Region "DLMS Variables"

    ''' <summary>
    ''' DLMS request whose confirmation is awaited; cosemReadGetCon, cosemWriteCon, cosemSetCon and
    ''' cosemActionCon switch on it and raise BadCommand for a value they do not expect, and each
    ''' confirmation handler sets it back to None once the answer is consumed.
    ''' </summary>
    Private mLastCommand As DlmsCommands = DlmsCommands.None
    Private mDataLink As DataLink.DataLink
    Private mCosemAP As CosemAP
    ''' <summary>
    ''' Set by stopCommunication when it sends a COSEM release and a data-link disconnect; while it
    ''' is set, cosemTimeoutCallback treats a channel timeout as the disconnect confirmation, so
    ''' teardown still completes when no confirmation arrives.
    ''' </summary>
    Private mHdlcDisconnectRequest As Boolean = False
    ''' <summary>
    ''' Cursor into the object list being read in batches; updateCurrentObjectList starts scanning
    ''' here and leaves it one past the last index it examined.
    ''' </summary>
    Private mCurrentOLIndex As Integer
    ''' <summary>
    ''' Batch size used by updateCurrentObjectList; both of its branches set it to 1, so object-list
    ''' values are requested one element per GET or READ.
    ''' </summary>
    Private mNumberOfValuesRequest As Integer
    ''' <summary>
    ''' Elements of the request in flight; getAdOfCurrentObjectList and getVasOfCurrentObjectList
    ''' turn it into mListOfAD or mListOfVAS, and the confirmation handlers compare the answer count
    ''' against those lists before applying values.
    ''' </summary>
    Private mCurrentObjectList As New ObjectList
    Private mListOfVAS As New List(Of VariableAccessSpecification)
    ''' <summary>
    ''' Values to write, kept in the same order as mCurrentObjectList by writeVariablesReq and
    ''' actionReq.
    ''' </summary>
    Private mListOfData As New List(Of Cosem.Data)
    Private mListOfAD As New List(Of AttributeDescriptor)
    ''' <summary>
    ''' Elements chosen by the caller for the ReadOleValue task, consumed in batches by
    ''' readOleValueReq and readOleValueCon.
    ''' </summary>
    Private mElementsToRead As List(Of ObjectListElement)
    ''' <summary>
    ''' Number of queued variables handled per read, write or action request; every request builder
    ''' sets it to 1, and the confirmation handlers use it to know how many entries to pop from the
    ''' head of mVariabili.
    ''' </summary>
    Private mNumberOfVariablesRequest As Integer
    ''' <summary>
    ''' Index into the device's DownloadDlmsProfiles; setProfileReadingDlms scans it upward to 3, so
    ''' four profile slots are checked.
    ''' </summary>
    Private mLoadProfileIndex As Integer = 0
    ''' <summary>
    ''' Whole load-profile window to download; it is split into day-sized steps, mProfileSteps of
    ''' them, counted by mProfileCurrentStep, and each step's bounds are kept in
    ''' mStepProfileDateFrom and mStepProfileDateTo.
    ''' </summary>
    Private mProfileDateFrom As Date
    Private mProfileDateTo As Date
    Private mProfileSteps As Integer
    Private mProfileCurrentStep As Integer
    Private mStepProfileDateFrom As Date
    Private mStepProfileDateTo As Date

#End Region

    ''' <summary>
    ''' Raised by OnNotifyPropertyChanged; the Status setter raises it for "Status".
    ''' </summary>
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)

    ''' <summary>
    ''' Bounds published for callers that validate settings; the property setters below store
    ''' whatever value they are given.
    ''' </summary>
    Public Const PortaRemotaMin As Integer = 1
    Public Const PortaRemotaMax As Integer = 65535

    Public Const WatchTimeMin As Integer = 1
    Public Const WatchTimeMax As Integer = 600

    ''' <summary>
    ''' ReadIntervalTimeoutMax doubles as a milliseconds-per-second factor: delays between devices,
    ''' the error-retry interval and the modem call limit are all multiplied by it, so a WatchTime
    ''' of 30 becomes a 30000 ms retry interval.
    ''' </summary>
    Public Const ReadIntervalTimeoutMin As Integer = 1
    Public Const ReadIntervalTimeoutMax As Integer = 1000

    ''' <summary>
    ''' Period of the tmrPolling one-shot, armed by polling after a full lap in which no device had
    ''' anything to send.
    ''' </summary>
    Private Const MsTimerPolling As Double = 100

    ''' <summary>
    ''' Wait after the NUL string before moving to identification; tmrNullString_Elapsed handles it.
    ''' </summary>
    Private Const MsTimerNullString As Double = 1000

    ''' <summary>
    ''' Text logged for every channel or COSEM timeout.
    ''' </summary>
    Private Const TIMEOUT As String = "Timeout"

    ''' <summary>
    ''' Devices of this line; the collection is created with this connection as its owner, and
    ''' mDispositivoCorrente indexes into it.
    ''' </summary>
    Private mDispositivi As New Dispositivi(Me)
    Private mParent As Connessioni = Nothing
    Private mCommunicationType As CommunicationType
    Private mName As String
    ''' <summary>
    ''' Seconds before tmrErrore retries a failed connection; startTimerError and modemBadResponse
    ''' multiply it by 1000.
    ''' </summary>
    Private mWatchTime As Integer = 30
    Private mDescription As String
    ''' <summary>
    ''' When False, the Status setter forces any requested status to Disconnesso.
    ''' </summary>
    Private mAttivo As Boolean = True
    ''' <summary>
    ''' Internal tags published by AddTags; writes to them from outside arrive through
    ''' WriteVarInternal.
    ''' </summary>
    Private mVariableRefresh As VarInternal
    Private mVariableActive As VarInternal
    Private mStato As StatoEnum
    ''' <summary>
    ''' Polling is the continuous round-robin cycle; the other values are single-device jobs run on
    ''' SelectedDeviceIndex, whose end is announced through PerformAction.
    ''' </summary>
    Public Enum TaskType
        Polling
        Readout
        ReadIecLoadProfile1
        ReadIecLoadProfile2
        ReadObjectList
        ReadSapAssignmentList
        ReadGenericProfileDlms
        ReadOleValue
        ReadDlmsLoadProfile
    End Enum

    Private mTaskConn As TaskType = TaskType.Polling
    ''' <summary>
    ''' Synchronizing object used to marshal events and, through initTimers, timer ticks onto the
    ''' owner's thread; when Nothing, events are raised directly on the calling thread.
    ''' </summary>
    Private mTarget As ISynchronizeInvoke
    Private mChannelPh As ChannelPh                    ' ChannelPh base (channelSerialPort o channelTcp o null)
    ''' <summary>
    ''' One-shot (AutoReset is cleared in the constructor); a tick resumes polling if the line is
    ''' still connected.
    ''' </summary>
    Private WithEvents tmrPolling As New System.Timers.Timer(MsTimerPolling)
    ''' <summary>
    ''' Retry timer after a line error; its interval is set from WatchTime just before each start.
    ''' </summary>
    Private WithEvents tmrErrore As New System.Timers.Timer
    ''' <summary>
    ''' Started after a NUL string is sent; its handler stops it first, so it fires once per start.
    ''' </summary>
    Private WithEvents tmrNullString As New System.Timers.Timer(MsTimerNullString)
    ''' <summary>
    ''' One-shot pause between devices, armed by isDelayDevices.
    ''' </summary>
    Private WithEvents tmrDelay As New System.Timers.Timer
    ''' <summary>
    ''' Limits how long a modem call stays up; armed on CONNECT when the device's ModemTimeout is
    ''' above zero.
    ''' </summary>
    Private WithEvents tmrModemConnect As New System.Timers.Timer
    Private mBytComando() As Byte
    ''' <summary>
    ''' IEC message built by pollingDispositivo for the current Fase and sent as ASCII by
    ''' channelSend or channelSendReceive.
    ''' </summary>
    Private mMsgCmd As String
    ''' <summary>
    ''' Index of the device being served; dispositivoSuccessivo advances it modulo the device count.
    ''' </summary>
    Private mDispositivoCorrente As Integer
    ''' <summary>
    ''' Work queue for the current device: index 0 is the variable being read or written, and each
    ''' confirmation or IEC answer removes it, so an empty queue means the data exchange for that
    ''' device is done.
    ''' </summary>
    Private mVariabili As New List(Of Variabile)
    ''' <summary>
    ''' Variable whose write is in progress; getDataExchangeCommand and faseSuccessivaDlms take it
    ''' from GetVarToWrite, and the IEC reply handlers clear its InScrittura flag.
    ''' </summary>
    Private mVarToWrite As Variabile = Nothing
    Private mTipoConnessione As TipiConnessione = TipiConnessione.ConnCOM
    Private mPortaRemota As Integer = 8000
    Private mHostRemoto As String = "Server"
    Private mPortaCOM As Integer = 1
    Private mReadIntervalTimeout As Integer = 30
    ''' <summary>
    ''' Seconds to wait between devices; multiplied by 1000 for tmrDelay and for the blocking sleep
    ''' before an IEC restart.
    ''' </summary>
    Private mDelayBetweenDevices As Integer
    ''' <summary>
    ''' Length of the last frame seen by the framing check or log callbacks, exposed as ByteLetti.
    ''' </summary>
    Private mByteLetti As Integer = 0
    ''' <summary>
    ''' -1 means no single-device task; isLetturaSingola treats any value outside 0..Count-1 the
    ''' same way.
    ''' </summary>
    Private mSelectedDeviceIndex As Integer = -1
    ''' <summary>
    ''' Readout data sets kept after a single-device readout so the PerformAction handler can read
    ''' them through ReadoutDataSet.
    ''' </summary>
    Private mReadoutDataSet As List(Of DlmsDataSet) = New List(Of DlmsDataSet)
    ''' <summary>
    ''' Baud rate the serial port is running at; comparing it with the device's IEC rate decides
    ''' whether the port has to be reconfigured after the option-select message.
    ''' </summary>
    Private mCurrentBaudrate As Integer
    Private mIsSimulation As Boolean = False
    ''' <summary>
    ''' Time of the last physical disconnect; checkLastDisconnection keeps the next IEC connect at
    ''' least 500 ms after it.
    ''' </summary>
    Private mLastDisconnection As Date = Now
    ''' <summary>
    ''' Position in the A1700Commands sequence for devices where IsA1700 is set; getA1700command and
    ''' decodificaValoriA1700 advance it one member at a time.
    ''' </summary>
    Private mA1700command As A1700Commands
    ''' <summary>
    ''' True when the device's IEC serial parameters have no parity: ChannelPh.ParityEven sets
    ''' parity bits in software on each sent buffer and ChannelPh.ParityRemove strips them from
    ''' received ones.
    ''' </summary>
    Private mAddEvenParity As Boolean = False
    Private WithEvents mModem As Modem
    ''' <summary>
    ''' True from a CONNECT reply until NO CARRIER, a failed escape or the hang-up reply;
    ''' stopCommunication uses it to decide whether an escape must be sent first.
    ''' </summary>
    Private mModemConnected As Boolean

#Region "Variable Definitions"

    ''' <summary>
    ''' Timeouts seen while an escape is pending; the first one retries the escape through
    ''' stopCommunication, the second sends the hang-up command directly.
    ''' </summary>
    Dim mEscapeTimeoutNumber As Integer = 0
    ''' <summary>
    ''' Set when a stop is requested while the modem is still dialling; the later CONNECT reply then
    ''' sends an escape instead of starting the protocol.
    ''' </summary>
    Private mHangUpToDo As Boolean

    ''' <summary>
    ''' Names used by AddA1700Variables and decodificaValoriA1700: each prefix is combined with each
    ''' suffix, giving 9 × 4 = 36 names such as "CurrentA" or "VoltageTotal".
    ''' </summary>
    Private mSuffisso() As String = {"A", "B", "C", "Total"}
    Private mPrefisso() As String = {"Current", "Voltage", "ActivePower", "ReactivePower", "ApparentPower", "PowerFactor", "Frequency", "PhaseAngle", "PhaseRotation"}
    ''' <summary>
    ''' The first eight names are filled by the Total1 reply and the last two by Total2.
    ''' </summary>
    Private mTotals() As String = {"TotalImportWh", "TotalExportWh", "TotalQ1varh", "TotalQ2varh", "TotalQ3varh", "TotalQ4varh", "TotalVAh", "TotalCD1", "TotalCD2", "TotalCD3"}

#End Region

    Public Sub New()
        mVariableRefresh = New VarInternal("Refresh", String.Empty, True, False, Me)
        mVariableActive = New VarInternal("Active", String.Empty, True, False, Me)

        ' inizializzo i timers
        tmrPolling.AutoReset = False
        ' tmrErrore and tmrNullString keep AutoReset on, but their handlers call Stop first, so
        ' they also behave as one-shots.
        tmrDelay.AutoReset = False

        ' Goes through the property setter, so Disconnesso is pushed to the (still empty) device
        ' collection and StatusChanged and PropertyChanged are raised once at construction.
        Status = StatoEnum.Disconnesso
    End Sub

    Private ReadOnly Property LandadorApplication As LandadorApplication
        Get
            Return modMain.LandadorApplication
        End Get
    End Property

    Private ReadOnly Property Logger As Landador.McLog.Log
        Get
            Return modMain.LandadorApplication.Logger
        End Get
    End Property

#Region "Events"

    Public Event StatusChanged As EventHandler

    ''' <summary>
    ''' Raises the event directly when no Target is set; otherwise posts its backing delegate
    ''' StatusChangedEvent through Target.BeginInvoke, so handlers run asynchronously on the
    ''' target's thread.
    ''' </summary>
    Protected Sub OnStatusChanged()
        Dim e As EventArgs = EventArgs.Empty

        ' Check if anyone is listening to the event.
        If mTarget Is Nothing Then
            RaiseEvent StatusChanged(Me, e)
        Else
            mTarget.BeginInvoke(StatusChangedEvent, New Object() {Me, e})
        End If

    End Sub 'OnStatusChanged

    ''' <summary>
    ''' Announces the end (or failure) of a single-device task, carrying the device and the task;
    ''' marshalled through mTarget in the same way as StatusChanged.
    ''' </summary>
    Protected Sub OnPerformAction(ByVal device As Dispositivo, ByVal task As TaskType)
        Dim e As DeviceEventArgs = New DeviceEventArgs(device, task)
        ' Check if anyone is listening to the event.
        If mTarget Is Nothing Then
            RaiseEvent PerformAction(Me, e)
        Else
            mTarget.BeginInvoke(PerformActionEvent, New Object() {Me, e})
        End If

    End Sub 'OnPerformAction

    Public Event PerformAction As DeviceEventHandler

    ''' <summary>
    ''' Uses the Target property rather than the field, which returns the same object.
    ''' </summary>
    Protected Sub OnNotifyPropertyChanged(ByVal info As String)
        Dim e As New PropertyChangedEventArgs(info)

        ' Check if anyone is listening to the event.
        If Target Is Nothing Then
            RaiseEvent PropertyChanged(Me, e)
        Else
            Target.BeginInvoke(PropertyChangedEvent, New Object() {Me, e})
        End If
    End Sub 'OnNotifyPropertyChanged

#End Region

    ''' <summary>
    ''' When attached to a parent, the tags are removed before the rename and added back after it,
    ''' so they are dropped under the old ItemID and published under the new one.
    ''' </summary>
    Public Property Name As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            If mParent IsNot Nothing Then
                RemoveTags()
                mName = Value
                AddTags()
            Else
                mName = Value
            End If
        End Set
    End Property


    Public ReadOnly Property ItemID As String Implements IParentObject.ItemID
        Get
            Return mName
        End Get
    End Property

    Public Property WatchTime As Integer
        Get
            Return mWatchTime
        End Get
        Set(ByVal Value As Integer)
            mWatchTime = Value
        End Set
    End Property

    Public Property Description As String
        Get
            Return mDescription
        End Get
        Set(ByVal Value As String)
            mDescription = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning the current value does nothing; otherwise the Active tag is updated and, only
    ''' while the driver is running, the line is connected or disconnected at once.
    ''' </summary>
    Public Property Attivo As Boolean
        Get
            Return mAttivo
        End Get
        Set(ByVal Value As Boolean)
            If mAttivo = Value Then
                Exit Property
            End If
            mAttivo = Value
            VariableActive.Value = mAttivo

            If LandadorApplication.DriverAvviato Then
                If mAttivo Then
                    Connetti()
                Else
                    Disconnetti()
                End If
            End If

        End Set
    End Property

    <XmlIgnore()>
    Public Property Target As ISynchronizeInvoke
        Get
            Return mTarget
        End Get
        Set(ByVal Value As ISynchronizeInvoke)
            mTarget = Value
        End Set
    End Property

    ''' <summary>
    ''' The status is stored and both events are raised on every assignment, even when it does not
    ''' change; Disconnesso is pushed to every device, Errore turns every device to Indefinito, and
    ''' other values leave the devices untouched.
    ''' </summary>
    <XmlIgnore()>
    Public Property Status As StatoEnum
        Get
            Return mStato
        End Get
        Set(ByVal Value As StatoEnum)

            If Not mAttivo Then
                Value = StatoEnum.Disconnesso
            End If

            If Value = StatoEnum.Disconnesso Then
                For Each disp As Dispositivo In Dispositivi
                    disp.Status = StatoEnum.Disconnesso
                Next

            ElseIf Value = StatoEnum.Errore Then
                For Each disp As Dispositivo In Dispositivi
                    disp.Status = StatoEnum.Indefinito
                Next
            End If

            mStato = Value
            ' Raise an event only when it makes sense to do so.
            OnStatusChanged()
            OnNotifyPropertyChanged("Status")
        End Set
    End Property

    <XmlIgnore()>
    Public Property Parent As Connessioni
        Get
            Return mParent
        End Get
        Set(value As Connessioni)
            mParent = value
        End Set
    End Property

    Public ReadOnly Property Dispositivi As Dispositivi
        Get
            Return mDispositivi
        End Get
    End Property

    ''' <summary>
    ''' Copies by XML round trip through a memory stream, so only serialized members survive:
    ''' XmlIgnore members such as Target, Status, Parent and the task selection come back with their
    ''' constructor defaults, and the copy gets its own timers and no open channel.
    ''' </summary>
    Public Function DeepClone() As Connessione
        Dim ms As New MemoryStream

        ' Serialization
        Dim serializer As New XmlSerializer(Me.GetType())
        serializer.Serialize(ms, Me)
        ms.Position = 0

        ' Deserialization
        Return CType(serializer.Deserialize(ms), Connessione)

    End Function

    Friend ReadOnly Property VariableRefresh As VarInternal
        Get
            Return mVariableRefresh
        End Get
    End Property

    Friend ReadOnly Property VariableActive As VarInternal
        Get
            Return mVariableActive
        End Get
    End Property

    Public Property TipoConnessione As TipiConnessione
        Get
            Return mTipoConnessione
        End Get
        Set(ByVal Value As TipiConnessione)
            mTipoConnessione = Value
        End Set
    End Property

    Public Property PortaRemota As Integer
        Get
            Return mPortaRemota
        End Get
        Set(ByVal Value As Integer)
            mPortaRemota = Value
        End Set
    End Property

    Public Property HostRemoto As String
        Get
            Return mHostRemoto
        End Get
        Set(ByVal Value As String)
            mHostRemoto = Value
        End Set
    End Property

    Public Property PortaCOM As Integer
        Get
            Return mPortaCOM
        End Get
        Set(ByVal Value As Integer)
            mPortaCOM = Value
        End Set
    End Property

    Public Property ReadIntervalTimeout As Integer
        Get
            Return mReadIntervalTimeout
        End Get
        Set(ByVal Value As Integer)
            mReadIntervalTimeout = Value
        End Set
    End Property

    Public Property DelayBetweenDevices As Integer
        Get
            Return mDelayBetweenDevices
        End Get
        Set(ByVal Value As Integer)
            mDelayBetweenDevices = Value
        End Set
    End Property

    <XmlIgnore()>
    Public Property SelectedDeviceIndex As Integer
        Get
            Return mSelectedDeviceIndex
        End Get
        Set(ByVal value As Integer)
            mSelectedDeviceIndex = value
        End Set
    End Property

    <XmlIgnore()>
    Public Property TaskConn As TaskType
        Get
            Return mTaskConn
        End Get
        Set(value As TaskType)
            mTaskConn = value
        End Set
    End Property

    <XmlIgnore()>
    Friend ReadOnly Property ReadoutDataSet As List(Of DlmsDataSet)
        Get
            Return mReadoutDataSet
        End Get
    End Property

    <XmlIgnore()>
    Public ReadOnly Property ByteLetti As Integer
        Get
            Return mByteLetti
        End Get
    End Property

    <XmlIgnore()>
    Public Property IsSimulation As Boolean
        Get
            Return mIsSimulation
        End Get
        Set(ByVal value As Boolean)
            mIsSimulation = value
        End Set
    End Property

    ''' <summary>
    ''' The wrapper channel carries DLMS only; startCommunication rejects IEC devices on it.
    ''' </summary>
    Public ReadOnly Property IsWrapper As Boolean
        Get
            Return mTipoConnessione = TipiConnessione.WrapperTCP
        End Get
    End Property

    <XmlIgnore()>
    Public Property ElementsToRead As List(Of ObjectListElement)
        Get
            Return mElementsToRead
        End Get
        Set(value As List(Of ObjectListElement))
            mElementsToRead = value
        End Set
    End Property

    ''' <summary>
    ''' Retry after an error: the timer is stopped and, if the driver is still running, the whole
    ''' line is reconnected from the first device.
    ''' </summary>
    Private Sub tmrErroreElapsed(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrErrore.Elapsed
        tmrErrore.Stop()
        If LandadorApplication.DriverAvviato Then
            Connetti()
        End If
    End Sub

    ''' <summary>
    ''' Fires after a lap in which every device was skipped; polling resumes only if the line is
    ''' still connected.
    ''' </summary>
    Private Sub tmrPolling_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrPolling.Elapsed
        tmrPolling.Stop()
        If mStato = StatoEnum.Connesso Then
            polling()
        End If
    End Sub

    ''' <summary>
    ''' The NUL string gets no answer, so after the wait the device goes to the identification phase
    ''' that suits it and polling sends that request.
    ''' </summary>
    Private Sub tmrNullString_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrNullString.Elapsed
        tmrNullString.Stop()

        If dispositivoCorrente.IsPozyton Then
            dispositivoCorrente.Fase = Fase.PozytonIdentification
        Else
            dispositivoCorrente.Fase = Fase.RequestIdentification
        End If

        polling()
    End Sub

    ''' <summary>
    ''' Runs polling after the pause between devices; tmrDelay is one-shot, so it does not fire
    ''' again until isDelayDevices starts it.
    ''' </summary>
    Private Sub tmrDelay_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrDelay.Elapsed
        Logger.WriteTrace(testoLog("end delay."), True)
        polling()
    End Sub

    ''' <summary>
    ''' True only for an index inside the device list: with three devices, -1 and 3 both give False
    ''' and 0..2 give True.
    ''' </summary>
    Private Function isLetturaSingola() As Boolean
        Return mSelectedDeviceIndex >= 0 AndAlso mSelectedDeviceIndex < mDispositivi.Count
    End Function

    ''' <summary>
    ''' Binds every timer's Elapsed to Target's thread once; only tmrPolling is checked because all
    ''' five are set together, and when Target is Nothing the bindings stay Nothing and Elapsed runs
    ''' on a thread-pool thread.
    ''' </summary>
    Private Sub initTimers()

        If tmrPolling.SynchronizingObject Is Nothing Then
            tmrDelay.SynchronizingObject = Target
            tmrPolling.SynchronizingObject = Target
            tmrErrore.SynchronizingObject = Target
            tmrNullString.SynchronizingObject = Target
            tmrModemConnect.SynchronizingObject = Target
        End If
    End Sub

    ''' <summary>
    ''' Looks for the next device with something to do: pollingDispositivo returns True to skip a
    ''' device and False once it has sent a message, after which the channel callbacks drive that
    ''' device. If a whole lap comes back to the starting index, tmrPolling is armed; for example,
    ''' with devices 0..2 and current 1, skipping 1, 2 and 0 returns to 1 and starts the 100 ms
    ''' timer.
    ''' </summary>
    Private Sub polling()
        If mStato <> StatoEnum.Connesso Then
            Exit Sub
        End If

        Try
            'eseguo il check fino trovare un dispositivo che debba comunicare
            Dim currentDisposit As Integer = mDispositivoCorrente
            While pollingDispositivo()
                dispositivoSuccessivo()

                If currentDisposit = mDispositivoCorrente Then
                    tmrPolling.Start()
                    Exit Sub
                End If
            End While

        Catch ex As Exception
            Logger.WriteException(testoLog(ex.ToString), True)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the message for the current device's Fase. Returns True when nothing was sent, so the
    ''' caller moves to the next device; returns False when a message or a connection is under way
    ''' and a callback will continue.
    ''' </summary>
    Private Function pollingDispositivo() As Boolean
        Try

            Dim currentDevice As Dispositivo
            currentDevice = dispositivoCorrente
            With currentDevice
                ' Offline devices stay skipped until Disconnetti sets Online back to True;
                ' IsWaiting is set by stopCommunication when a device has no task left, and within
                ' this class only Connetti clears it.
                If (Not .Online) OrElse .IsWaiting Then
                    Return True
                End If

                ' A device with no variables cannot be polled, so it is taken offline;
                ' single-device tasks are exempt because they do not read the variable list.
                If (.Variabili.Count = 0) AndAlso (Not isLetturaSingola()) Then
                    Logger.WriteError(testoLog(TestiCommon.InitPolling2.FormatWith(.Name)), True)
                    .Online = False
                    Return True
                End If

                Select Case .Fase

                    ' A new session: the task is chosen here, and startCommunication opens the
                    ' physical channel whose connected callback continues the exchange.
                    Case Fase.Start

                        ' For IEC devices a single-device task maps TaskType to MeterTask; in
                        ' polling, a task already pending (such as a second readout) is kept,
                        ' otherwise Readout or ReadVariables is chosen from the device's Readout
                        ' flag.
                        If .IsProtocolIEC Then
                            'se il task e' letturaSingola devo selezionare il tipo di operazione da elaborare
                            If isLetturaSingola() Then
                                Select Case mTaskConn
                                    Case TaskType.Readout
                                        .Task = MeterTask.Readout
                                    Case TaskType.ReadIecLoadProfile1
                                        .Task = MeterTask.ReadLoadProfile1
                                    Case TaskType.ReadIecLoadProfile2
                                        .Task = MeterTask.ReadLoadProfile2
                                End Select
                            Else
                                If .Task = MeterTask.None Then
                                    If .Readout Then
                                        .Task = MeterTask.Readout
                                    Else
                                        .Task = MeterTask.ReadVariables
                                    End If
                                End If
                            End If
                        Else
                            ' Devices that are not IEC carry no MeterTask; their work is chosen by
                            ' mTaskConn in eseguiFase.
                            .Task = MeterTask.None
                        End If

                        Return startCommunication()

                    ' Eight NUL characters are sent with no answer expected; tmrNullString picks
                    ' up one second later, and returning False stops this polling pass.
                    Case Fase.SendNullString
                        mMsgCmd = Chr(0) & Chr(0) & Chr(0) & Chr(0) & _
                        Chr(0) & Chr(0) & Chr(0) & Chr(0)

                        channelSend(mMsgCmd)
                        tmrNullString.Start()

                        Return False

                    Case Fase.RequestIdentification
                        ' Devices where IsPozyton is set get the request without an address and
                        ' with readout number 0.
                        If currentDevice.IsPozyton Then
                            mMsgCmd = IEC62056_21.GetRequestIdentificationMessage(String.Empty, 0)
                        Else
                            mMsgCmd = IEC62056_21.GetRequestIdentificationMessage(currentDevice.IndirizzoIEC, currentDevice.ReadoutNumber)
                        End If

                    Case Fase.PozytonIdentification
                        mMsgCmd = IEC62056_21.GetPozytonIdentificationMessage(currentDevice.IndirizzoIEC)

                    ' Builds the option-select message. For DLMS devices the mode is 2 with HDLC
                    ' protocol control and the DLMS baud rate, and the phase moves to DlmsProtocol
                    ' before sending; for an IEC readout the device's ReadoutNum is the mode and
                    ' the phase moves to Readout; any other IEC task uses mode 1 and stays in
                    ' SetMode until the reply arrives.
                    Case Fase.SetMode
                        Dim protocolCtrl As ProtocolControl = ProtocolControl.Normal
                        Dim readoutMode As Integer = 0
                        Dim dataRateToUse As SerialParameters
                        If currentDevice.ProtocolType = ProtocolType.DLMS Then
                            readoutMode = 2
                            protocolCtrl = ProtocolControl.HDLC
                            currentDevice.Fase = Fase.DlmsProtocol
                            dataRateToUse = currentDevice.DlmsSerialParameters

                        Else
                            If currentDevice.Task = MeterTask.Readout Then
                                readoutMode = currentDevice.ReadoutNum
                                currentDevice.Fase = Fase.Readout
                            Else
                                readoutMode = 1
                            End If

                            dataRateToUse = currentDevice.IecSerialParameters
                        End If

                        mMsgCmd = IEC62056_21.GetOptionSelectMessage(protocolCtrl, dataRateToUse.BaudRate, readoutMode)

                    ' Write, read or profile command chosen by getDataExchangeCommand, which may
                    ' also change Fase.
                    Case Fase.DataExchange
                        mMsgCmd = getDataExchangeCommand(currentDevice)

                    Case Fase.SendPasswordW5
                        mMsgCmd = IEC62056_21.GetWritePasswordW5Message(currentDevice.PasswordW5)

                    Case Fase.SendLoginPassword
                        If currentDevice.IsA1700 OrElse currentDevice.IsCewePrometer Then
                            mMsgCmd = IEC62056_21.GetLoginPasswordP2Message(currentDevice.PasswordLogin, currentDevice.PasswordKey, currentDevice.IsA1700)
                        Else
                            mMsgCmd = IEC62056_21.GetLoginPasswordP1Message(currentDevice.PasswordLogin)
                        End If

                    Case Fase.StopCom
                        mMsgCmd = IEC62056_21.GetBreakMessage()

                End Select

                ' Phases with nothing to send (or an empty command) make the caller skip to the
                ' next device.
                If String.IsNullOrWhiteSpace(mMsgCmd) Then
                    Return True
                End If

                ' Each device has its own answer timeout, applied before every send.
                mChannelPh.SetTimeout(currentDevice.Timeout)

                mByteLetti = 0

                ' DLMS after an IEC opening: if the device answers the option select, the port is
                ' moved to the IEC rate when needed and the answer is awaited (the Ack or
                ' AckOptionSelect reply then calls changeIecToDlms); otherwise the switch to DLMS
                ' happens straight away.
                If currentDevice.Fase = Fase.DlmsProtocol Then
                    channelSend(mMsgCmd)
                    If currentDevice.ResponseOnSetMode Then
                        If mCurrentBaudrate <> currentDevice.IecSerialParameters.BaudRate Then
                            changeSerialParameters(currentDevice.IecSerialParameters)
                        End If
                        mChannelPh.Receive()
                    Else
                        changeIecToDlms()
                    End If

                ElseIf currentDevice.Fase = Fase.StopCom Then
                    channelSend(mMsgCmd)
                    If currentDevice.IsModem AndAlso (Not currentDevice.Task = MeterTask.None) Then
                        If currentDevice.SendNullString Then
                            currentDevice.Fase = Fase.SendNullString
                        Else
                            If currentDevice.IsPozyton Then
                                currentDevice.Fase = Fase.PozytonIdentification
                            Else
                                currentDevice.Fase = Fase.RequestIdentification
                            End If
                        End If
                        Threading.Thread.Sleep(2000)
                        polling()
                    Else
                        If stopCommunication() Then
                            currentDevice.Status = StatoEnum.Connesso
                            If (Not currentDevice.Task = MeterTask.None) Then
                                If mDelayBetweenDevices > 0 Then
                                    ' Blocks the thread for mDelayBetweenDevices seconds (a value
                                    ' of 3 sleeps 3000 ms) before reopening the IEC session.
                                    Threading.Thread.Sleep(mDelayBetweenDevices * ReadIntervalTimeoutMax)
                                End If
                                startIecCommunication(currentDevice.StartAt300)
                            Else
                                pollingOrDelay()
                            End If
                        End If

                    End If
                ElseIf (currentDevice.Fase = Fase.SetMode OrElse currentDevice.Fase = Fase.Readout) AndAlso mCurrentBaudrate <> currentDevice.IecSerialParameters.BaudRate AndAlso mTipoConnessione = TipiConnessione.ConnCOM Then
                    delayBetweenMessages()
                    channelSend(mMsgCmd)
                    changeSerialParameters(currentDevice.IecSerialParameters)
                    mChannelPh.Receive()
                Else
                    delayBetweenMessages()
                    If String.IsNullOrWhiteSpace(mMsgCmd) Then
                        Return True
                    End If

                    channelSendReceive(mMsgCmd)
                End If

            End With
            Return False

        Catch ex As Exception
            ' Any failure ends the session, puts the line into error and arms the retry timer, and
            ' the device is skipped.
            Logger.WriteException(testoLog(dispositivoCorrente, ex.ToString), True)

            stopCommunication()
            startTimerError()
            Return True

        End Try

    End Function

    ''' <summary>
    ''' Decides what to send during IEC data exchange: devices where IsA1700 is set follow their own
    ''' command sequence, a pending write takes priority over reads, and a read task consumes the
    ''' variable queue head first. Empty strings tell pollingDispositivo to skip the device.
    ''' </summary>
    Private Function getDataExchangeCommand(ByVal disp As Dispositivo) As String
        With disp

            If .IsA1700 Then
                Return getA1700command()
            End If

            'verifico se c'e' da scrivere una variabile
            mVarToWrite = .GetVarToWrite

            If mVarToWrite Is Nothing Then

                Select Case .Task

                    Case MeterTask.ReadVariables
                        ' With the queue empty the phase is advanced; if that ends the session a
                        ' break is returned, otherwise the method recurses to build the command
                        ' for the new task.
                        If mVariabili.Count = 0 Then
                            faseSuccessivaIEC(disp)
                            If .Fase = Fase.StopCom Then
                                Return IEC62056_21.GetBreakMessage()
                            End If
                            Return getDataExchangeCommand(disp)
                        End If
                        Return IEC62056_21.GetReadCommandMessage(mVariabili(0).Indirizzo)

                    Case MeterTask.ReadLoadProfile1, MeterTask.ReadLoadProfile2
                        Return stepReadProfileIec(disp)

                    Case Else
                        Return String.Empty
                End Select

            Else

                'verifico se l'apparecchiatura richiede la password W5 per scrivere
                If .MeterConfig.Options.IsIecWriteWithPassword Then
                    .Fase = Fase.W5
                    Return IEC62056_21.GetWriteCommandMessage(mVarToWrite.Indirizzo, mVarToWrite.ValueToWriteIec, Not .IecWriteCommandW1, .PasswordW5)
                Else

                    If .PasswordW5Sended Then
                        .Fase = Fase.W5

                        Return IEC62056_21.GetWriteCommandMessage(mVarToWrite.Indirizzo, mVarToWrite.ValueToWriteIec, Not .IecWriteCommandW1, "")
                    Else
                        .Fase = Fase.SendPasswordW5
                        Return IEC62056_21.GetWritePasswordW5Message(.PasswordW5)
                    End If
                End If
            End If
        End With
    End Function

    ''' <summary>
    ''' Encodes as ASCII, so characters outside that range are sent as '?'; parity is set on the
    ''' encoded copy, never on the string, and the channel's send result is returned.
    ''' </summary>
    Private Function channelSend(ByVal str As String) As Boolean
        Dim b As Byte() = System.Text.Encoding.ASCII.GetBytes(str)

        If mAddEvenParity Then
            ChannelPh.ParityEven(b)
        End If

        Return mChannelPh.Send(b)
    End Function

    ''' <summary>
    ''' Same encoding and parity as channelSend; nothing happens when no channel is open.
    ''' </summary>
    Private Sub channelSendReceive(ByVal str As String)
        Dim b As Byte() = System.Text.Encoding.ASCII.GetBytes(str)

        If mAddEvenParity Then
            ChannelPh.ParityEven(b)
        End If

        If mChannelPh IsNot Nothing Then mChannelPh.SendAndReceive(b)
    End Sub

    ''' <summary>
    ''' Either polls the next device now or arms tmrDelay, whose tick polls instead.
    ''' </summary>
    Private Sub pollingOrDelay()
        If Not isDelayDevices() Then
            polling()
        End If
    End Sub

    ''' <summary>
    ''' Starts the inter-device delay when one is configured: a DelayBetweenDevices of 5 sets a 5000
    ''' ms one-shot and returns True so the caller does not poll now.
    ''' </summary>
    Private Function isDelayDevices() As Boolean
        If mDelayBetweenDevices > 0 Then
            tmrDelay.Interval = mDelayBetweenDevices * ReadIntervalTimeoutMax
            tmrDelay.Start()
            Logger.WriteTrace(testoLog("start delay."), True)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Blocks the calling thread for the device's delay in milliseconds before the next message;
    ''' used on both IEC and DLMS paths.
    ''' </summary>
    Private Sub delayBetweenMessages()
        With dispositivoCorrente
            If .DelayBetweenMessages > 0 Then
                Logger.WriteTrace(testoLog(dispositivoCorrente, _
                                           "Delay between Messages (" & .DelayBetweenMessages & " ms)"), True)
                System.Threading.Thread.Sleep(.DelayBetweenMessages)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Keeps at least 500 ms between the last disconnect and a new connect: a disconnect 120 ms ago
    ''' sleeps 380 ms; a negative difference (clock moved back) or 500 ms or more does not wait.
    ''' </summary>
    Private Sub checkLastDisconnection()
        Dim dTime As Double = (Now - mLastDisconnection).TotalMilliseconds
        If dTime >= 0 AndAlso dTime < 500 Then
            Logger.WriteTrace(testoLog("Waiting to connect."), True)
            System.Threading.Thread.Sleep(CInt(500 - dTime))
        End If
    End Sub

    ''' <summary>
    ''' True only for an active variable not in error whose Scrivi flag is set.
    ''' </summary>
    Private Function daScrivere(ByVal v As Variabile) As Boolean
        If (Not v.Attivo) OrElse v.Status = StatoEnum.Errore OrElse Not v.Scrivi Then
            Return False
        End If
        Return True
    End Function

    Public Overrides Function ToString() As String
        Return mName
    End Function

#Region "Log"

    ''' <summary>
    ''' With a device, the log line names both the connection and the device; without one, only the
    ''' connection.
    ''' </summary>
    Friend Function testoLog(ByVal disp As Dispositivo, ByVal msg As String) As String
        If disp Is Nothing Then
            Return TestiCommon.ConnessioneLog.FormatWith(mName, msg)
        Else
            Return TestiCommon.ConnessioneDispositivo.FormatWith(mName, disp.Name, msg)
        End If
    End Function

    Friend Function testoLog(ByVal msg As String) As String
        Return testoLog(Nothing, msg)
    End Function

    ''' <summary>
    ''' Binary frames are logged as hyphen-separated hex bytes.
    ''' </summary>
    Private Sub dataLogDlms(ByVal bytes As Byte(), ByVal send As Boolean)
        dataLogDlms(BitConverter.ToString(bytes), send)
    End Sub

    Private Sub dataLogDlms(ByVal str As String, ByVal send As Boolean)
        Dim direction As String
        If send Then
            direction = "=> "
        Else
            direction = "<= "
        End If
        Logger.WriteDati(testoLog(dispositivoCorrente, direction & str), True)
    End Sub

    Private Sub dataLogIEC(ByVal str As String, ByVal send As Boolean)
        Dim direction As String
        If send Then
            direction = "=> "
        Else
            direction = "<= "
        End If
        Logger.WriteDati(testoLog(dispositivoCorrente, direction & getFormattedLog(str)), True)
    End Sub

    Private Sub dataLogIEC(ByVal bytes As Byte(), ByVal send As Boolean)
        dataLogIEC(System.Text.Encoding.ASCII.GetString(bytes), send)
    End Sub

    ''' <summary>
    ''' Makes IEC frames readable: known control characters become tags, CR is dropped, LF becomes a
    ''' line break except as the last character, and any other last character is shown as [BCC], the
    ''' block check closing the frame. For example STX "AB" ETX followed by a check byte prints
    ''' "[STX]AB[ETX][BCC]"; a frame ending in a control character shows that tag instead.
    ''' </summary>
    Friend Shared Function getFormattedLog(ByVal s As String) As String
        Dim sb As New System.Text.StringBuilder
        For i As Integer = 0 To s.Length - 1
            Dim c As String = s.Substring(i, 1)
            Select Case c
                Case ChrW(0)
                    sb.Append("[NUL]")
                Case ChrW(6)
                    sb.Append("[ACK]")
                Case ChrW(2)
                    sb.Append("[STX]")
                Case ChrW(3)
                    sb.Append("[ETX]")
                Case ChrW(4)
                    sb.Append("[ETO]")
                Case ChrW(21)
                    sb.Append("[NAK]")
                Case ChrW(1)
                    sb.Append("[SOH]")
                Case vbCr
                    ' ignorato
                Case vbLf
                    If i < s.Length - 1 Then
                        sb.Append(vbCrLf)
                    End If
                Case Else
                    If i = s.Length - 1 Then
                        sb.Append("[BCC]")
                    Else
                        sb.Append(s.Substring(i, 1))
                    End If
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Application-layer trace lines are logged only when DecodeProtocolApplication is on.
    ''' </summary>
    Private Sub applicationLog(ByVal str As String, ByVal send As Boolean)
        If LandadorApplication.DecodeProtocolApplication Then
            dataLogDlms("Application Frame - " & str, send)
        End If
    End Sub

    ''' <summary>
    ''' Modem replies are logged on one line, with line endings removed.
    ''' </summary>
    Private Sub dataLogModem(ByVal str As String, ByVal send As Boolean)
        Dim direction As String
        If send Then
            direction = "=> "
        Else
            direction = "<= "
        End If
        Logger.WriteDati(testoLog(dispositivoCorrente, direction & str.Replace(vbCrLf, String.Empty).Replace(vbCr, String.Empty)), True)
    End Sub

    Private Sub dataLogModem(ByVal bytes As Byte(), ByVal send As Boolean)
        dataLogModem(System.Text.Encoding.ASCII.GetString(bytes), send)
    End Sub

    ''' <summary>
    ''' True logs the connected message, False the "connecting" message; serial links show e.g.
    ''' "COM3 - 9600" and TCP links "host:port". Modem links count as serial because the check looks
    ''' at the channel's type.
    ''' </summary>
    Private Sub logConnessione(ByVal connesso As Boolean)
        Dim channelText As String
        If isSerialPort() Then
            channelText = "COM" & mPortaCOM & " - " & mCurrentBaudrate
        Else
            channelText = mHostRemoto & ":" & mPortaRemota
        End If
        If connesso Then
            Logger.WriteInfo(testoLog(dispositivoCorrente, TestiApp.PhysicalLayer & TestiComuni.connesso & " (" & channelText & ")"), True)
        Else
            Logger.WriteInfo(testoLog(dispositivoCorrente, TestiCommon.Connetti.FormatWith(channelText)), True)
        End If
    End Sub

#End Region

#Region "Connection"

    ''' <summary>
    ''' Moves round-robin, for example from index 2 of three devices back to 0, and restarts the new
    ''' device from Start; the device count must be above zero.
    ''' </summary>
    Private Sub dispositivoSuccessivo()
        mDispositivoCorrente = (mDispositivoCorrente + 1) Mod Dispositivi.Count
        dispositivoCorrente.Fase = Fase.Start
    End Sub

    ''' <summary>
    ''' Nothing when there are no devices; otherwise the index is used as stored, without a range
    ''' check here.
    ''' </summary>
    Private ReadOnly Property dispositivoCorrente As Dispositivo
        Get
            If mDispositivi.Count = 0 Then
                Return Nothing
            Else
                Return mDispositivi(mDispositivoCorrente)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Starts the line. With no devices the line goes into error; in simulation everything is
    ''' marked connected without opening a channel. Polling starts at device 0 and clears any single
    ''' selection; other tasks need a valid SelectedDeviceIndex and quietly return otherwise.
    ''' Per-device session state is reset before the first poll.
    ''' </summary>
    Public Sub Connetti()
        If mDispositivi.Count = 0 Then
            Logger.WriteError(TestiCommon.InitPolling.FormatWith(Name), True)
            Status = StatoEnum.Errore
            Exit Sub
        End If

        Dim disp As Dispositivo
        If mIsSimulation Then
            Status = StatoEnum.Connesso
            For Each disp In Dispositivi
                disp.Status = StatoEnum.Connesso
                For Each v As Variabile In disp.Variabili
                    v.Status = StatoEnum.Connesso
                Next
            Next
        Else
            If mTaskConn = TaskType.Polling Then
                mSelectedDeviceIndex = -1
                mDispositivoCorrente = 0
            Else
                If Not isLetturaSingola() Then
                    Exit Sub
                End If
                mDispositivoCorrente = mSelectedDeviceIndex
            End If

            For Each disp In mDispositivi
                disp.ReadoutNumber = 0
                disp.IsWaiting = False
                disp.CurrentRetry = 0
                disp.Task = MeterTask.None
            Next

            dispositivoCorrente.Fase = Fase.Start
            Status = StatoEnum.Connesso
            polling()
        End If
    End Sub

    ''' <summary>
    ''' Returns True to skip the device (polling while the driver is stopped, or the line or device
    ''' inactive) and False once a connection has been started. The variable queue is rebuilt for
    ''' the device's protocol first, then the channel is opened for IEC (including DLMS devices that
    ''' open with IEC) or for DLMS, dialling first when the device uses a modem.
    ''' </summary>
    Private Function startCommunication() As Boolean
        If Not isLetturaSingola() AndAlso Not LandadorApplication.DriverAvviato Then
            Return True
        End If

        Dim disp As Dispositivo = dispositivoCorrente
        With disp
            If mAttivo AndAlso .Attivo Then
                If .IsProtocolIEC Then
                    initVariabiliIEC(disp)
                Else
                    initVariabiliDlms(disp)
                End If

                If .IsProtocolIEC OrElse .StartWithIEC Then
                    ' The wrapper channel carries DLMS only, so an IEC opening on it marks the
                    ' device offline and in error.
                    If IsWrapper Then
                        Logger.WriteError(TestiApp.WrapperTcpError.FormatWith(Name), True)
                        .Online = False
                        .Status = StatoEnum.Errore
                        Return True
                    End If

                    If .IsModem Then
                        startModemCommunication(.IecSerialParameters)
                    Else
                        startIecCommunication(.StartAt300)
                    End If
                Else
                    ' Direct DLMS sessions need no software parity and start in the DlmsProtocol
                    ' phase.
                    mAddEvenParity = False
                    .Fase = Fase.DlmsProtocol
                    If .IsModem Then
                        startModemCommunication(.DlmsSerialParameters)
                    Else
                        startDlmsCommunication()
                    End If
                End If
                Return False
            Else
                Return True
            End If
        End With
    End Function

    ''' <summary>
    ''' Opens the IEC channel. On a direct port, parity is added in software when the port itself
    ''' has none, and the session can open at 300 baud when StartAt300 is set; the rate is raised
    ''' later by changeSerialParameters after the option select. Devices where IsA1700 is set use
    ''' RTS/CTS flow control.
    ''' </summary>
    Private Sub startIecCommunication(ByVal is300bps As Boolean)
        Dim disp As Dispositivo = dispositivoCorrente
        disp.Fase = Fase.StartCom
        initTimers()

        Select Case mTipoConnessione
            Case TipiConnessione.ConnCOM
                With disp.IecSerialParameters
                    mAddEvenParity = (.Parity = ParityEnum.None)
                    If is300bps Then
                        mCurrentBaudrate = 300
                    Else
                        mCurrentBaudrate = .BaudRate
                    End If
                    Dim serialParams As Landador.DriverIO.SerialParameters
                    If dispositivoCorrente.IsA1700 Then
                        serialParams = New Landador.DriverIO.SerialParameters(mPortaCOM, mCurrentBaudrate, .DataBits, .StopBits, .Parity, FlowControlEnum.RtsCts)
                    Else
                        serialParams = New Landador.DriverIO.SerialParameters(mPortaCOM, mCurrentBaudrate, .DataBits, .StopBits, .Parity)
                    End If
                    mChannelPh = getNewSerialPort(serialParams)
                End With

            Case TipiConnessione.ConnComOnTcp
                Dim tcpParams As New TCPParameters(mHostRemoto, mPortaRemota)
                mChannelPh = New ChannelSerialOnTcp(tcpParams)
                mAddEvenParity = (disp.IecSerialParameters.Parity = ParityEnum.None)

            Case TipiConnessione.ConserethTCP
                Dim conserethParams As New TCPParameters(mHostRemoto, mPortaRemota)
                mChannelPh = New ChannelConserethOnTcp(conserethParams)
                ' The Consereth channel never gets software parity.
                mAddEvenParity = False
        End Select

        ' Callbacks are bound before Connect, so the connected event reaches
        ' iecChannelConnectedCallback.
        setIECCallback()
        checkLastDisconnection()
        logConnessione(False)
        If mChannelPh IsNot Nothing Then mChannelPh.Connect()
    End Sub

    ''' <summary>
    ''' Opens the DLMS channel directly; on a serial port it always uses the DLMS baud rate and
    ''' RTS/CTS flow control, and the wrapper is carried over ChannelSerialOnTcp.
    ''' </summary>
    Private Sub startDlmsCommunication()
        Dim disp As Dispositivo = dispositivoCorrente
        disp.Fase = Fase.StartCom
        initTimers()

        Select Case mTipoConnessione
            Case TipiConnessione.ConnCOM
                With disp.DlmsSerialParameters
                    mCurrentBaudrate = .BaudRate
                    Dim serialParams As New Landador.DriverIO.SerialParameters(mPortaCOM, .BaudRate, .DataBits, .StopBits, .Parity, FlowControlEnum.RtsCts)
                    mChannelPh = getNewSerialPort(serialParams)
                End With

            Case TipiConnessione.ConnComOnTcp
                Dim tcpParams As New TCPParameters(mHostRemoto, mPortaRemota)
                mChannelPh = New ChannelSerialOnTcp(tcpParams)

            Case TipiConnessione.ConserethTCP
                Dim conserethParams As New TCPParameters(mHostRemoto, mPortaRemota)
                mChannelPh = New ChannelConserethOnTcp(conserethParams)

            Case TipiConnessione.WrapperTCP
                Dim wrapperParams As New TCPParameters(mHostRemoto, mPortaRemota)
                mChannelPh = New ChannelSerialOnTcp(wrapperParams)
        End Select

        setDlmsCallback()
        logConnessione(False)
        ' The connected callback starts the data-link connect, and from there the DLMS chain runs
        ' through dataLinkConnectCon, cosemOpenCon and eseguiFase.
        mChannelPh.Connect()
    End Sub

    ''' <summary>
    ''' Opens the serial port for the modem without flow control, at the rate of the protocol the
    ''' call will carry; modemChannelConnectedCallback dials as soon as the port is open.
    ''' </summary>
    Private Sub startModemCommunication(ByVal serialParameters As SerialParameters)
        dispositivoCorrente.Fase = Fase.StartCom
        initTimers()

        Dim serialParams As Landador.DriverIO.SerialParameters
        With serialParameters
            mCurrentBaudrate = .BaudRate
            serialParams = New Landador.DriverIO.SerialParameters(mPortaCOM, mCurrentBaudrate, .DataBits, .StopBits, .Parity, FlowControlEnum.None)
            mChannelPh = getNewSerialPort(serialParams)
        End With

        setModemCallback()
        logConnessione(False)
        mChannelPh.Connect()
    End Sub

    ''' <summary>
    ''' Only direct serial links are reconfigured; TCP-based channels keep their settings. The
    ''' device's SleepAfterSetMode is passed to the port, and mCurrentBaudrate follows so later
    ''' comparisons see the new rate.
    ''' </summary>
    Private Sub changeSerialParameters(ByVal parameters As SerialParameters)
        Dim disp As Dispositivo = dispositivoCorrente
        If mTipoConnessione = TipiConnessione.ConnCOM Then
            Dim serialParams As Landador.DriverIO.SerialParameters
            With parameters
                serialParams = New Landador.DriverIO.SerialParameters(mPortaCOM, .BaudRate, .DataBits, .StopBits, .Parity)
            End With
            getSerialPort().ChangeSettings(serialParams, disp.SleepAfterSetMode)
            mCurrentBaudrate = parameters.BaudRate
            logConnessione(True)
        End If
    End Sub

    ''' <summary>
    ''' After the IEC option select is accepted, the port moves to the DLMS rate, new DataLink and
    ''' CosemAP objects are bound, and after a 200 ms pause the data-link connect starts the DLMS
    ''' chain.
    ''' </summary>
    Private Sub changeIecToDlms()
        Dim disp As Dispositivo = dispositivoCorrente
        changeSerialParameters(disp.DlmsSerialParameters)
        setDlmsCallback()
        System.Threading.Thread.Sleep(200)
        mDataLink.ConnectReq()
    End Sub

    ''' <summary>
    ''' After CONNECT the modem line is treated as a freshly connected IEC channel.
    ''' </summary>
    Private Sub changeModemToIec()
        setIECCallback()
        doIecChannelConnected()
    End Sub

    Private Sub changeModemToDlms()
        setDlmsCallback()
        mDataLink.ConnectReq()
    End Sub

    ''' <summary>
    ''' Rebinds the modem handlers so the escape and hang-up replies reach
    ''' modemChannelDataReceivedCallback.
    ''' </summary>
    Private Sub changeToModem()
        setModemCallback()
    End Sub

    ''' <summary>
    ''' Stops the line. mStato is set first, so polling and the timer handlers, which check for
    ''' Connesso, stop starting new work during teardown; every device is then put back online with
    ''' its profile read request cleared, and the final Status assignment pushes Disconnesso to the
    ''' devices and raises the events.
    ''' </summary>
    Public Sub Disconnetti()
        If mIsSimulation Then
            Status = StatoEnum.Disconnesso
            Logger.WriteTrace(testoLog(TestiComuni.disconnesso), True)
            Exit Sub
        End If

        mStato = StatoEnum.Disconnesso
        stopCommunication()

        For Each disp As Dispositivo In mDispositivi
            disp.VariableReadProfile.Value = False
            disp.Online = True
        Next

        Status = StatoEnum.Disconnesso
    End Sub

    ''' <summary>
    ''' Tears the session down in stages and returns True only when the channel is closed. It
    ''' returns False when a COSEM release and data-link disconnect were just sent
    ''' (dataLinkDisconnectCon or a timeout calls it again), when an escape was sent to a connected
    ''' modem (the hang-up reply calls it again), or while a dial is still in progress (CONNECT
    ''' triggers the escape).
    ''' </summary>
    Private Function stopCommunication() As Boolean
        Dim disp As Dispositivo = dispositivoCorrente
        If disp Is Nothing Then
            Return True
        End If

        ' Static local, so it is per instance and survives between calls: the first DLMS call
        ' sends the disconnect and sets it to 1, the second call sees 1, skips the disconnect and
        ' completes the teardown, and the counter goes back to 0.
        Static disconnectRequests As Integer = 0

        ' NRM is the data-link state of an established link, so a disconnect is only exchanged
        ' when the link is up.
        If mCommunicationType = CommunicationType.DLMS AndAlso mChannelPh IsNot Nothing AndAlso mDataLink IsNot Nothing Then
            Dim sendDisconnect As Boolean = mDataLink.State = DataLink.DataLinkState.NRM

            ' Over TCP, a socket that has already dropped cannot carry the disconnect exchange, so
            ' teardown goes straight on.
            If mTipoConnessione = TipiConnessione.ConnComOnTcp AndAlso Not DirectCast(mChannelPh, ChannelSerialOnTcp).SocketConnected() Then
                sendDisconnect = False
            End If

            If mTipoConnessione = TipiConnessione.ConserethTCP AndAlso Not DirectCast(mChannelPh, ChannelConserethOnTcp).SocketConnected() Then
                sendDisconnect = False
            End If

            If disconnectRequests > 0 Then
                sendDisconnect = False
            End If

            If sendDisconnect Then
                disconnectRequests += 1
                mHdlcDisconnectRequest = True
                mCosemAP.ReleaseReq(False)
                mDataLink.DisconnectReq()
                Return False
            End If
        End If

        disconnectRequests = 0
        mHangUpToDo = False

        ' A connected, idle modem must first be escaped to command mode; a modem still dialling is
        ' left alone and mHangUpToDo makes the CONNECT handler escape instead.
        If mChannelPh IsNot Nothing AndAlso disp.IsModem AndAlso mModem IsNot Nothing Then
            If mModem.Command = Modem.ModemCommands.None AndAlso mModemConnected Then
                changeToModem()
                sendEscape()
                Return False
            End If

            If mModem.Command = Modem.ModemCommands.Dial Then
                mHangUpToDo = True
                Return False
            End If
        End If

        ' Every timer is stopped here, tmrErrore included, so callers that want a retry call
        ' startTimerError after this.
        tmrErrore.Stop()
        tmrPolling.Stop()
        tmrNullString.Stop()
        tmrDelay.Stop()
        tmrModemConnect.Stop()

        ' Session objects are dropped; the next session builds new ones in setDlmsCallback and
        ' dialModem.
        mDataLink = Nothing
        mCosemAP = Nothing
        mModem = Nothing

        If mChannelPh IsNot Nothing Then
            Try
                mChannelPh.Disconnect()
            Catch ex As Exception
                Logger.WriteException(testoLog(disp, ex.ToString), True)
            End Try
            mChannelPh = Nothing
            mLastDisconnection = Now
            Logger.WriteTrace(testoLog(disp, TestiApp.PhysicalLayer & TestiComuni.disconnesso), True)
        End If

        ' A device with no task left is parked so pollingDispositivo skips it; a device with a
        ' pending task, such as a further readout, is not.
        If disp.Task = MeterTask.None Then
            disp.IsWaiting = True
        End If

        disp.Fase = Fase.Start

        ' Single-device tasks report here whenever teardown completes, whatever the reason.
        If isLetturaSingola() Then
            OnPerformAction(disp, mTaskConn)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Logs the error, takes the device offline in error and starts teardown; callers decide
    ''' whether to move on.
    ''' </summary>
    Private Sub errorStopCom(ByVal msg As String)
        Logger.WriteError(testoLog(dispositivoCorrente, msg), True)
        With dispositivoCorrente
            .Online = False
            .Status = StatoEnum.Errore
        End With
        stopCommunication()
    End Sub

    Public Sub Refresh()
        For Each disp As Dispositivo In Dispositivi
            disp.Refresh()
        Next
    End Sub

    ''' <summary>
    ''' Publishes the two connection tags with good quality and sets Active to the current state,
    ''' then lets each device publish its own.
    ''' </summary>
    Friend Sub AddTags()
        LandadorApplicationOpc.AddTag(VariableRefresh, Quality.Good)
        LandadorApplicationOpc.AddTag(VariableActive, Quality.Good)
        VariableActive.Value = mAttivo

        For Each disp As Dispositivo In mDispositivi
            disp.AddTags()
        Next
    End Sub

    Friend Sub RemoveTags()
        For Each disp As Dispositivo In mDispositivi
            disp.RemoveTags()
        Next

        LandadorApplicationOpc.RemoveTag(VariableRefresh, Quality.Good)
        LandadorApplicationOpc.RemoveTag(VariableActive, Quality.Good)
    End Sub

    ''' <summary>
    ''' Returns the name unchanged if free. A trailing run of up to five digits is incremented with
    ''' its width kept: "Meter09" tries "Meter10", and "Meter99" gives "Meter100" because the format
    ''' only pads. Names without such digits, or with six or more, get "_1", "_2" and so on
    ''' appended: "Meter" gives "Meter_1".
    ''' </summary>
    Public Function GetUniqueDispName(ByVal name As String) As String
        If Not IsPresent(name) Then
            Return name
        End If

        Dim digitsRegex As New Regex("\d+$")
        Dim digitsMatch As Match = digitsRegex.Match(name)
        If digitsMatch.Success And digitsMatch.Length < 6 Then
            Dim baseName As String = name.Substring(0, name.Length - digitsMatch.Length)
            Dim number As Integer = CInt(digitsMatch.Value) + 1
            Dim numberFormat As String = New String("0"c, digitsMatch.Length)
            Do
                If Not IsPresent(baseName & number.ToString(numberFormat)) Then
                    Return baseName & number.ToString(numberFormat)
                End If
                number += 1
            Loop
        Else
            Dim index As Integer = 1
            Do
                If Not IsPresent(name & "_" & index) Then
                    Return name & "_" & index
                End If
                index += 1
            Loop
        End If
    End Function

    ''' <summary>
    ''' Compares each device name with the given one using the String = operator.
    ''' </summary>
    Public Function IsPresent(ByVal name As String) As Boolean
        For Each disp As Dispositivo In mDispositivi
            If disp.Name = name Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function GetDispositivo(ByVal name As String) As Dispositivo
        For Each disp As Dispositivo In mDispositivi
            If disp.Name = name Then
                Return disp
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Refresh is a momentary trigger: a value that converts to True refreshes every device, and
    ''' both the tag and the written value are reset to False. For Active, a value that cannot be
    ''' converted is ignored; otherwise the Attivo setter connects or disconnects the line. The
    ''' method returns True in all cases.
    ''' </summary>
    Friend Function WriteVarInternal(ByVal var As VarInternal, ByRef newVal As Object) As Boolean Implements IParentObject.WriteVarInternal
        If var Is VariableRefresh Then
            Dim doRefresh As Boolean
            Try
                doRefresh = CBool(newVal)
            Catch ex As Exception
                doRefresh = False
            End Try
            If doRefresh Then
                Refresh()
            End If
            var.Value = False
            newVal = False
        End If

        If var Is VariableActive Then
            Dim active As Boolean
            Try
                active = CBool(newVal)
            Catch ex As Exception
                Return True
            End Try
            Attivo = active
            newVal = active
        End If

        Return True
    End Function

#End Region

#Region "DLMS"

    ''' <summary>
    ''' Binds the DLMS handlers for the current device. The old callbacks are cleared first so IEC
    ''' or modem handlers cannot fire while the new DataLink and CosemAP are built, and since both
    ''' are new objects nothing from an earlier session carries over.
    ''' </summary>
    Private Sub setDlmsCallback()
        Dim disp As Dispositivo = dispositivoCorrente

        With mChannelPh
            .ErrorCallback = Nothing
            .ConnectedCallback = Nothing
            .TimeoutCallback = Nothing
            .LogCallback = Nothing
            .DataReceivedCallback = Nothing
        End With

        If IsWrapper Then
            mDataLink = New DataLink.WrapperTCP(mChannelPh, disp.GetWrapperParameters())
        Else
            mDataLink = New DataLink.HdlcProtocol(mChannelPh, disp.GetHdlcParameters())
        End If

        With mChannelPh
            .ErrorCallback = AddressOf dlmsErrorChannelCallback
            .ConnectedCallback = AddressOf dlmsChannelConnectedCallback
            .LogCallback = AddressOf dlmsChannelLogCallback
            .TimeoutCallback = AddressOf cosemTimeoutCallback
        End With

        With mDataLink
            .ConnectCon = AddressOf dataLinkConnectCon
            .DisconnectCon = AddressOf dataLinkDisconnectCon
            .LogCallback = AddressOf dataLinkLogCallback
            .ErrorCallback = AddressOf cosemErrorCallback
        End With

        mCosemAP = New CosemAP(mDataLink, disp)
        With mCosemAP
            .OnlyGetRequestNormal = True
            .ErrorCallback = AddressOf cosemErrorCallback
            .OpenCon = AddressOf cosemOpenCon
            .ReleaseCon = AddressOf cosemReleaseCon
            .ReadGetCon = AddressOf cosemReadGetCon
            .WriteCon = AddressOf cosemWriteCon
            .ActionCon = AddressOf cosemActionCon
            .SetCon = AddressOf cosemSetCon
            .LogCallback = AddressOf cosemLogCallback
        End With

        ' The framing check tells the channel when a whole HDLC or wrapper frame has arrived;
        ' FixedResponseLength is set to Integer.MinValue, the value used in every callback set of
        ' this class. The Consereth channel is given no framing check.
        Select Case mTipoConnessione
            Case TipiConnessione.ConnCOM
                With getSerialPort()
                    .ReadIntervalTimeout = ReadIntervalTimeout
                    .CheckIncomingData = AddressOf checkIncomingDataDLMS
                    .FixedResponseLength = Integer.MinValue
                End With

            Case TipiConnessione.ConnComOnTcp, TipiConnessione.WrapperTCP
                With DirectCast(mChannelPh, ChannelSerialOnTcp)
                    .ReadIntervalTimeout = ReadIntervalTimeout
                    .CheckIncomingData = AddressOf checkIncomingDataDLMS
                    .FixedResponseLength = Integer.MinValue
                End With

            Case TipiConnessione.ConserethTCP
                With DirectCast(mChannelPh, ChannelConserethOnTcp)
                    .ReadIntervalTimeout = ReadIntervalTimeout
                    .FixedResponseLength = Integer.MinValue
                End With
        End Select

        ' DLMS frames carry no software parity, even when the IEC opening used it.
        mAddEvenParity = False
        mCommunicationType = CommunicationType.DLMS
        mChannelPh.SetTimeout(disp.Timeout)
    End Sub

    ''' <summary>
    ''' Records the byte count and returns whatever the wrapper or HDLC frame check reports for the
    ''' bytes received so far.
    ''' </summary>
    Private Function checkIncomingDataDLMS(ByVal bytes As Byte()) As Integer
        mByteLetti = bytes.Length
        Dim result As Integer
        If IsWrapper Then
            result = DataLink.WrapperTCP.CheckIncomingData(bytes)
        Else
            result = DataLink.HdlcFrame.CheckIncomingData(bytes)
        End If
        Return result
    End Function

    ''' <summary>
    ''' A single-device task fully disconnects, goes back to Start and reports. In polling the
    ''' device is taken offline in error; a dropped socket on a TCP link also resets its phase. The
    ''' next device is polled only when teardown completed (mChannelPh is Nothing); otherwise the
    ''' pending disconnect confirmation carries on.
    ''' </summary>
    Private Sub dlmsErrorChannelCallback(ByVal sender As Object, ByVal e As MsgEventArgs)
        If isLetturaSingola() Then
            Logger.WriteError(testoLog(e.Message), True)
            Disconnetti()
            dispositivoCorrente.Fase = Fase.Start
            OnPerformAction(dispositivoCorrente, mTaskConn)
            Exit Sub
        End If

        Logger.WriteError(testoLog(dispositivoCorrente, e.Message), True)
        With dispositivoCorrente
            .Online = False
            .Status = StatoEnum.Errore

            If mTipoConnessione = TipiConnessione.ConnComOnTcp OrElse mTipoConnessione = TipiConnessione.ConserethTCP Then
                If e.Message.Contains("Socket Disconnected") Then
                    .Fase = Fase.Start
                End If
            End If

            stopCommunication()

            If LandadorApplication.DriverAvviato AndAlso mChannelPh Is Nothing Then
                dispositivoSuccessivo()
                pollingOrDelay()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Physical channel open: the line counts as connected and the data-link connect is requested.
    ''' </summary>
    Private Sub dlmsChannelConnectedCallback(ByVal sender As Object, ByVal e As EventArgs)
        logConnessione(True)
        Status = StatoEnum.Connesso
        mDataLink.ConnectReq()
    End Sub

    ''' <summary>
    ''' Received frames are always logged; sent frames only when ShowCommand is on.
    ''' </summary>
    Private Sub dlmsChannelLogCallback(ByVal sender As Object, ByVal e As LogEventArgs)
        mByteLetti = e.Bytes.Length
        If LandadorApplication.ShowCommand OrElse Not e.Send Then
            dataLogDlms(e.Bytes, e.Send)
        End If
    End Sub

    ''' <summary>
    ''' Link layer up: after the device's message delay the COSEM association is opened, and
    ''' cosemOpenCon continues.
    ''' </summary>
    Private Sub dataLinkConnectCon(ByVal sender As Object, ByVal e As EventArgs)
        Dim layer As String
        If IsWrapper Then
            layer = "Wrapper - "
        Else
            layer = "HDLC - "
        End If
        Logger.WriteTrace(testoLog(dispositivoCorrente, layer & TestiComuni.connesso), True)
        delayBetweenMessages()
        dispositivoCorrente.Status = StatoEnum.Connesso
        mCosemAP.OpenReq()
    End Sub

    ''' <summary>
    ''' Link layer closed: the release flag is cleared and teardown finishes. In polling the line
    ''' moves on only if teardown completed; object-list reads first update the generic profile, and
    ''' the object-list, SAP and generic-profile tasks then report through PerformAction.
    ''' </summary>
    Private Sub dataLinkDisconnectCon(ByVal sender As Object, ByVal e As EventArgs)
        Dim layer As String
        If IsWrapper Then
            layer = "Wrapper - "
        Else
            layer = "HDLC - "
        End If
        mHdlcDisconnectRequest = False
        Logger.WriteTrace(testoLog(dispositivoCorrente, layer & TestiComuni.disconnesso), True)
        Dim stopped As Boolean = stopCommunication()

        Select Case mTaskConn
            Case TaskType.Polling
                If stopped Then
                    pollingOrDelay()
                End If

            Case TaskType.ReadObjectList
                dispositivoCorrente.UpdateGenericProfile()
                OnPerformAction(dispositivoCorrente, mTaskConn)

            Case TaskType.ReadSapAssignmentList, TaskType.ReadGenericProfileDlms
                OnPerformAction(dispositivoCorrente, mTaskConn)
        End Select
    End Sub

    Private Sub dataLinkLogCallback(ByVal sender As Object, ByVal e As LogMsgEventArgs)
        If LandadorApplication.DecodeProtocolHdlc Then
            dataLogDlms(e.Message, e.Send)
        End If
    End Sub

    ''' <summary>
    ''' COSEM or link error. A single-device task stops and reports. In polling the device is taken
    ''' offline in error, and the next device is polled only if teardown completed.
    ''' </summary>
    Private Sub cosemErrorCallback(ByVal sender As Object, ByVal e As MsgEventArgs)
        mHdlcDisconnectRequest = False
        If isLetturaSingola() Then
            Logger.WriteError(testoLog(dispositivoCorrente, e.Message), True)
            stopCommunication()
            OnPerformAction(dispositivoCorrente, mTaskConn)
            Exit Sub
        End If

        Logger.WriteError(testoLog(dispositivoCorrente, e.Message), True)
        Dim disp As Dispositivo = dispositivoCorrente
        disp.Online = False
        disp.Status = StatoEnum.Errore
        stopCommunication()

        If LandadorApplication.DriverAvviato AndAlso mChannelPh Is Nothing Then
            dispositivoSuccessivo()
            pollingOrDelay()
        End If
    End Sub

    Private Sub cosemTimeoutCallback(ByVal sender As Object, ByVal e As EventArgs)
        Logger.WriteError(testoLog(dispositivoCorrente, TIMEOUT), True)

        ' A timeout while the release is pending is taken as the disconnect confirmation.
        If mHdlcDisconnectRequest Then
            mHdlcDisconnectRequest = False
            dataLinkDisconnectCon(mDataLink, EventArgs.Empty)
            Exit Sub
        End If

        ' Single-device tasks just stop; stopCommunication reports them through PerformAction when
        ' teardown completes.
        If isLetturaSingola() Then
            stopCommunication()
            Exit Sub
        End If

        Dim disp As Dispositivo = dispositivoCorrente
        disp.Online = False
        disp.Status = StatoEnum.Errore
        stopCommunication()

        If LandadorApplication.DriverAvviato AndAlso mChannelPh Is Nothing Then
            dispositivoSuccessivo()
            pollingOrDelay()
        End If
    End Sub

    Private Sub cosemLogCallback(ByVal sender As Object, ByVal e As LogMsgEventArgs)
        If LandadorApplication.DecodeProtocolCosem Then
            dataLogDlms(e.Message, e.Send)
        End If
    End Sub

    Private Sub cosemReleaseCon(ByVal sender As Object, ByVal e As EventArgs)
        Logger.WriteTrace(testoLog(dispositivoCorrente, "COSEM - " & TestiComuni.disconnesso), True)
    End Sub

    ''' <summary>
    ''' Association open: after the message delay, eseguiFase sends the first request of the current
    ''' task.
    ''' </summary>
    Private Sub cosemOpenCon(ByVal sender As Object, ByVal e As EventArgs)
        Logger.WriteTrace(testoLog(dispositivoCorrente, "COSEM - " & TestiComuni.connesso), True)
        delayBetweenMessages()
        eseguiFase()
    End Sub

    ''' <summary>
    ''' Routes the GET or READ answer to the handler of the request that was sent. Any exception,
    ''' including an answer for an unexpected command, clears the profile read flag and
    ''' mLastCommand, then stops the session while the driver runs or fully disconnects otherwise.
    ''' </summary>
    Private Sub cosemReadGetCon(ByVal sender As Object, ByVal e As ReadGetConEventArgs)
        Try
            Select Case mLastCommand
                Case DlmsCommands.ReadObjectList
                    readObjectListCon(e.Elements)
                Case DlmsCommands.ReadSapAssignment
                    readSapAssignmentCon(e.Elements)
                Case DlmsCommands.ReadGenericProfile
                    readGenericProfileCon(e.Elements)
                Case DlmsCommands.ReadLoadProfile
                    readDlmsLoadProfileCon(e.Elements)
                Case DlmsCommands.ReadObjectListValue
                    readObjectListValueCon(e.Elements)
                Case DlmsCommands.ReadOleValue
                    readOleValueCon(e.Elements)
                Case DlmsCommands.ReadVariables
                    readVariablesCon(e.Elements)
                Case Else
                    Throw New Exception(TestiApp.BadCommand)
            End Select
        Catch ex As Exception
            Logger.WriteError(testoLog(dispositivoCorrente, ex.ToString), True)
            dispositivoCorrente.VariableReadProfile.Value = False
            mLastCommand = DlmsCommands.None
            If LandadorApplication.DriverAvviato Then
                stopCommunication()
            Else
                Disconnetti()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same dispatch and failure path as the read confirmation, except that the device also
    ''' restarts from Start after a stop.
    ''' </summary>
    Private Sub cosemWriteCon(ByVal sender As Object, ByVal e As WriteConEventArgs)
        Try
            Select Case mLastCommand
                Case DlmsCommands.WriteVariables
                    writeVariablesCon(e.Elements)
                Case Else
                    Throw New Exception(TestiApp.BadCommand)
            End Select
        Catch ex As Exception
            Logger.WriteError(testoLog(dispositivoCorrente, ex.ToString), True)
            dispositivoCorrente.VariableReadProfile.Value = False
            mLastCommand = DlmsCommands.None
            If LandadorApplication.DriverAvviato Then
                stopCommunication()
                dispositivoCorrente.Fase = Fase.Start
            Else
                Disconnetti()
            End If
        End Try
    End Sub

    Private Sub cosemSetCon(ByVal sender As Object, ByVal e As SetConEventArgs)
        Try
            Select Case mLastCommand
                Case DlmsCommands.WriteVariables
                    setVariablesCon(e.Elements)
                Case Else
                    Throw New Exception(TestiApp.BadCommand)
            End Select
        Catch ex As Exception
            Logger.WriteError(testoLog(dispositivoCorrente, ex.ToString), True)
            dispositivoCorrente.VariableReadProfile.Value = False
            mLastCommand = DlmsCommands.None
            If LandadorApplication.DriverAvviato Then
                stopCommunication()
                dispositivoCorrente.Fase = Fase.Start
            Else
                Disconnetti()
            End If
        End Try
    End Sub

    Private Sub cosemActionCon(ByVal sender As Object, ByVal e As ActionConEventArgs)
        Try
            Select Case mLastCommand
                Case DlmsCommands.Action
                    actionCon(e.Elements)
                Case Else
                    Throw New Exception(TestiApp.BadCommand)
            End Select
        Catch ex As Exception
            Logger.WriteError(testoLog(dispositivoCorrente, ex.ToString), True)
            dispositivoCorrente.VariableReadProfile.Value = False
            mLastCommand = DlmsCommands.None
            If LandadorApplication.DriverAvviato Then
                stopCommunication()
                dispositivoCorrente.Fase = Fase.Start
            Else
                Disconnetti()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Logical-name devices read the object list through the LN association's attribute
    ''' descriptors; short-name devices read it through the SN association's variable access
    ''' specifications.
    ''' </summary>
    Private Sub readObjectListReq()
        applicationLog(MethodBase.GetCurrentMethod().Name, True)
        mLastCommand = DlmsCommands.ReadObjectList
        dispositivoCorrente.ObjectList.Clear()
        If dispositivoCorrente.IsReferencingLN Then
            mCosemAP.GetReq(New AssociationLN().ListOfAD)
        Else
            mCosemAP.ReadReq(New AssociationSN().ListOfVAS)
        End If
    End Sub

    ''' <summary>
    ''' The first result holds the whole list as an array of structures. In LN form the structure is
    ''' [class id, version, logical name, access rights]; in SN form it is [base name, class id,
    ''' version, logical name]. A data-access error ends the task with a disconnect and a report;
    ''' otherwise the values of the listed objects are read next.
    ''' </summary>
    Private Sub readObjectListCon(ByVal elements As List(Of GetDataResult))
        applicationLog(MethodBase.GetCurrentMethod().Name, False)
        dispositivoCorrente.ObjectList.Clear()

        If elements(0).DataAccessResult IsNot Nothing Then
            Logger.WriteError(testoLog(dispositivoCorrente, TestiApp.ErroreLetturaListaOggetti & elements(0).DataAccessResult.Value.ToString()), True)
            mLastCommand = DlmsCommands.None
            Disconnetti()
            OnPerformAction(dispositivoCorrente, mTaskConn)
            Exit Sub
        End If

        Dim listArray As SequenceArray = CType(elements(0).Data.Value, SequenceArray)
        Logger.WriteInfo(testoLog(TestiApp.ObjectListElements.FormatWith(listArray.Elements.Count)), True)

        For Each item As Cosem.Data In listArray.Elements
            Dim seq As SequenceStructure = CType(item.Value, SequenceStructure)
            Dim ole As New ObjectListElement
            If dispositivoCorrente.IsReferencingLN Then
                ole.LogicalName.ValueString = CType(seq.Elements(2).Value, OctetString).ValueString
                ole.UpdateDescription()
                ole.ClassID = CType(seq.Elements(0).Value, TypeUnsigned16).Value
                ole.Version = CType(seq.Elements(1).Value, TypeUnsigned8).Value
                ole.AccessRight = New AccessRight(CType(seq.Elements(3).Value, SequenceStructure))
            Else
                ole.BaseName = CType(seq.Elements(0).Value, TypeInteger16).Value.ToUShort()
                ole.LogicalName.ValueString = CType(seq.Elements(3).Value, OctetString).ValueString
                ole.UpdateDescription()
                ole.ClassID = CType(seq.Elements(1).Value, TypeUnsigned16).Value
                ole.Version = CType(seq.Elements(2).Value, TypeUnsigned8).Value
            End If
            dispositivoCorrente.ObjectList.Add(ole)
        Next

        dispositivoCorrente.OnObjectListReaded(0, True)
        mLastCommand = DlmsCommands.None
        readObjectListValueReq()
    End Sub

    Private Sub readSapAssignmentReq()
        applicationLog(MethodBase.GetCurrentMethod().Name, True)
        mLastCommand = DlmsCommands.ReadSapAssignment
        If dispositivoCorrente.IsReferencingLN Then
            mCosemAP.GetReq(New SapAssignment().ListOfAD)
        Else
            mCosemAP.ReadReq(New SapAssignment().ListOfVAS)
        End If
    End Sub

    ''' <summary>
    ''' Each entry is a structure of SAP number and logical device name; the name's octets are read
    ''' as a visible string and trimmed. The session is closed whether or not the read succeeded.
    ''' </summary>
    Private Sub readSapAssignmentCon(ByVal elements As List(Of GetDataResult))
        applicationLog(MethodBase.GetCurrentMethod().Name, False)

        If elements(0).DataAccessResult IsNot Nothing Then
            Logger.WriteError("Reading of SAP Assignment List failed: " & elements(0).DataAccessResult.Value.ToString(), True)
        Else
            Dim listArray As SequenceArray = CType(elements(0).Data.Value, SequenceArray)
            dispositivoCorrente.SapAssignmentList.Clear()
            For Each item As Cosem.Data In listArray.Elements
                Dim seq As SequenceStructure = CType(item.Value, SequenceStructure)
                Dim element As New AssignmentElement
                element.Sap = CType(seq.Elements(0).Value, TypeUnsigned16).Value
                Dim deviceName As New VisibleString With {.Value = CType(seq.Elements(1).Value, OctetString).Value}
                element.LogicalDeviceName = deviceName.ValueString.Trim()
                dispositivoCorrente.SapAssignmentList.Add(element)
            Next
        End If

        mLastCommand = DlmsCommands.None
        Disconnetti()
    End Sub

    ''' <summary>
    ''' Attribute 2 of a profile generic object is its buffer.
    ''' </summary>
    Private Function readProfileAD(ByVal pg As ProfGeneric) As AttributeDescriptor
        Return New AttributeDescriptor(pg.LogicalName, pg.ClassID, 2)
    End Function

    Private Function readProfileListOfAD(ByVal pg As ProfGeneric) As List(Of AttributeDescriptor)
        Dim list As New List(Of AttributeDescriptor)
        Dim ad As New AttributeDescriptor(pg.LogicalName, pg.ClassID, 2)
        list.Add(ad)
        Return list
    End Function

    ''' <summary>
    ''' The profile named in the device's profile tag is read with selective access in LN form, or
    ''' through ReadProfileVAS in SN form.
    ''' </summary>
    Private Sub readGenericProfileReq()
        With dispositivoCorrente
            Dim profileName As String = .VariableProfileName.Value.ToString()
            applicationLog(MethodBase.GetCurrentMethod().Name, True)
            mLastCommand = DlmsCommands.ReadGenericProfile
            Dim pg As ProfGeneric = .GetProfileFromName(profileName)
            If .IsReferencingLN Then
                mCosemAP.GetReq(readProfileAD(pg), .ReadProfileSAD(pg))
            Else
                mCosemAP.ReadReq(.ReadProfileVAS())
            End If
        End With
    End Sub

    ''' <summary>
    ''' Clears the read request tag, stores the buffer if the answer has one and no access error,
    ''' and stops while the driver runs or disconnects otherwise.
    ''' </summary>
    Private Sub readGenericProfileCon(ByVal elements As List(Of GetDataResult))
        Dim methodName As String = MethodBase.GetCurrentMethod().Name
        applicationLog(methodName, False)
        dispositivoCorrente.VariableReadProfile.Value = False

        If elements.Count = 0 Then
            Logger.WriteError(methodName & ": " & TestiApp.ReadingProfileFailed, True)
        ElseIf elements(0).DataAccessResult IsNot Nothing Then
            Logger.WriteError(methodName & ": " & TestiApp.ReadingProfileFailed2.FormatWith(elements(0).DataAccessResult.Value.ToString()), True)
        Else
            dispositivoCorrente.SaveReadedProfile(elements(0).Data)
        End If

        mLastCommand = DlmsCommands.None
        If LandadorApplication.DriverAvviato Then
            stopCommunication()
        Else
            Disconnetti()
        End If
    End Sub

    ''' <summary>
    ''' Reads the current profile slot either by entry count or, for date downloads, over the
    ''' current step's window.
    ''' </summary>
    Private Sub readDlmsLoadProfileReq()
        With dispositivoCorrente
            applicationLog(MethodBase.GetCurrentMethod().Name, True)
            mLastCommand = DlmsCommands.ReadLoadProfile
            Dim profile As DownloadProfile = .DownloadDlmsProfiles(mLoadProfileIndex)
            Dim profileName As String = profile.LogicalName.ToString()
            Dim pg As ProfGeneric = .GetProfileFromName(profileName)

            If profile.DownloadByEntry Then
                If .IsReferencingLN Then
                    mCosemAP.GetReq(readProfileAD(pg), .ReadProfileSAD_ByEntry(pg, profile.NumberOfEntry))
                Else
                    mCosemAP.ReadReq(.ReadProfileVAS_ByEntry(pg, profile.NumberOfEntry))
                End If
            ElseIf .IsReferencingLN Then
                mCosemAP.GetReq(readProfileAD(pg), .ReadProfileSAD2(pg, mStepProfileDateFrom, mStepProfileDateTo))
            Else
                mCosemAP.ReadReq(.ReadProfileVAS2(mLoadProfileIndex, mStepProfileDateFrom, mStepProfileDateTo))
            End If
        End With
    End Sub

    ''' <summary>
    ''' The step's end date is passed with the buffer when it is stored; failed reads are logged and
    ''' the download still advances to the next step or profile.
    ''' </summary>
    Private Sub readDlmsLoadProfileCon(ByVal elements As List(Of GetDataResult))
        Dim methodName As String = MethodBase.GetCurrentMethod().Name
        Dim disp As Dispositivo = dispositivoCorrente
        applicationLog(MethodBase.GetCurrentMethod().Name, False)

        If elements.Count = 0 Then
            Logger.WriteError(methodName & ": " & TestiApp.ReadingProfileFailed, True)
        ElseIf elements(0).DataAccessResult IsNot Nothing Then
            Logger.WriteError(methodName & ": " & TestiApp.ReadingProfileFailed2.FormatWith(elements(0).DataAccessResult.Value.ToString()), True)
        Else
            disp.SaveReadedProfile2(mLoadProfileIndex, elements(0).Data, mStepProfileDateTo)
        End If

        delayBetweenMessages()
        faseSuccessivaDlms(disp)
    End Sub

    ''' <summary>
    ''' Restarts the object-list cursor and requests the first batch; with no readable elements
    ''' nothing is sent and the command is cleared.
    ''' </summary>
    Private Sub readObjectListValueReq()
        applicationLog(MethodBase.GetCurrentMethod().Name, True)
        mCurrentOLIndex = 0
        updateCurrentObjectList(dispositivoCorrente.ObjectList)

        If mCurrentObjectList.Count > 0 Then
            mLastCommand = DlmsCommands.ReadObjectListValue
            If dispositivoCorrente.IsReferencingLN Then
                getAdOfCurrentObjectList(False)
                mCosemAP.GetReq(mListOfAD)
            Else
                getVasOfCurrentObjectList(False)
                mCosemAP.ReadReq(mListOfVAS)
            End If
            Exit Sub
        End If

        mLastCommand = DlmsCommands.None
    End Sub

    ''' <summary>
    ''' A count mismatch is logged and its values are not applied, but the read still advances. Each
    ''' element takes its values from the whole answer list. The next batch is requested until none
    ''' is left, and then the session is closed.
    ''' </summary>
    Private Sub readObjectListValueCon(ByVal elements As List(Of GetDataResult))
        applicationLog(MethodBase.GetCurrentMethod().Name, False)
        mLastCommand = DlmsCommands.None

        Try
            Dim i As Integer
            If dispositivoCorrente.IsReferencingLN Then
                If elements.Count <> mListOfAD.Count Then
                    Logger.WriteError(testoLog("CurrentAD.Count = " & mListOfAD.Count), True)
                    Logger.WriteError(testoLog("elements.Count = " & elements.Count), True)
                    If elements.Count > 0 Then
                        Logger.WriteError(testoLog("first element" & vbCrLf & elements(0).ToString()), True)
                    End If
                    Throw New Exception("Wrong number of AD returned!")
                End If
                For i = 0 To mCurrentObjectList.Count - 1
                    mCurrentObjectList(i).SetValue(elements)
                Next
            Else
                If elements.Count <> mListOfVAS.Count Then
                    Throw New Exception("Wrong number of VAS returned!")
                End If
                For i = 0 To mCurrentObjectList.Count - 1
                    mCurrentObjectList(i).SetValue(elements)
                Next
            End If
        Catch ex As Exception
            Logger.WriteError(testoLog(ex.ToString), True)
        End Try

        updateCurrentObjectList(dispositivoCorrente.ObjectList)
        dispositivoCorrente.OnObjectListReaded(mCurrentOLIndex, True)

        If mCurrentObjectList.Count > 0 Then
            mLastCommand = DlmsCommands.ReadObjectListValue
            If dispositivoCorrente.IsReferencingLN Then
                getAdOfCurrentObjectList(False)
                mCosemAP.GetReq(mListOfAD)
            Else
                getVasOfCurrentObjectList(False)
                mCosemAP.ReadReq(mListOfVAS)
            End If
            Exit Sub
        End If

        Disconnetti()
    End Sub

    ''' <summary>
    ''' Same batched reading as readObjectListValueReq, over the caller's mElementsToRead.
    ''' </summary>
    Private Sub readOleValueReq()
        applicationLog(MethodBase.GetCurrentMethod().Name, True)
        mCurrentOLIndex = 0
        updateCurrentObjectList(mElementsToRead)

        If mCurrentObjectList.Count > 0 Then
            mLastCommand = DlmsCommands.ReadOleValue
            If dispositivoCorrente.IsReferencingLN Then
                getAdOfCurrentObjectList(False)
                mCosemAP.GetReq(mListOfAD)
            Else
                getVasOfCurrentObjectList(False)
                mCosemAP.ReadReq(mListOfVAS)
            End If
            Exit Sub
        End If

        mLastCommand = DlmsCommands.None
    End Sub

    ''' <summary>
    ''' Like readObjectListValueCon, but over mElementsToRead; progress is reported only while
    ''' batches remain, and at the end the session is closed and the task reported.
    ''' </summary>
    Private Sub readOleValueCon(ByVal elements As List(Of GetDataResult))
        applicationLog(MethodBase.GetCurrentMethod().Name, False)
        mLastCommand = DlmsCommands.None

        Try
            Dim i As Integer
            If dispositivoCorrente.IsReferencingLN Then
                If elements.Count <> mListOfAD.Count Then
                    Logger.WriteError(testoLog("CurrentAD.Count = " & mListOfAD.Count), True)
                    Logger.WriteError(testoLog("elements.Count = " & elements.Count), True)
                    If elements.Count > 0 Then
                        Logger.WriteError(testoLog("first element" & vbCrLf & elements(0).ToString()), True)
                    End If
                    Throw New Exception("Wrong number of AD returned!")
                End If
                For i = 0 To mCurrentObjectList.Count - 1
                    mCurrentObjectList(i).SetValue(elements)
                Next
            Else
                If elements.Count <> mListOfVAS.Count Then
                    Throw New Exception("Wrong number of VAS returned!")
                End If
                For i = 0 To mCurrentObjectList.Count - 1
                    mCurrentObjectList(i).SetValue(elements)
                Next
            End If
        Catch ex As Exception
            Logger.WriteError(testoLog(ex.ToString), True)
        End Try

        updateCurrentObjectList(mElementsToRead)

        If mCurrentObjectList.Count > 0 Then
            dispositivoCorrente.OnObjectListReaded(mCurrentOLIndex, False)
            mLastCommand = DlmsCommands.ReadOleValue
            If dispositivoCorrente.IsReferencingLN Then
                getAdOfCurrentObjectList(False)
                mCosemAP.GetReq(mListOfAD)
            Else
                getVasOfCurrentObjectList(False)
                mCosemAP.ReadReq(mListOfVAS)
            End If
            Exit Sub
        End If

        Disconnetti()
        OnPerformAction(dispositivoCorrente, mTaskConn)
    End Sub

    ''' <summary>
    ''' Collects the next batch from mCurrentOLIndex, skipping elements whose ClassID is outside the
    ''' readable set. With ClassIDs [15, 3, 1], cursor 0 and batch 1, index 0 is skipped, index 1 is
    ''' taken and the cursor becomes 2. When the loop runs out instead, i is left at list.Count (or
    ''' at its start if the loop never ran), so the cursor passes the end and the next call yields
    ''' an empty batch.
    ''' </summary>
    Private Sub updateCurrentObjectList(ByVal list As List(Of ObjectListElement))
        Dim i As Integer
        Dim count As Integer = 0
        mCurrentObjectList.Clear()

        If dispositivoCorrente.IsReferencingLN Then
            mNumberOfValuesRequest = 1
        Else
            mNumberOfValuesRequest = 1
        End If

        Dim ole As ObjectListElement
        Dim logText As String = TestiApp.LetturaValoriElementi

        For i = mCurrentOLIndex To list.Count - 1
            ole = list(i)
            Select Case ole.ClassID
                Case 1, 3, 4, 5, 7, 8, 19, 70, 71
                Case Else
                    Continue For
            End Select

            logText = logText & ole.LogicalName.ToString() & " - "
            mCurrentObjectList.Add(ole)
            count += 1
            If count = mNumberOfValuesRequest Then
                Exit For
            End If
        Next

        If mCurrentObjectList.Count > 0 Then
            ' Removes the trailing " - " separator from the logged names.
            logText = logText.Substring(0, logText.Length - 3)
            Logger.WriteInfo(testoLog(logText), True)
        End If

        mCurrentOLIndex = i + 1
    End Sub

    ''' <summary>
    ''' With isVar, a profile generic element (ClassID 7) contributes only its selected attribute;
    ''' every other element contributes its class's full list. An element that fails is logged and
    ''' skipped, so the list can come out shorter, and the count check in the confirmation handler
    ''' then rejects the answer.
    ''' </summary>
    Private Sub getVasOfCurrentObjectList(Optional ByVal isVar As Boolean = False)
        mListOfVAS.Clear()
        Dim ole As ObjectListElement
        For Each ole In mCurrentObjectList
            Try
                If isVar Then
                    Select Case ole.ClassID
                        Case 7
                            mListOfVAS.Add(New VariableAccessSpecification(CType(ole.ClassInstance(ole.AttributeID), SubPDU)))
                        Case Else
                            mListOfVAS.AddRange(ole.ClassInstance.ListOfVAS)
                    End Select
                Else
                    mListOfVAS.AddRange(ole.ClassInstance.ListOfVAS)
                End If
            Catch ex As Exception
                Logger.WriteError(ex.ToString, True)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' With isVar, the descriptor list is narrowed to the selected attribute: ClassID 7 builds one
    ''' descriptor from AttributeID, ExtendedRegister (4) with attribute 5 uses its timestamp list,
    ''' and Limiter (71) and Clock (8) ask their class for the matching descriptor; all other
    ''' classes, and every element when isVar is False, use the full list.
    ''' </summary>
    Private Sub getAdOfCurrentObjectList(Optional ByVal isVar As Boolean = False)
        mListOfAD.Clear()
        For Each ole As ObjectListElement In mCurrentObjectList
            Try
                If isVar Then
                    Select Case ole.ClassID
                        Case 7
                            mListOfAD.Add(New AttributeDescriptor(ole.LogicalName, ole.ClassInstance.ClassID, ole.AttributeID))
                        Case 4
                            If ole.AttributeID = 5 Then
                                mListOfAD.AddRange(CType(ole.ClassInstance, ExtendedRegister).ListOfAD_Timestamp)
                            Else
                                mListOfAD.AddRange(ole.ClassInstance.ListOfAD)
                            End If
                        Case 71
                            Dim lim As Limiter = CType(ole.ClassInstance, Limiter)
                            Dim limiterAttribute As Limiter.AttributeIDs = CType(ole.AttributeID, Limiter.AttributeIDs)
                            mListOfAD.Add(lim.GetAttributeDescriptor(limiterAttribute))
                        Case 8
                            Dim clk As Clock = CType(ole.ClassInstance, Clock)
                            Dim clockAttribute As Clock.AttributeIDs = CType(ole.AttributeID, Clock.AttributeIDs)
                            mListOfAD.Add(clk.GetAttributeDescriptor(clockAttribute))
                        Case Else
                            mListOfAD.AddRange(ole.ClassInstance.ListOfAD)
                    End Select
                Else
                    mListOfAD.AddRange(ole.ClassInstance.ListOfAD)
                End If
            Catch ex As Exception
                Logger.WriteError(ex.ToString, True)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' AttributeID is used as the method index; isVar is not consulted.
    ''' </summary>
    Private Function getMethodDescriptor(ByVal OLE As ObjectListElement, Optional ByVal isVar As Boolean = False) As MethodDescriptor
        Return New MethodDescriptor(OLE.LogicalName, OLE.ClassInstance.ClassID, OLE.AttributeID)
    End Function

    ''' <summary>
    ''' Requests the head of the variable queue; returns True with nothing sent when the queue is
    ''' empty.
    ''' </summary>
    Private Function readVariablesReq() As Boolean
        applicationLog(MethodBase.GetCurrentMethod().Name, True)
        mCurrentObjectList.Clear()
        mNumberOfVariablesRequest = 1

        For i As Integer = 0 To Math.Min(mNumberOfVariablesRequest, mVariabili.Count) - 1
            mCurrentObjectList.Add(mVariabili(i).Element)
        Next

        If mCurrentObjectList.Count > 0 Then
            mLastCommand = DlmsCommands.ReadVariables
            If dispositivoCorrente.IsReferencingLN Then
                getAdOfCurrentObjectList(True)
                mCosemAP.GetReq(mListOfAD)
            Else
                getVasOfCurrentObjectList(True)
                mCosemAP.ReadReq(mListOfVAS)
            End If
            Return False
        Else
            mLastCommand = DlmsCommands.None
            Return True
        End If
    End Function

    ''' <summary>
    ''' Applies the answer to the requested elements (profile generic elements take a single value),
    ''' then copies each value to the queue-head variable: on success it takes the value and either
    ''' a valid timestamp or Connesso status, otherwise Errore. On any exception the requested heads
    ''' are marked in error and removed, so the queue always advances. When the queue is empty the
    ''' device moves to its next DLMS phase; otherwise the next variable is read.
    ''' </summary>
    Private Sub readVariablesCon(ByVal elements As List(Of GetDataResult))
        applicationLog(MethodBase.GetCurrentMethod().Name, False)
        mLastCommand = DlmsCommands.None

        Dim i As Integer
        Dim timestamp As Date

        Try
            If dispositivoCorrente.IsReferencingLN Then
                If elements.Count <> mListOfAD.Count Then
                    Throw New Exception("Wrong number of AD returned!")
                End If
                For i = 0 To mCurrentObjectList.Count - 1
                    Dim ole As ObjectListElement = mCurrentObjectList(i)
                    Select Case ole.ClassID
                        Case 7
                            ole.SetSingleValue(elements)
                        Case Else
                            ole.SetValue(elements)
                    End Select
                Next
            Else
                If elements.Count <> mListOfVAS.Count Then
                    Throw New Exception("Wrong number of VAS returned!")
                End If
                For i = 0 To mCurrentObjectList.Count - 1
                    Dim ole As ObjectListElement = mCurrentObjectList(i)
                    Select Case ole.ClassID
                        Case 7
                            ole.SetSingleValue(elements)
                        Case Else
                            ole.SetValue(elements)
                    End Select
                Next
            End If

            For i = 0 To Math.Min(mNumberOfVariablesRequest, mVariabili.Count) - 1
                With mVariabili(0)
                    If .Element.ClassInstance.ErrorResult = DataAccessResult.DataAccessResultValues.Success Then
                        .Value = .Element.Value
                        If .HasTimestamp AndAlso .TryTimestampIsValid(timestamp) Then
                            .SetLastReadTime(timestamp)
                        Else
                            .Status = StatoEnum.Connesso
                        End If
                    Else
                        Logger.WriteError(testoLog("Variable: " & .Name & " - Error: " & .Element.ClassInstance.ErrorResult.ToString()), True)
                        .Status = StatoEnum.Errore
                    End If
                End With
                mVariabili.RemoveAt(0)
            Next

        Catch ex As Exception
            Logger.WriteError(testoLog(ex.ToString), True)
            For i = 0 To Math.Min(mNumberOfVariablesRequest, mVariabili.Count) - 1
                mVariabili(0).Status = StatoEnum.Errore
                mVariabili.RemoveAt(0)
            Next
        End Try

        delayBetweenMessages()

        Dim disp As Dispositivo = dispositivoCorrente
        With disp
            If mVariabili.Count = 0 Then
                .CurrentRetry = 0
                faseSuccessivaDlms(disp)
            Else
                readVariablesReq()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Wraps the head variable's ValueToWrite as COSEM data; a conversion failure is logged and
    ''' returns True with nothing sent. LN devices send a SET with only the first descriptor and
    ''' value; SN devices send a WRITE with the full lists.
    ''' </summary>
    Private Function writeVariablesReq() As Boolean
        applicationLog(MethodBase.GetCurrentMethod().Name, True)
        mCurrentObjectList.Clear()
        mNumberOfVariablesRequest = 1
        mListOfData.Clear()

        Try
            Dim dataValue As Cosem.Data
            For i As Integer = 0 To Math.Min(mNumberOfVariablesRequest, mVariabili.Count) - 1
                mCurrentObjectList.Add(mVariabili(i).Element)
                dataValue = New Cosem.Data With {.Value = CType(mVariabili(i).ValueToWrite, SubPDU)}
                mListOfData.Add(dataValue)
            Next
        Catch ex As Exception
            Logger.WriteError(ex.ToString, True)
            mLastCommand = DlmsCommands.None
            Return True
        End Try

        If mCurrentObjectList.Count > 0 Then
            mLastCommand = DlmsCommands.WriteVariables
            If dispositivoCorrente.IsReferencingLN Then
                getAdOfCurrentObjectList(True)
                mCosemAP.SetReq(mListOfAD(0), mListOfData(0))
            Else
                getVasOfCurrentObjectList(True)
                mCosemAP.WriteReq(mListOfVAS, mListOfData)
            End If
            Return False
        Else
            mLastCommand = DlmsCommands.None
            Return True
        End If
    End Function

    ''' <summary>
    ''' Each written variable goes back to Connesso whether the write succeeded or not; failures are
    ''' only logged. Then the next DLMS phase is chosen.
    ''' </summary>
    Private Sub writeVariablesCon(ByVal elements As List(Of SingleWriteResponse))
        applicationLog(MethodBase.GetCurrentMethod().Name, False)
        mLastCommand = DlmsCommands.None

        Dim i As Integer
        Try
            For i = 0 To Math.Min(mNumberOfVariablesRequest, mVariabili.Count) - 1
                With mVariabili(0)
                    If elements(i).Type = SingleWriteResponse.SingleWriteResponseType.Success Then
                        Logger.WriteInfo(testoLog("Variable: " & .Name & " - Write Successful."), True)
                    Else
                        Logger.WriteError(testoLog("Variable: " & .Name & " - Error: " & elements(i).DataAccessError.ToString()), True)
                    End If
                    .Status = StatoEnum.Connesso
                End With
                mVariabili.RemoveAt(0)
            Next
        Catch ex As Exception
            Logger.WriteError(testoLog(ex.ToString), True)
            For i = 0 To Math.Min(mNumberOfVariablesRequest, mVariabili.Count) - 1
                mVariabili(0).Status = StatoEnum.Errore
                mVariabili.RemoveAt(0)
            Next
        End Try

        faseSuccessivaDlms(dispositivoCorrente)
    End Sub

    ''' <summary>
    ''' Confirmation of a SET; the variable status is handled as in writeVariablesCon. Unlike that
    ''' method, it does not go through faseSuccessivaDlms: once the queue is empty it reads the
    ''' generic profile if one was requested, and otherwise, as with a non-empty queue, it stops the
    ''' session.
    ''' </summary>
    Private Sub setVariablesCon(ByVal elements As List(Of DataAccessResult))
        applicationLog(MethodBase.GetCurrentMethod().Name, False)
        mLastCommand = DlmsCommands.None

        Dim i As Integer
        Try
            For i = 0 To Math.Min(mNumberOfVariablesRequest, mVariabili.Count) - 1
                With mVariabili(0)
                    If elements(i).Value = DataAccessResult.DataAccessResultValues.Success Then
                        Logger.WriteInfo(testoLog("Variable: " & .Name & " - Write Successful."), True)
                    Else
                        Logger.WriteError(testoLog("Variable: " & .Name & " - Error: " & elements(i).ValueToString), True)
                    End If
                    .Status = StatoEnum.Connesso
                End With
                mVariabili.RemoveAt(0)
            Next
        Catch ex As Exception
            Logger.WriteError(testoLog(ex.ToString), True)
            For i = 0 To Math.Min(mNumberOfVariablesRequest, mVariabili.Count) - 1
                mVariabili(0).Status = StatoEnum.Errore
                mVariabili.RemoveAt(0)
            Next
        End Try

        With dispositivoCorrente
            If mVariabili.Count = 0 Then
                .CurrentRetry = 0
                If CBool(.VariableReadProfile.Value) Then
                    Try
                        readGenericProfileReq()
                    Catch ex As Exception
                        .VariableReadProfile.Value = False
                        Logger.WriteError(testoLog(dispositivoCorrente, ex.Message), True)
                        stopCommunication()
                    End Try
                Else
                    stopCommunication()
                End If
            Else
                stopCommunication()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Sends an ACTION for the head variable, using its AttributeID as the method index and its
    ''' ValueToWrite as parameter; short-name devices raise an exception, and an empty queue or a
    ''' failed conversion returns True with nothing sent.
    ''' </summary>
    Private Function actionReq() As Boolean
        applicationLog(MethodBase.GetCurrentMethod().Name, True)
        mCurrentObjectList.Clear()
        mNumberOfVariablesRequest = 1
        mListOfData.Clear()

        Try
            Dim dataValue As Cosem.Data
            For i As Integer = 0 To Math.Min(mNumberOfVariablesRequest, mVariabili.Count) - 1
                mCurrentObjectList.Add(mVariabili(i).Element)
                dataValue = New Cosem.Data With {.Value = CType(mVariabili(i).ValueToWrite, SubPDU)}
                mListOfData.Add(dataValue)
            Next
        Catch ex As Exception
            Logger.WriteError(ex.ToString, True)
            mLastCommand = DlmsCommands.None
            Return True
        End Try

        If mCurrentObjectList.Count > 0 Then
            mLastCommand = DlmsCommands.Action
            If dispositivoCorrente.IsReferencingLN Then
                Dim ole As ObjectListElement = mCurrentObjectList(0)
                Dim md As New MethodDescriptor(ole.LogicalName, ole.ClassInstance.ClassID, ole.AttributeID)
                mCosemAP.ActionReq(md, mListOfData(0))
            Else
                Throw New Exception("Not Implemented!!")
            End If
            Return False
        Else
            mLastCommand = DlmsCommands.None
            Return True
        End If
    End Function

    ''' <summary>
    ''' Same handling as writeVariablesCon, for action results.
    ''' </summary>
    Private Sub actionCon(ByVal elements As List(Of SingleActionResponse))
        applicationLog(MethodBase.GetCurrentMethod().Name, False)
        mLastCommand = DlmsCommands.None

        Dim i As Integer
        Try
            For i = 0 To Math.Min(mNumberOfVariablesRequest, mVariabili.Count) - 1
                With mVariabili(0)
                    If elements(i).Result.Value = ActionResult.ActionResultValues.Success Then
                        Logger.WriteInfo(testoLog("Action: " & .Name & " - successful."), True)
                    Else
                        Logger.WriteError(testoLog("Action: " & .Name & " - Error: " & elements(i).Result.Value.ToString()), True)
                    End If
                    .Status = StatoEnum.Connesso
                End With
                mVariabili.RemoveAt(0)
            Next
        Catch ex As Exception
            Logger.WriteError(testoLog(ex.ToString), True)
            For i = 0 To Math.Min(mNumberOfVariablesRequest, mVariabili.Count) - 1
                mVariabili(0).Status = StatoEnum.Errore
                mVariabili.RemoveAt(0)
            Next
        End Try

        faseSuccessivaDlms(dispositivoCorrente)
    End Sub

    ''' <summary>
    ''' For a disconnect-control variable at the head of the queue (the one faseSuccessivaDlms just
    ''' appended): a True value calls the remote reconnect method and False the remote disconnect
    ''' method, each with an Integer8 parameter of 0. Short-name devices raise an exception.
    ''' </summary>
    Private Function actionDisconnectControlReq() As Boolean
        applicationLog(MethodBase.GetCurrentMethod().Name, True)
        mCurrentObjectList.Clear()
        mNumberOfVariablesRequest = 1
        mListOfData.Clear()

        Dim v As Variabile = mVariabili(0)
        Dim dc As DisconnectControl = CType(v.Element.ClassInstance, DisconnectControl)
        mLastCommand = DlmsCommands.Action

        If dispositivoCorrente.IsReferencingLN Then
            Dim dataValue As New Cosem.Data With {.Value = New TypeInteger8 With {.Value = 0}}
            Dim md As MethodDescriptor
            If CType(v.ValueToWrite, TypeBoolean).Value Then
                md = dc.RemoteReconnect()
            Else
                md = dc.RemoteDisconnect()
            End If
            mCosemAP.ActionReq(md, dataValue)
        Else
            Throw New Exception("Not Implemented!!")
        End If

        Return False
    End Function

    ''' <summary>
    ''' First request after the association opens, chosen by the task; a load-profile download with
    ''' no enabled profile ready ends the session at once.
    ''' </summary>
    Private Sub eseguiFase()
        Select Case mTaskConn
            Case TaskType.ReadObjectList
                readObjectListReq()

            Case TaskType.ReadOleValue
                readOleValueReq()

            Case TaskType.ReadSapAssignmentList
                readSapAssignmentReq()

            Case TaskType.Polling
                readVariablesReq()

            Case TaskType.ReadGenericProfileDlms
                readGenericProfileReq()

            Case TaskType.ReadDlmsLoadProfile
                If setProfileReadingDlms(dispositivoCorrente) Then
                    stepReadProfileDlms(dispositivoCorrente)
                    readDlmsLoadProfileReq()
                Else
                    stopCommunication()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Finds the first enabled profile slot from mLoadProfileIndex to 3 and sets up its steps.
    ''' By-entry downloads take one step. Date downloads run from DownloadFrom to now without
    ''' seconds, but wait until half a capture period has passed: with a 900 s period and a start of
    ''' 10:00, nothing is read before 10:07:30. Steps are the whole days from the start day's
    ''' midnight to now plus one: a start at 22:00 on day 1 and now at 09:00 on day 3 span 2.375
    ''' days, giving 3 steps.
    ''' </summary>
    Private Function setProfileReadingDlms(ByVal disp As Dispositivo) As Boolean
        With disp
            Dim found As Boolean = False
            For i As Integer = mLoadProfileIndex To 3
                If .DownloadDlmsProfiles(i).Enabled Then
                    mLoadProfileIndex = i
                    found = True
                    Exit For
                End If
            Next

            If Not found Then
                Return False
            End If

            Dim profile As DownloadProfile = .DownloadDlmsProfiles(mLoadProfileIndex)
            If profile.DownloadByEntry Then
                mProfileSteps = 1
                mProfileCurrentStep = 0
                Logger.WriteInfo(testoLog(disp, TestiApp.LetturaProfiloEntry.FormatWith(profile.LogicalName, 1, profile.NumberOfEntry)), True)
            Else
                mProfileDateFrom = profile.DownloadFrom
                mProfileDateTo = Now.WithoutSeconds()
                Dim pg As ProfGeneric = .GetProfileFromName(profile.LogicalName.ToString())

                If mProfileDateTo < mProfileDateFrom.AddSeconds(pg.CapturePeriod \ 2) Then
                    Logger.WriteInfo(testoLog(disp, TestiApp.LetturaProfiloWait.FormatWith(profile.LogicalName, mProfileDateFrom.AddSeconds(pg.CapturePeriod \ 2).ToShortTimeString())), True)
                    Return False
                End If

                mProfileSteps = CInt(Math.Floor((mProfileDateTo - modHelper.GetDayWithoutHous(mProfileDateFrom)).TotalDays) + 1)
                mProfileCurrentStep = 0
                Logger.WriteInfo(testoLog(disp, TestiApp.LetturaProfiloDa.FormatWith(profile.LogicalName, mProfileDateFrom.ToString(LandadorApplication.DateTimeFormat.DateTime))), True)
            End If

            Return True
        End With
    End Function

    ''' <summary>
    ''' Polling queues the active variables whose names do not start with "P0"; a load-profile task
    ''' restarts from the first profile slot.
    ''' </summary>
    Friend Sub initVariabiliDlms(ByVal disp As Dispositivo)
        Select Case mTaskConn
            Case TaskType.Polling
                mVariabili.Clear()
                For Each v As Variabile In disp.Variabili
                    If v.Attivo AndAlso Not v.Name.StartsWith("P0") Then
                        mVariabili.Add(v)
                    End If
                Next

            Case TaskType.ReadDlmsLoadProfile
                mLoadProfileIndex = 0
        End Select
    End Sub

    ''' <summary>
    ''' Date steps: step 0 starts at the exact start time and the others 5 s after their day's
    ''' midnight; all but the last end at the next midnight, and the last ends at mProfileDateTo.
    ''' With a start at 22:00 on day 1 and three steps, step 1 spans day 2 00:00:05 to day 3 00:00
    ''' and step 2 runs from day 3 00:00:05 to the end time.
    ''' </summary>
    Private Sub stepReadProfileDlms(ByVal disp As Dispositivo)
        If Not disp.DownloadDlmsProfiles(mLoadProfileIndex).DownloadByEntry Then
            If mProfileCurrentStep = 0 Then
                mStepProfileDateFrom = mProfileDateFrom
            Else
                mStepProfileDateFrom = modHelper.GetDayWithoutHous(mProfileDateFrom).AddDays(mProfileCurrentStep).AddSeconds(5)
            End If

            If mProfileCurrentStep < mProfileSteps - 1 Then
                mStepProfileDateTo = modHelper.GetDayWithoutHous(mProfileDateFrom).AddDays(mProfileCurrentStep + 1)
            Else
                mStepProfileDateTo = mProfileDateTo
            End If
        End If
    End Sub

    ''' <summary>
    ''' Chooses what follows a DLMS confirmation. A load-profile read moves to its next step, then
    ''' to the next enabled profile, and then clears the download flag. Otherwise a pending write is
    ''' sent first, then a clock update, a requested generic-profile read or a profile download;
    ''' anything that sends a request exits early, and when nothing is left the session is stopped.
    ''' </summary>
    Private Sub faseSuccessivaDlms(ByVal disp As Dispositivo)
        With disp
            If mLastCommand = DlmsCommands.ReadLoadProfile Then
                mProfileCurrentStep += 1
                If mProfileCurrentStep < mProfileSteps Then
                    stepReadProfileDlms(disp)
                    readDlmsLoadProfileReq()
                    Exit Sub
                End If

                mLastCommand = DlmsCommands.None
                mLoadProfileIndex += 1
                If setProfileReadingDlms(disp) Then
                    stepReadProfileDlms(disp)
                    readDlmsLoadProfileReq()
                    Exit Sub
                End If

                .IsProfileToDownload = False
                mLoadProfileIndex = 0
            Else
                mVarToWrite = .GetVarToWrite()
                If mVarToWrite IsNot Nothing Then
                    mVarToWrite.InScrittura = True
                    Logger.WriteInfo(testoLog(disp, TestiApp.WriteVar.FormatWith(mVarToWrite.Name, mVarToWrite.ValueToWrite.ToString())), True)
                    mVariabili.Add(mVarToWrite)
                    ' Once sent, the answer can come on the channel's thread and set mVarToWrite to
                    ' the next variable before this thread clears the flag of this one.
                    Dim sent As Variabile = mVarToWrite

                    ' Disconnect-control objects (ClassID 70) are driven by an action rather than
                    ' written.
                    If mVarToWrite.Element.ClassID = 70 Then
                        If Not actionDisconnectControlReq() Then
                            sent.InScrittura = False
                            Exit Sub
                        End If
                    ElseIf Not writeVariablesReq() Then
                        sent.InScrittura = False
                        Exit Sub
                    End If

                    ' Reached only when the request builder sent nothing, so the flag set above is
                    ' cleared here without any answer to wait for.
                    mVarToWrite.InScrittura = False
                End If

                ' The clock variable is written with the local time now and queued; once the write
                ' is confirmed this method runs again and checks IsClockToUpdate once more.
                If .IsClockToUpdate() Then
                    Dim clockNow As Date = Now
                    Logger.WriteInfo(testoLog(disp, TestiApp.UpdateClock.FormatWith(clockNow.ToString())), True)
                    Dim newValue As Object = clockNow
                    .ClockVariable.WriteValue(newValue)
                    mVariabili.Add(.ClockVariable)
                    If Not writeVariablesReq() Then
                        Exit Sub
                    End If
                    stopCommunication()
                    Exit Sub
                End If

                ' A profile read that throws clears its request tag and falls through to the end
                ' of the session.
                If CBool(.VariableReadProfile.Value) Then
                    Try
                        readGenericProfileReq()
                        Exit Sub
                    Catch ex As Exception
                        .VariableReadProfile.Value = False
                        Logger.WriteError(testoLog(disp, ex.Message), True)
                    End Try
                ElseIf .IsProfileToDownload Then
                    If setProfileReadingDlms(disp) Then
                        stepReadProfileDlms(disp)
                        readDlmsLoadProfileReq()
                        Exit Sub
                    End If
                    mLoadProfileIndex = 0
                End If
            End If

            stopCommunication()
        End With
    End Sub

#End Region

#Region "IEC"

    ''' <summary>
    ''' Profile tasks only compute the download window. Otherwise the A1700Commands sequence
    ''' restarts and the queue is refilled with active variables, except those named "P01_" or
    ''' "P02_".
    ''' </summary>
    Friend Sub initVariabiliIEC(ByVal disp As Dispositivo)
        With disp
            If disp.Task = MeterTask.ReadLoadProfile1 OrElse disp.Task = MeterTask.ReadLoadProfile2 Then
                setProfileReading(disp)
                Exit Sub
            End If

            mA1700command = A1700Commands.SerialNumber
            mVariabili.Clear()

            For Each v As Variabile In .Variabili
                If v.Attivo AndAlso Not v.Name.StartsWith("P01_") AndAlso Not v.Name.StartsWith("P02_") Then
                    mVariabili.Add(v)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Strips software parity in place before checking, and counts the bytes. While a modem command
    ''' is pending it returns -1 instead of running the IEC frame check.
    ''' </summary>
    Private Function checkIncomingDataIEC(ByVal bytes As Byte()) As Integer
        If mAddEvenParity Then
            ChannelPh.ParityRemove(bytes)
        End If

        mByteLetti = bytes.Length

        If dispositivoCorrente.IsModem AndAlso mModem.Command <> Modem.ModemCommands.None Then
            Return -1
        Else
            Return IEC62056_21.CheckIncomingData(System.Text.Encoding.ASCII.GetString(bytes), dispositivoCorrente)
        End If
    End Function

    Private Sub iecChannelConnectedCallback(ByVal sender As Object, ByVal e As EventArgs)
        logConnessione(True)
        doIecChannelConnected()
    End Sub

    ''' <summary>
    ''' Single-device tasks stop and report; in polling, the line is torn down and the error timer
    ''' retries the whole connection after WatchTime seconds.
    ''' </summary>
    Private Sub iecChannelErrorCallback(ByVal sender As Object, ByVal e As MsgEventArgs)
        Logger.WriteError(testoLog(dispositivoCorrente, e.Message), True)

        If isLetturaSingola() Then
            stopCommunication()
            OnPerformAction(dispositivoCorrente, mTaskConn)
            Exit Sub
        End If

        Try
            stopCommunication()
            startTimerError()
        Catch ex As Exception
            Logger.WriteException(testoLog(ex.ToString), True)
        End Try
    End Sub

    ''' <summary>
    ''' Single-device tasks stop and report. While the line is connected, the device is marked in
    ''' error and polling moves on; a timeout before the line is up (while connecting) is retried
    ''' after WatchTime.
    ''' </summary>
    Private Sub iecChannelTimeoutCallback(ByVal sender As Object, ByVal e As EventArgs)
        If isLetturaSingola() Then
            Logger.WriteError(testoLog(dispositivoCorrente, TIMEOUT), True)
            stopCommunication()
            OnPerformAction(dispositivoCorrente, mTaskConn)
            Exit Sub
        End If

        Try
            If mStato = StatoEnum.Connesso Then
                errorStopCom(TIMEOUT)
                pollingOrDelay()
            Else
                stopCommunication()
                startTimerError()
            End If
        Catch ex As Exception
            Logger.WriteException(testoLog(ex.ToString), True)
        End Try
    End Sub

    ''' <summary>
    ''' Core of the IEC state machine: each parsed answer moves the device's Fase, and the common
    ''' tail at the end calls polling to send the message for the new phase. Branches that end,
    ''' restart or hand the session to another layer exit early.
    ''' </summary>
    Private Sub iecChannelDataReceivedCallback(ByVal sender As Object, ByVal e As DataEventArgs)
        If mAddEvenParity Then
            ChannelPh.ParityRemove(e.Bytes)
        End If

        mByteLetti = e.Bytes.Length
        Dim received As String = System.Text.Encoding.ASCII.GetString(e.Bytes)
        Dim disp As Dispositivo = dispositivoCorrente
        Dim msg As DlmsMessage = IEC62056_21.ParseMessage(received, disp)
        Dim errorText As String = String.Empty
        Dim v As Variabile = Nothing

        If msg.ErrorStr.IsNotEmptyOrWhiteSpace() Then
            If isLetturaSingola() Then
                Logger.WriteError(testoLog(msg.ErrorStr), True)
                Disconnetti()
                Exit Sub
            End If

            ' An LRC error inside the retry budget restarts the device's session: with
            ' RetryOnLRCError at 2 the first two are retried and the third goes to errorStopCom.
            ' The restart falls through to the tail only when teardown completed.
            If msg.ErrorStr = TestiApp.LRC_Error AndAlso disp.CurrentRetry < disp.RetryOnLRCError Then
                disp.CurrentRetry += 1
                Logger.WriteError(testoLog(dispositivoCorrente, msg.ErrorStr), True)
                If Not stopCommunication() Then
                    Exit Sub
                End If
            Else
                errorStopCom(msg.ErrorStr)
                pollingOrDelay()
                Exit Sub
            End If
        Else
            Select Case msg.Type
                Case MessageDefinitions.Error
                    Select Case disp.Fase
                        Case Fase.SendPasswordW5, Fase.W5
                            If mVarToWrite IsNot Nothing Then
                                mVarToWrite.InScrittura = False
                            End If
                            Logger.WriteError(testoLog(disp, msg.ErrorMessage), True)
                            faseSuccessivaIEC(disp)

                        Case Fase.DataExchange
                            ' An error reply on a profile day that is not the last step moves the
                            ' stored start for that profile to the step's end and saves the
                            ' project, so a later download resumes from there.
                            If disp.Task = MeterTask.ReadLoadProfile1 OrElse disp.Task = MeterTask.ReadLoadProfile2 Then
                                If mProfileCurrentStep < mProfileSteps - 1 Then
                                    If disp.Task = MeterTask.ReadLoadProfile1 Then
                                        disp.DownloadProfile1From = mStepProfileDateTo
                                    Else
                                        disp.DownloadProfile2From = mStepProfileDateTo
                                    End If
                                    LandadorApplication.SaveProject()
                                End If
                            Else
                                v = mVariabili(0)
                                v.Status = StatoEnum.Errore
                                mVariabili.RemoveAt(0)
                                errorText = errorText & msg.ErrorMessage & " Var: " & v.Name
                                Logger.WriteError(testoLog(disp, errorText), True)
                            End If

                            faseSuccessivaIEC(disp)

                            If isLetturaSingola() AndAlso disp.Fase = Fase.StopCom Then
                                Disconnetti()
                            End If
                    End Select

                ' Ack: a StopCom ack ends the session; after the W5 password or a write, data
                ' exchange resumes; in DlmsProtocol it switches to DLMS; a device that waits for a
                ' readout keeps listening for it.
                Case MessageDefinitions.Ack
                    If disp.Fase = Fase.StopCom Then
                        If stopCommunication() Then
                            pollingOrDelay()
                        End If
                        Exit Sub
                    End If

                    If disp.Fase = Fase.SendPasswordW5 Then
                        disp.PasswordW5Sended = True
                        disp.Fase = Fase.DataExchange
                    ElseIf disp.Fase = Fase.W5 Then
                        mVarToWrite.InScrittura = False
                        disp.Fase = Fase.DataExchange
                    ElseIf disp.Fase = Fase.DlmsProtocol Then
                        changeIecToDlms()
                        Exit Sub
                    ElseIf disp.WaitReadout Then
                        disp.Fase = Fase.Readout
                        mChannelPh.Receive()
                        Exit Sub
                    Else
                        disp.Fase = Fase.DataExchange
                    End If

                ' NAK: a single-device task fully disconnects. In polling, password and
                ' identification failures and readout errors end the session, a rejected write or
                ' a rejected read drops that variable and continues, and a NAK to the break
                ' retries teardown.
                Case MessageDefinitions.Nak
                    If isLetturaSingola() Then
                        Disconnetti()
                        Exit Sub
                    End If

                    Select Case disp.Fase
                        Case Fase.SendLoginPassword
                            errorText &= "Error writing Login Password!!"
                            Logger.WriteError(testoLog(dispositivoCorrente, errorText), True)
                            disp.Fase = Fase.StopCom

                        Case Fase.SendPasswordW5
                            If mVarToWrite IsNot Nothing Then
                                mVarToWrite.InScrittura = False
                            End If
                            errorText &= "Error writing Password!!"
                            Logger.WriteError(testoLog(dispositivoCorrente, errorText), True)
                            disp.Fase = Fase.StopCom

                        Case Fase.W5
                            With mVarToWrite
                                .InScrittura = False
                                .Status = StatoEnum.Errore
                                errorText = errorText & "Error writing Var: " & .Name
                                Logger.WriteError(testoLog(dispositivoCorrente, errorText), True)
                            End With
                            disp.Fase = Fase.DataExchange

                        Case Fase.Readout
                            For Each v In disp.Variabili
                                v.Status = StatoEnum.Errore
                            Next
                            mVariabili.Clear()
                            errorText &= " Readout error"
                            Logger.WriteError(testoLog(dispositivoCorrente, errorText), True)
                            disp.Fase = Fase.StopCom

                        Case Fase.DataExchange
                            If mVariabili.Count > 0 Then
                                v = mVariabili(0)
                                v.Status = StatoEnum.Errore
                                mVariabili.RemoveAt(0)
                                errorText = errorText & " Var: " & v.Name
                                Logger.WriteError(testoLog(dispositivoCorrente, errorText), True)
                                faseSuccessivaIEC(disp)
                            Else
                                disp.Fase = Fase.StopCom
                            End If

                        Case Fase.StopCom
                            If stopCommunication() Then
                                polling()
                            End If
                            Exit Sub

                        Case Fase.SendNullString, Fase.RequestIdentification, Fase.PozytonIdentification
                            disp.Fase = Fase.StopCom
                            Logger.WriteError(testoLog(dispositivoCorrente, "Identification error!"), True)

                        Case Else
                            disp.Fase = Fase.StopCom
                    End Select

                ' In ModeA the readout follows the identification in the same answer, so the text
                ' after the first CR LF STX is fed back into this handler as a readout message.
                Case MessageDefinitions.Identification
                    disp.PasswordW5Sended = False
                    If disp.ModeA Then
                        Dim startIndex As Integer = received.IndexOf(vbCrLf & ChrW(2))
                        received = received.Substring(startIndex + 2)
                        Dim readoutArgs As New DataEventArgs(System.Text.Encoding.ASCII.GetBytes(received))
                        disp.Fase = Fase.Readout
                        iecChannelDataReceivedCallback(sender, readoutArgs)
                        Exit Sub
                    End If
                    disp.Fase = Fase.SetMode

                Case MessageDefinitions.PozytonIdentification
                    disp.Fase = Fase.RequestIdentification

                ' Data: a single-device readout keeps its data sets, disconnects and reports. In
                ' polling, a readout is decoded and the session is always ended, because
                ' faseSuccessivaIEC may have queued a further readout that needs a new session;
                ' other data answers are decoded and the phase advances.
                Case MessageDefinitions.Data
                    disp.CurrentRetry = 0
                    msg.CleanAddresses()

                    If isLetturaSingola() Then
                        If disp.Fase = Fase.Readout Then
                            mReadoutDataSet.Clear()
                            mReadoutDataSet.AddRange(msg.DataSets)
                            Disconnetti()
                            OnPerformAction(disp, TaskType.Readout)
                            Exit Sub
                        End If

                        decodificaValoriIEC(disp, msg)
                        faseSuccessivaIEC(disp)

                        If disp.Fase = Fase.StopCom Then
                            Disconnetti()
                        End If
                    ElseIf disp.Fase = Fase.Readout Then
                        DecodificaValoriReadout(disp, msg)
                        faseSuccessivaIEC(disp)
                        disp.Fase = Fase.StopCom
                    Else
                        decodificaValoriIEC(disp, msg)
                        faseSuccessivaIEC(disp)
                    End If

                Case MessageDefinitions.ProgrammingCmd
                    ' A password command of type "0" carries the key that
                    ' GetLoginPasswordP2Message uses; the key is kept in PasswordKey.
                    If msg.Command = Command.Password AndAlso msg.CommandType = "0" AndAlso msg.DataSets.Count > 0 Then
                        Try
                            disp.PasswordKey = msg.DataSets(0).StringValues(0)
                        Catch ex As Exception
                            Logger.WriteException(testoLog(dispositivoCorrente, "Error getting Password Key:" & ex.Message), True)
                        End Try
                    End If

                    disp.CurrentRetry = 0

                    ' After set mode, devices flagged IsA1700, IsCewePrometer or IsPozyton always
                    ' send a login password; others do so only when one is configured, otherwise
                    ' data exchange starts directly.
                    If disp.Fase = Fase.SetMode Then
                        If disp.IsA1700 OrElse disp.IsCewePrometer OrElse disp.IsPozyton Then
                            disp.Fase = Fase.SendLoginPassword
                        ElseIf disp.PasswordLogin.IsEmptyOrWhiteSpace() Then
                            disp.Fase = Fase.DataExchange
                        Else
                            disp.Fase = Fase.SendLoginPassword
                        End If
                    End If

                Case MessageDefinitions.AckOptionSelect
                    If disp.Fase = Fase.DlmsProtocol Then
                        changeIecToDlms()
                        Exit Sub
                    End If
                    disp.Fase = Fase.DataExchange

                ' A break answer during the DLMS switch or a password exchange ends the session,
                ' and the line continues with polling or the next device.
                Case MessageDefinitions.Break
                    Select Case disp.Fase
                        Case Fase.DlmsProtocol
                            Logger.WriteError(testoLog(dispositivoCorrente, "Break response."), True)
                            If stopCommunication() AndAlso Not isLetturaSingola() Then
                                pollingOrDelay()
                            End If
                            Exit Sub

                        Case Fase.SendPasswordW5, Fase.W5
                            If mVarToWrite IsNot Nothing Then
                                mVarToWrite.InScrittura = False
                            End If
                            errorText &= "Error writing Password!!"
                            Logger.WriteError(testoLog(dispositivoCorrente, errorText), True)
                            disp.Task = MeterTask.None
                            If stopCommunication() Then
                                polling()
                            End If
                            Exit Sub

                        Case Fase.SendLoginPassword
                            errorText &= "Error writing Login Password!!"
                            Logger.WriteError(testoLog(dispositivoCorrente, errorText), True)
                            If stopCommunication() Then
                                polling()
                            End If
                            Exit Sub
                    End Select
            End Select
        End If

        ' Common tail: the device is marked connected and polling sends the message for its new
        ' phase.
        disp.Status = StatoEnum.Connesso
        polling()
    End Sub

    ''' <summary>
    ''' Parity is stripped on a copy, so the channel's own buffer is left as it was.
    ''' </summary>
    Private Sub iecChannelLogCallback(ByVal sender As Object, ByVal e As LogEventArgs)
        If Not e.Send OrElse LandadorApplication.ShowCommand Then
            If mAddEvenParity Then
                Dim bytes(e.Bytes.Length - 1) As Byte
                e.Bytes.CopyTo(bytes, 0)
                ChannelPh.ParityRemove(bytes)
                dataLogIEC(bytes, e.Send)
            Else
                dataLogIEC(e.Bytes, e.Send)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Binds the IEC handlers on the current channel and sets the IEC frame check; the Consereth
    ''' channel gets no frame check.
    ''' </summary>
    Private Sub setIECCallback()
        Dim disp As Dispositivo = dispositivoCorrente

        With mChannelPh
            .ErrorCallback = Nothing
            .ConnectedCallback = Nothing
            .TimeoutCallback = Nothing
            .LogCallback = Nothing
            .DataReceivedCallback = Nothing
        End With

        With mChannelPh
            .ErrorCallback = AddressOf iecChannelErrorCallback
            .ConnectedCallback = AddressOf iecChannelConnectedCallback
            .TimeoutCallback = AddressOf iecChannelTimeoutCallback
            .LogCallback = AddressOf iecChannelLogCallback
            .DataReceivedCallback = AddressOf iecChannelDataReceivedCallback
        End With

        Select Case mTipoConnessione
            Case TipiConnessione.ConnCOM
                With getSerialPort()
                    .ReadIntervalTimeout = ReadIntervalTimeout
                    .CheckIncomingData = AddressOf checkIncomingDataIEC
                    .FixedResponseLength = Integer.MinValue
                End With

            Case TipiConnessione.ConnComOnTcp
                With DirectCast(mChannelPh, ChannelSerialOnTcp)
                    .ReadIntervalTimeout = ReadIntervalTimeout
                    .CheckIncomingData = AddressOf checkIncomingDataIEC
                    .FixedResponseLength = Integer.MinValue
                End With

            Case TipiConnessione.ConserethTCP
                With DirectCast(mChannelPh, ChannelConserethOnTcp)
                    .ReadIntervalTimeout = ReadIntervalTimeout
                    .FixedResponseLength = Integer.MinValue
                End With
        End Select

        mCommunicationType = CommunicationType.IEC
        mChannelPh.SetTimeout(disp.Timeout)
    End Sub

    ''' <summary>
    ''' Error status turns every device to Indefinito; with WatchTime 30 the retry fires after 30000
    ''' ms, and only while the driver is running.
    ''' </summary>
    Private Sub startTimerError()
        Status = StatoEnum.Errore
        tmrErrore.Interval = mWatchTime * ReadIntervalTimeoutMax
        If LandadorApplication.DriverAvviato Then
            tmrErrore.Start()
        End If
    End Sub

    ''' <summary>
    ''' Starts an IEC session on a connected channel. Devices where IsA1700 is set, on a direct port
    ''' without a modem, get DTR raised and stale input cleared first; then the session opens with
    ''' the NUL string, the IsPozyton identification or the normal identification request.
    ''' </summary>
    Private Sub doIecChannelConnected()
        Status = StatoEnum.Connesso
        Dim disp As Dispositivo = dispositivoCorrente

        If disp.IsA1700 AndAlso Not disp.IsModem AndAlso isSerialPort() Then
            With getSerialPort()
                .SerialPort.DtrEnable = True
                .ClearInputBuffer()
            End With
        End If

        With disp
            If .SendNullString Then
                .Fase = Fase.SendNullString
            ElseIf .IsPozyton Then
                .Fase = Fase.PozytonIdentification
            Else
                .Fase = Fase.RequestIdentification
            End If
            polling()
        End With
    End Sub

    ''' <summary>
    ''' Decodes a readout into queued variables. Data sets are always taken from index 0 and removed
    ''' once handled, for as many passes as there were sets at the start. The first P.01 or P.02 set
    ''' stops the loop and leaves the remaining sets to profile decoding. Once the queue is empty,
    ''' further sets are just dropped. A variable is found by address, or, when the set has an F
    ''' value, by a name built from the billing counter and date.
    ''' </summary>
    Friend Sub DecodificaValoriReadout(ByVal disp As Dispositivo, ByVal msg As DlmsMessage)
        disp.SaveHistoricalValues(msg)

        Dim dataSet As DlmsDataSet
        Dim v As Variabile
        Dim i As Integer
        Dim billingCounter As Integer
        Dim billingDate As Date
        Dim errorText As String = disp.GetDateTimeBillingPeriodCounter(msg.DataSets, billingDate, billingCounter)

        If errorText.IsNotEmptyOrWhiteSpace() Then
            Logger.WriteError(testoLog(disp, errorText), True)
        End If

        Dim hasProfiles As Boolean
        Dim varName As String
        Dim timestamp As Date

        For i = 0 To msg.DataSets.Count - 1
            dataSet = msg.DataSets(0)

            If dataSet.Address = "P.01" OrElse dataSet.Address = "P.02" Then
                hasProfiles = True
                Exit For
            End If

            If mVariabili.Count = 0 Then
                msg.DataSets.RemoveAt(0)
            Else
                If dataSet.F.IsEmptyOrWhiteSpace() Then
                    v = disp.GetVariabileFromAddress(dataSet.Address)
                Else
                    varName = disp.GetVarName(dataSet, billingCounter, billingDate)
                    v = disp.GetVariabile(varName)
                End If

                If v IsNot Nothing AndAlso mVariabili.Contains(v) Then
                    If dataSet.StringValues.Count = 0 Then
                        v.Value = String.Empty
                        v.Status = StatoEnum.Connesso
                    Else
                        ' SecondoValoreIec takes the second value of the set, and the timestamp,
                        ' when present and valid, comes from the set's second string value.
                        If v.SecondoValoreIec Then
                            v.Value = dataSet.GetValue(1)
                        Else
                            v.Value = dataSet.GetValue(0)
                        End If

                        If v.HasTimestamp AndAlso disp.TryTimestampIsValid(dataSet.StringValues(1), timestamp) Then
                            v.SetLastReadTime(timestamp)
                        Else
                            v.Status = StatoEnum.Connesso
                        End If
                    End If
                    mVariabili.Remove(v)
                End If

                msg.DataSets.RemoveAt(0)
            End If
        Next

        ' decodificaValoriP01P02 runs once inside the condition; if it returns True and data sets
        ' remain, it runs a second time on them.
        If hasProfiles AndAlso disp.decodificaValoriP01P02(msg) AndAlso msg.DataSets.Count > 0 Then
            disp.decodificaValoriP01P02(msg)
        End If
    End Sub

    ''' <summary>
    ''' Devices where IsA1700 is set pass the first value to the sequence decoder. A read task fills
    ''' the queue-head variable (an empty answer for a visible-string variable gives an empty
    ''' string) and removes it; profile tasks store the answer with the step's end date.
    ''' </summary>
    Private Sub decodificaValoriIEC(ByVal disp As Dispositivo, ByVal msg As DlmsMessage)
        If disp.IsA1700 Then
            decodificaValoriA1700(msg.DataSets(0).GetValue(0))
            Exit Sub
        End If

        Select Case disp.Task
            Case MeterTask.ReadVariables
                Dim v As Variabile = mVariabili(0)
                If msg.DataSets.Count = 0 And v.Datatype = ProtocolDataType.VisibleString Then
                    v.Value = String.Empty
                Else
                    Dim dataSet As DlmsDataSet = msg.DataSets(0)
                    If v.SecondoValoreIec Then
                        v.Value = dataSet.GetValue(1)
                    Else
                        v.Value = dataSet.GetValue(0)
                    End If
                End If
                v.Status = StatoEnum.Connesso
                mVariabili.RemoveAt(0)

            Case MeterTask.ReadLoadProfile1, MeterTask.ReadLoadProfile2
                disp.SaveReadedIecProfile(msg, mStepProfileDateTo)
        End Select
    End Sub

    ''' <summary>
    ''' Chooses the next IEC step; every path that falls through ends with Task None and StopCom.
    ''' Devices where IsA1700 is set continue until NoCommand. Profile downloads go day by day, then
    ''' on to profile 2 if enabled. Readouts chain through ReadoutNumber: with readouts 2 and 3
    ''' enabled it goes 0, 2, 3 and back to 0, each later readout using a new session. After that
    ''' come queued variables, a clock update and any profile download.
    ''' </summary>
    Private Sub faseSuccessivaIEC(ByVal disp As Dispositivo)
        With disp
            If .IsA1700 Then
                If mA1700command <> A1700Commands.NoCommand Then
                    .Task = MeterTask.ReadVariables
                    .Fase = Fase.DataExchange
                    Exit Sub
                End If
            Else
                Select Case .Task
                    Case MeterTask.ReadLoadProfile1, MeterTask.ReadLoadProfile2
                        mProfileCurrentStep += 1
                        If mProfileCurrentStep < mProfileSteps Then
                            .Fase = Fase.DataExchange
                            Exit Sub
                        End If

                        If .Task = MeterTask.ReadLoadProfile1 AndAlso .EnableDownloadProfile2 Then
                            .Task = MeterTask.ReadLoadProfile2
                            .Fase = Fase.DataExchange
                            initVariabiliIEC(disp)
                            Exit Sub
                        End If

                        .IsProfileToDownload = False

                    Case Else
                        If .Task = MeterTask.Readout Then
                            If .ReadoutNumber = 0 AndAlso .ReadReadout2 Then
                                .ReadoutNumber = 2
                                Exit Sub
                            End If

                            If (.ReadoutNumber = 0 AndAlso .ReadReadout3) OrElse (.ReadoutNumber = 2 AndAlso .ReadReadout3) Then
                                .ReadoutNumber = 3
                                Exit Sub
                            End If

                            .ReadoutNumber = 0
                        End If

                        If mVariabili.Count > 0 Then
                            .Task = MeterTask.ReadVariables
                            .Fase = Fase.DataExchange
                            Exit Sub
                        End If

                        If .IsClockToUpdate() Then
                            Dim clockNow As Date = Now
                            Logger.WriteInfo(testoLog(dispositivoCorrente, TestiApp.UpdateClock.FormatWith(clockNow.ToString())), True)
                            Dim newValue As Object = clockNow
                            .ClockVariable.WriteValue(newValue)
                            mVariabili.Add(.ClockVariable)
                            .Task = MeterTask.ReadVariables
                            .Fase = Fase.DataExchange
                            Exit Sub
                        End If

                        If .IsProfileToDownload Then
                            If .EnableDownloadProfile1 Then
                                .Task = MeterTask.ReadLoadProfile1
                                .Fase = Fase.DataExchange
                                initVariabiliIEC(disp)
                                Exit Sub
                            End If

                            If .EnableDownloadProfile2 Then
                                .Task = MeterTask.ReadLoadProfile2
                                .Fase = Fase.DataExchange
                                initVariabiliIEC(disp)
                                Exit Sub
                            End If
                        End If
                End Select
            End If

            .Task = MeterTask.None
            .Fase = Fase.StopCom
        End With
    End Sub

    ''' <summary>
    ''' Builds a message from a text file as if it were a readout: the text is framed with STX and
    ''' ETX and a block check from IEC62056_21.getBCC over the framed text with a space appended is
    ''' added, so ParseMessage accepts it. Returns Nothing when the dialog is cancelled.
    ''' </summary>
    Friend Shared Function GetDlmsMessageFromFile(ByVal disp As Dispositivo) As DlmsMessage
        Dim ofd As New System.Windows.Forms.OpenFileDialog
        ofd.Filter = "File txt (*.txt)|*.txt"
        ofd.Multiselect = False
        ofd.FilterIndex = 2
        ofd.RestoreDirectory = True

        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim fileText As String = Landador.Utils.FileUtils.ReadFromFile(ofd.FileName)
            fileText = ChrW(2) & fileText & ChrW(3)
            Dim bcc(0) As Byte
            bcc(0) = IEC62056_21.getBCC(fileText & " ")
            fileText &= System.Text.Encoding.ASCII.GetString(bcc)
            Return IEC62056_21.ParseMessage(fileText, disp)
        Else
            ofd = Nothing
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Sets the IEC profile window from the stored start of profile 1 or 2 up to
    ''' GetDateTimeNormalized15 of the current time, with steps counted as in setProfileReadingDlms;
    ''' the log names the profile "P.0" followed by its number.
    ''' </summary>
    Private Sub setProfileReading(ByVal disp As Dispositivo)
        With disp
            If .Task = MeterTask.ReadLoadProfile1 Then
                mProfileDateFrom = .DownloadProfile1From
            Else
                mProfileDateFrom = .DownloadProfile2From
            End If

            mProfileDateTo = modHelper.GetDateTimeNormalized15(Now)
            mProfileSteps = CInt(Math.Floor((mProfileDateTo - modHelper.GetDayWithoutHous(mProfileDateFrom)).TotalDays) + 1)
            mProfileCurrentStep = 0

            Logger.WriteInfo(testoLog(disp, TestiApp.LetturaProfiloDa.FormatWith("P.0" & disp.GetProfileNumber(), mProfileDateFrom.ToString(LandadorApplication.DateTimeFormat.DateTime))), True)
        End With
    End Sub

    ''' <summary>
    ''' Builds the read command for one day step: step 0 starts one minute after the stored start,
    ''' later steps one minute after their day's midnight, and the daylight-saving flag is taken
    ''' from the step start. With a start at 22:00, step 0 runs from 22:01 to the next midnight.
    ''' </summary>
    Private Function stepReadProfileIec(ByVal disp As Dispositivo) As String
        Dim isDst As Boolean
        Dim profileNumber As Integer

        If mProfileCurrentStep = 0 Then
            mStepProfileDateFrom = mProfileDateFrom.AddMinutes(1)
        Else
            mStepProfileDateFrom = modHelper.GetDayWithoutHous(mProfileDateFrom).AddDays(mProfileCurrentStep).AddMinutes(1)
        End If

        isDst = mStepProfileDateFrom.IsDaylightSavingTime()

        If mProfileCurrentStep < mProfileSteps - 1 Then
            mStepProfileDateTo = modHelper.GetDayWithoutHous(mProfileDateFrom).AddDays(mProfileCurrentStep + 1)
        Else
            mStepProfileDateTo = mProfileDateTo
        End If

        profileNumber = disp.GetProfileNumber()

        Logger.WriteInfo(testoLog(TestiApp.LetturaProfiloDate.FormatWith("P.0" & profileNumber, mStepProfileDateFrom.ToString(LandadorApplication.DateTimeFormat.DateTime), mStepProfileDateTo.ToString(LandadorApplication.DateTimeFormat.DateTime))), True)

        Return IEC62056_21.GetReadProfileMessage(profileNumber, mStepProfileDateFrom, mStepProfileDateTo, isDst)
    End Function

    Private Function isSerialPort() As Boolean
        Return (TypeOf mChannelPh Is ChannelSerialPortAPI)
    End Function

    Private Function getSerialPort() As ChannelSerialPortAPI
        Return DirectCast(mChannelPh, ChannelSerialPortAPI)
    End Function

    Private Function getNewSerialPort(parameters As Landador.DriverIO.SerialParameters) As ChannelSerialPortAPI
        Return New ChannelSerialPortAPI(parameters)
    End Function

#End Region

#Region "Modem"

    ''' <summary>
    ''' Binds the modem handlers; there is no frame check, so replies arrive as text at the end of
    ''' each read interval. The channel must be a serial port.
    ''' </summary>
    Private Sub setModemCallback()
        With mChannelPh
            .ErrorCallback = Nothing
            .ConnectedCallback = Nothing
            .TimeoutCallback = Nothing
            .LogCallback = Nothing
            .DataReceivedCallback = Nothing

            .ErrorCallback = AddressOf modemChannelErrorCallback
            .ConnectedCallback = AddressOf modemChannelConnectedCallback
            .TimeoutCallback = AddressOf modemChannelTimeoutCallback
            .LogCallback = AddressOf modemChannelLogCallback
            .DataReceivedCallback = AddressOf modemChannelDataReceivedCallback
        End With

        With getSerialPort()
            .ReadIntervalTimeout = ReadIntervalTimeout
            .CheckIncomingData = Nothing
            .FixedResponseLength = Integer.MinValue
        End With

        mCommunicationType = CommunicationType.Modem
        mChannelPh.SetTimeout(dispositivoCorrente.Timeout)
    End Sub

    ''' <summary>
    ''' Port open: the number is dialled at once.
    ''' </summary>
    Private Sub modemChannelConnectedCallback(ByVal sender As Object, ByVal e As EventArgs)
        logConnessione(True)
        dialModem()
    End Sub

    ''' <summary>
    ''' Fully disconnects the line; in polling, the error timer retries the connection after
    ''' WatchTime.
    ''' </summary>
    Private Sub modemChannelErrorCallback(ByVal sender As Object, ByVal e As MsgEventArgs)
        Logger.WriteError(testoLog(dispositivoCorrente, e.Message), True)
        Disconnetti()
        If Not isLetturaSingola() Then
            startTimerError()
        End If
    End Sub

    ''' <summary>
    ''' Init or dial timeouts go through modemBadResponse and its retry. On the first escape
    ''' timeout, stopCommunication, now seeing no command pending and the modem connected, sends the
    ''' escape again; on the second, the hang-up is sent directly.
    ''' </summary>
    Private Sub modemChannelTimeoutCallback(ByVal sender As Object, ByVal e As EventArgs)
        Select Case mModem.Command
            Case Modem.ModemCommands.Init, Modem.ModemCommands.Dial
                Logger.WriteError(testoLog("Timeout Modem"), True)
                mModem.ResetCommand()
                modemBadResponse(Modem.ModemStatus.Timeout)

            Case Modem.ModemCommands.Escape
                mEscapeTimeoutNumber += 1
                If mEscapeTimeoutNumber > 1 Then
                    mChannelPh.SendAndReceive(mModem.HangUp() & vbCrLf)
                Else
                    mModem.ResetCommand()
                    stopCommunication()
                End If

            Case Else
                Logger.WriteError(testoLog("Timeout Modem"), True)
                mModem.ResetCommand()
                stopCommunication()
        End Select
    End Sub

    ''' <summary>
    ''' Follows the modem's replies for the command in progress. NO CARRIER during a call, other
    ''' than during hang-up, ends it as a bad response. A reply that only contains the echoed
    ''' command waits for the next line. On CONNECT the optional call limit starts and the session
    ''' switches to IEC or DLMS, unless a stop arrived while dialling.
    ''' </summary>
    Private Sub modemChannelDataReceivedCallback(ByVal sender As Object, ByVal e As DataEventArgs)
        Dim response As String = e.Message.Trim()

        If mModemConnected AndAlso mModem.Command <> Modem.ModemCommands.HangUp AndAlso response.Contains("NO CARRIER") Then
            mModemConnected = False
            modemBadResponse(Modem.ModemStatus.NoCarrier)
            Exit Sub
        End If

        If mModem.Command <> Modem.ModemCommands.None Then
            Select Case mModem.Command
                Case Modem.ModemCommands.Dial
                    If response.Contains("CONNECT") Then
                        LandadorApplication.Logger.WriteInfo("Modem status: connected", True)

                        If dispositivoCorrente.ModemTimeout > 0 Then
                            With tmrModemConnect
                                ' The call limit is in minutes: a ModemTimeout of 5 gives 5 × 1000
                                ' × 60 = 300000 ms.
                                .Interval = dispositivoCorrente.ModemTimeout * ReadIntervalTimeoutMax * 60
                                .AutoReset = False
                                .Start()
                            End With
                        End If

                        mModem.ResetCommand()
                        mModemConnected = True

                        If mHangUpToDo Then
                            sendEscape()
                            Exit Sub
                        End If

                        With dispositivoCorrente
                            If .IsProtocolIEC OrElse .StartWithIEC Then
                                changeModemToIec()
                            Else
                                changeModemToDlms()
                            End If
                        End With

                    ElseIf response.Contains("NO ANSWER") Then
                        modemBadResponse(Modem.ModemStatus.NoAnswer)
                    ElseIf response.Contains("NO DIALTONE") Then
                        modemBadResponse(Modem.ModemStatus.NoDialtone)
                    ElseIf response.Contains("ERROR") Then
                        modemBadResponse(Modem.ModemStatus.Error)
                    ElseIf response.Contains("BUSY") Then
                        modemBadResponse(Modem.ModemStatus.Busy)
                    ElseIf response.Contains(mModem.LastCommand) Then
                        mChannelPh.Receive()
                    Else
                        modemBadResponse(Modem.ModemStatus.Error)
                    End If

                Case Modem.ModemCommands.Init
                    If response.Contains("OK") Then
                        mModem.ResetCommand()
                    ElseIf response.Contains(mModem.LastCommand) Then
                        mChannelPh.Receive()
                    Else
                        modemBadResponse(Modem.ModemStatus.Error)
                    End If

                Case Modem.ModemCommands.Escape
                    If response.Contains("OK") Then
                        mChannelPh.SendAndReceive(mModem.HangUp() & vbCrLf)
                    Else
                        mModemConnected = False
                        modemBadResponse(Modem.ModemStatus.Error)
                    End If

                ' The hang-up reply ends the call. stopCommunication then finds the modem neither
                ' idle-connected nor dialling, and completes the teardown; polling goes on as on a
                ' direct link.
                Case Modem.ModemCommands.HangUp
                    ' With echo on, ATH comes back first; the call ends with the reply after it.
                    If response = mModem.LastCommand Then mChannelPh.Receive() : Exit Sub
                    mModemConnected = False
                    ' PerformAction is raised here for every task, polling included, and polling
                    ' resumes only once teardown completes.
                    OnPerformAction(dispositivoCorrente, mTaskConn)
                    If stopCommunication() AndAlso mTaskConn = TaskType.Polling Then pollingOrDelay()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Parity is stripped on a copy before logging.
    ''' </summary>
    Private Sub modemChannelLogCallback(ByVal sender As Object, ByVal e As LogEventArgs)
        If mAddEvenParity Then
            Dim bytes(e.Bytes.Length - 1) As Byte
            e.Bytes.CopyTo(bytes, 0)
            ChannelPh.ParityRemove(bytes)
            dataLogModem(bytes, e.Send)
        Else
            dataLogModem(e.Bytes, e.Send)
        End If
    End Sub

    ''' <summary>
    ''' Call-time limit reached: the whole line is disconnected.
    ''' </summary>
    Private Sub tmrModemConnect_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrModemConnect.Elapsed
        Disconnetti()
        LandadorApplication.Logger.WriteInfo("Modem disconnected due timeout modem connection.", True)
    End Sub

    ''' <summary>
    ''' Logs the modem status, tears the session down and, while the driver runs, retries after
    ''' WatchTime seconds.
    ''' </summary>
    Private Sub modemBadResponse(ByVal status As Modem.ModemStatus)
        LandadorApplication.Logger.WriteInfo("Modem status: " & status.ToString(), True)
        mModem.ResetCommand()
        stopCommunication()
        tmrErrore.Interval = WatchTime * ReadIntervalTimeoutMax
        If LandadorApplication.DriverAvviato Then
            tmrErrore.Start()
        End If
    End Sub

    ''' <summary>
    ''' A new Modem object is created for every call, so command state never carries over from an
    ''' earlier call. ModemUseATD turns ToneDialing off; the dial timeout of 40000 ms is applied to
    ''' the channel, and after a 500 ms pause the dial command is sent with CR LF.
    ''' </summary>
    Private Sub dialModem()
        With dispositivoCorrente
            mModem = New Modem()
            If .ModemUseATD Then
                mModem.ToneDialing = False
            End If

            Dim dialCommand As String = mModem.Dial(.ModemTelephon, Modem.EchoFlags.EchoOn, Modem.SpeakerFlags.Default, Modem.VolumeFlags.Default)
            mEscapeTimeoutNumber = 0
            mModem.DialTimeout = 40000
            mChannelPh.SetTimeout(mModem.DialTimeout)
            System.Threading.Thread.Sleep(500)
            mChannelPh.SendAndReceive(dialCommand & vbCrLf)
        End With
    End Sub

    ''' <summary>
    ''' Escape uses a 3 s timeout and clears stale input first, so the reply read is the escape's
    ''' own; the escape text is sent without a line ending.
    ''' </summary>
    Private Sub sendEscape()
        With getSerialPort()
            .SetTimeout(3000)
            .ClearInputBuffer()
            .SendAndReceive(mModem.Escape())
        End With
    End Sub

#End Region

#Region "A1700"

    ''' <summary>
    ''' Replaces the device's variables with the fixed set for IsA1700 devices. The clear loop
    ''' removes index 0 once per original entry. Then come 4 identification variables, 36
    ''' instantaneous ones named prefix plus suffix, and 10 totals, 50 in all.
    ''' </summary>
    Friend Sub AddA1700Variables(ByVal dispositivo As Dispositivo)
        With dispositivo
            Dim v As Variabile
            Dim i, j As Integer

            For i = 0 To .Variabili.Count - 1
                v = .Variabili(0)
                .Variabili.Remove(v)
            Next

            v = New Variabile
            v.Name = "SerialNumber"
            v.Indirizzo = "798001(10)"
            v.TipoDati = 10
            v.Attivo = True
            .Variabili.Add(v)

            v = New Variabile
            v.Name = "SchemeIdentifier"
            v.Indirizzo = "795001(08)"
            v.TipoDati = 10
            v.Attivo = True
            .Variabili.Add(v)

            v = New Variabile
            v.Name = "OutstationNumber"
            v.Indirizzo = "797001(20)"
            v.TipoDati = 10
            v.Attivo = True
            .Variabili.Add(v)

            v = New Variabile
            v.Name = "DateTime"
            v.Indirizzo = "861001(07)"
            v.TipoDati = 25
            v.Attivo = True
            .Variabili.Add(v)

            For i = 0 To mPrefisso.Length - 1
                For j = 0 To mSuffisso.Length - 1
                    v = New Variabile
                    v.Name = mPrefisso(i) & mSuffisso(j)
                    v.Indirizzo = "605001(04)"
                    v.TipoDati = 23
                    v.Attivo = True
                    .Variabili.Add(v)
                Next
            Next

            For i = 0 To mTotals.Length - 1
                v = New Variabile
                v.Name = mTotals(i)
                v.Indirizzo = "507001(40)"
                v.TipoDati = 23
                v.Attivo = True
                .Variabili.Add(v)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Builds the command for the current sequence step. Identification steps read their own
    ''' variable's address. A Write step advances to its Check step while the command is being
    ''' built, not on the reply. Check and Read steps are advanced only by decodificaValoriA1700.
    ''' </summary>
    Private Function getA1700command() As String
        Dim command As String = String.Empty

        Select Case mA1700command
            Case A1700Commands.SerialNumber, A1700Commands.SchemeIdentifier, A1700Commands.OutstationNumber, A1700Commands.DateTime
                command = IEC62056_21.GetReadCommandMessage(dispositivoCorrente.GetVariabile(mA1700command.ToString()).Indirizzo)

            Case A1700Commands.CurrentWrite
                command = IEC62056_21.GetWriteCommandMessage("605001", "1A2A4A00", False, "")
                mA1700command = CType(mA1700command + 1, A1700Commands)

            Case A1700Commands.VoltageWrite
                command = IEC62056_21.GetWriteCommandMessage("605001", "1B2B4B00", False, "")
                mA1700command = CType(mA1700command + 1, A1700Commands)

            Case A1700Commands.ActivePowerWrite
                command = IEC62056_21.GetWriteCommandMessage("605001", "1C2C4C00", False, "")
                mA1700command = CType(mA1700command + 1, A1700Commands)

            Case A1700Commands.ReactivePowerWrite
                command = IEC62056_21.GetWriteCommandMessage("605001", "1D2D4D00", False, "")
                mA1700command = CType(mA1700command + 1, A1700Commands)

            Case A1700Commands.ApparentPowerWrite
                command = IEC62056_21.GetWriteCommandMessage("605001", "1E2E4E00", False, "")
                mA1700command = CType(mA1700command + 1, A1700Commands)

            Case A1700Commands.PowerFactorWrite
                command = IEC62056_21.GetWriteCommandMessage("605001", "13234300", False, "")
                mA1700command = CType(mA1700command + 1, A1700Commands)

            Case A1700Commands.FrequencyWrite
                command = IEC62056_21.GetWriteCommandMessage("605001", "18284800", False, "")
                mA1700command = CType(mA1700command + 1, A1700Commands)

            Case A1700Commands.PhaseAngleWrite
                command = IEC62056_21.GetWriteCommandMessage("605001", "19294900", False, "")
                mA1700command = CType(mA1700command + 1, A1700Commands)

            Case A1700Commands.PhaseRotationWrite
                command = IEC62056_21.GetWriteCommandMessage("605001", "07000000", False, "")
                mA1700command = CType(mA1700command + 1, A1700Commands)

            Case A1700Commands.CurrentCheck, A1700Commands.VoltageCheck, A1700Commands.ActivePowerCheck,
                 A1700Commands.ReactivePowerCheck, A1700Commands.ApparentPowerCheck, A1700Commands.PowerFactorCheck,
                 A1700Commands.FrequencyCheck, A1700Commands.PhaseAngleCheck, A1700Commands.PhaseRotationCheck
                command = IEC62056_21.GetReadCommandMessage("605001(04)")

            Case A1700Commands.CurrentRead, A1700Commands.VoltageRead, A1700Commands.ActivePowerRead,
                 A1700Commands.ReactivePowerRead, A1700Commands.ApparentPowerRead, A1700Commands.PowerFactorRead,
                 A1700Commands.FrequencyRead, A1700Commands.PhaseAngleRead, A1700Commands.PhaseRotationRead
                command = IEC62056_21.GetReadCommandMessage("606001(1C)")

            Case A1700Commands.Total1
                command = IEC62056_21.GetReadCommandMessage("507001(40)")

            Case A1700Commands.Total2
                command = IEC62056_21.GetReadCommandMessage("507002(10)")
        End Select

        Return command
    End Function

    ''' <summary>
    ''' Stores the reply for the current step and advances the sequence by one member. A Check reply
    ''' that does not end in "80" exits without advancing, so the same check is sent again. Read and
    ''' total replies that fail to parse mark their variables in error but still advance. From
    ''' CurrentRead (6) the next step is VoltageWrite (7), and after Total2 (32) comes NoCommand
    ''' (33), which ends the sequence.
    ''' </summary>
    Private Sub decodificaValoriA1700(ByVal value As Object)
        Dim v As Variabile
        Dim i As Integer

        Select Case mA1700command
            Case A1700Commands.SerialNumber, A1700Commands.SchemeIdentifier, A1700Commands.OutstationNumber
                v = dispositivoCorrente.GetVariabile(mA1700command.ToString())
                Try
                    v.Value = getStringFromByteString(value.ToString()).Trim("-"c)
                Catch ex As Exception
                    v.Value = value.ToString()
                    Logger.WriteError(dispositivoCorrente.testoLog(v.Name & " - Set Value(" & value.ToString() & "): " & ex.Message), True)
                End Try
                v.Status = StatoEnum.Connesso

            Case A1700Commands.DateTime
                v = dispositivoCorrente.GetVariabile(mA1700command.ToString())
                Try
                    v.Value = getDateTimeFromByteString(value.ToString())
                Catch ex As Exception
                    v.Value = value.ToString()
                    Logger.WriteError(dispositivoCorrente.testoLog(v.Name & " - Set Value(" & value.ToString() & "): " & ex.Message), True)
                End Try
                v.Status = StatoEnum.Connesso

            Case A1700Commands.CurrentWrite, A1700Commands.VoltageWrite, A1700Commands.ActivePowerWrite,
                 A1700Commands.ReactivePowerWrite, A1700Commands.ApparentPowerWrite, A1700Commands.PowerFactorWrite,
                 A1700Commands.FrequencyWrite, A1700Commands.PhaseAngleWrite, A1700Commands.PhaseRotationWrite

            Case A1700Commands.CurrentCheck, A1700Commands.VoltageCheck, A1700Commands.ActivePowerCheck,
                 A1700Commands.ReactivePowerCheck, A1700Commands.ApparentPowerCheck, A1700Commands.PowerFactorCheck,
                 A1700Commands.FrequencyCheck, A1700Commands.PhaseAngleCheck, A1700Commands.PhaseRotationCheck
                If Not value.ToString().EndsWith("80") Then
                    Exit Sub
                End If

            Case A1700Commands.CurrentRead, A1700Commands.VoltageRead, A1700Commands.ActivePowerRead,
                 A1700Commands.ReactivePowerRead, A1700Commands.ApparentPowerRead, A1700Commands.PowerFactorRead,
                 A1700Commands.FrequencyRead, A1700Commands.PhaseAngleRead, A1700Commands.PhaseRotationRead
                Dim quantity As String = mA1700command.ToString().Replace("Read", String.Empty)
                Dim values As List(Of Single) = getFloatValues(value.ToString())
                If values.Count = 0 Then
                    For i = 0 To 3
                        v = dispositivoCorrente.GetVariabile(quantity & mSuffisso(i))
                        v.Status = StatoEnum.Errore
                    Next
                Else
                    For i = 0 To 3
                        v = dispositivoCorrente.GetVariabile(quantity & mSuffisso(i))
                        v.Value = values(i)
                        v.Status = StatoEnum.Connesso
                    Next
                End If

            Case A1700Commands.Total1
                Dim totals As List(Of Single) = getTotalFloatValues(value.ToString())
                If totals.Count = 0 Then
                    For i = 0 To 7
                        v = dispositivoCorrente.GetVariabile(mTotals(i))
                        v.Status = StatoEnum.Errore
                    Next
                Else
                    For i = 0 To 7
                        v = dispositivoCorrente.GetVariabile(mTotals(i))
                        v.Value = totals(i)
                        v.Status = StatoEnum.Connesso
                    Next
                End If

            Case A1700Commands.Total2
                Dim totals As List(Of Single) = getTotalFloatValues(value.ToString())
                If totals.Count = 0 Then
                    For i = 0 To 1
                        v = dispositivoCorrente.GetVariabile(mTotals(8 + i))
                        v.Status = StatoEnum.Errore
                    Next
                Else
                    For i = 0 To 1
                        v = dispositivoCorrente.GetVariabile(mTotals(8 + i))
                        v.Value = totals(i)
                        v.Status = StatoEnum.Connesso
                    Next
                End If

            Case Else
                Exit Sub
        End Select

        mA1700command = CType(mA1700command + 1, A1700Commands)
        Logger.WriteTrace(testoLog(dispositivoCorrente, " A1700 Command = " & mA1700command.ToString()), True)
    End Sub

    ''' <summary>
    ''' Each pair of hex digits becomes one byte and the bytes are read as ASCII, so "4142" gives
    ''' "AB"; an odd trailing digit is ignored.
    ''' </summary>
    Private Function getStringFromByteString(ByVal s As String) As String
        With s
            Dim bytes(.Length \ 2 - 1) As Byte
            For i As Integer = 0 To .Length \ 2 - 1
                bytes(i) = Convert.ToByte(.Substring(2 * i, 2), 16)
            Next
            Return System.Text.Encoding.ASCII.GetString(bytes)
        End With
    End Function

    ''' <summary>
    ''' A 14-character reply gives seconds, minutes and hours from decimal digit pairs. Day, month
    ''' and year are hex bytes masked (63, 31, 63), written back as two hex digits and parsed as
    ''' decimal, so a day byte 0x95 masks to 0x15, is written "15" and read as 15. Characters 10 and
    ''' 11 are not used, and any other length returns the text unchanged.
    ''' </summary>
    Private Function getDateTimeFromByteString(ByVal s As String) As Object
        If s.Length = 14 Then
            Dim secondValue As Integer = CInt(s.Substring(0, 2))
            Dim minuteValue As Integer = CInt(s.Substring(2, 2))
            Dim hourValue As Integer = CInt(s.Substring(4, 2))
            Dim dayValue As Integer = CInt((CInt("&H" & s.Substring(6, 2)) And 63).ToString("X2"))
            Dim monthValue As Integer = CInt((CInt("&H" & s.Substring(8, 2)) And 31).ToString("X2"))
            Return New Date(2000 + CInt((CInt("&H" & s.Substring(12, 2)) And 63).ToString("X2")), monthValue, dayValue, hourValue, minuteValue, secondValue)
        Else
            Return s
        End If
    End Function

    ''' <summary>
    ''' A 56-character reply holds four 14-character groups for phases A, B, C and total. A group
    ''' starting "00FF" gives NaN; otherwise the characters after the first two are parsed as
    ''' decimal and divided by 10000, and a group starting with "8" is negated. "00000000012345"
    ''' gives 12345 / 10000 = 1.2345. Any other length returns an empty list.
    ''' </summary>
    Private Function getFloatValues(ByVal s As String) As List(Of Single)
        Dim values As New List(Of Single)

        If s.Length = 56 Then
            For i As Integer = 0 To 3
                Dim part As String = s.Substring(14 * i, 14)
                If part.StartsWith("00FF") Then
                    values.Add(Single.NaN)
                Else
                    Dim number As Single
                    Single.TryParse(part.Substring(2), number)
                    number /= 10000
                    If part.StartsWith("8") Then
                        number = -number
                    End If
                    values.Add(number)
                End If
            Next
        Else
            Logger.WriteError(dispositivoCorrente.testoLog(" getFloatValues - bad number of chars"), True)
        End If

        Return values
    End Function

    ''' <summary>
    ''' 128 or 32 characters give eight or two 16-character groups. Each group has its byte pairs
    ''' reversed, is parsed as decimal and is divided by 1000: "3412000000000000" becomes
    ''' "0000000000001234", which gives 1.234. Other lengths return an empty list.
    ''' </summary>
    Private Function getTotalFloatValues(ByVal s As String) As List(Of Single)
        Dim values As New List(Of Single)

        If s.Length = 128 OrElse s.Length = 32 Then
            For i As Integer = 0 To s.Length \ 16 - 1
                Dim part As String = s.Substring(16 * i, 16)
                part = invertNumber(part)
                Dim number As Single
                Single.TryParse(part, number)
                number /= 1000
                values.Add(number)
            Next
        Else
            Logger.WriteError(dispositivoCorrente.testoLog(" getTotalFloatValues - bad number of chars"), True)
        End If

        Return values
    End Function

    ''' <summary>
    ''' Reverses the order of two-character pairs: "123456" gives "563412"; with an odd length the
    ''' last character is dropped.
    ''' </summary>
    Private Function invertNumber(ByVal s As String) As String
        Dim result As String = String.Empty
        Dim half As Integer = s.Length \ 2
        For i As Integer = 0 To half - 1
            result &= s.Substring(2 * (half - i - 1), 2)
        Next
        Return result
    End Function

#End Region

#Region "Enums"

    ''' <summary>
    ''' Order matters: the sequence advances by adding 1, so each quantity's Write, Check and Read
    ''' steps must stay consecutive, and NoCommand must stay last.
    ''' </summary>
    Private Enum A1700Commands As Integer
        SerialNumber = 0
        SchemeIdentifier = 1
        OutstationNumber = 2
        DateTime = 3
        CurrentWrite = 4
        CurrentCheck = 5
        CurrentRead = 6
        VoltageWrite = 7
        VoltageCheck = 8
        VoltageRead = 9
        ActivePowerWrite = 10
        ActivePowerCheck = 11
        ActivePowerRead = 12
        ReactivePowerWrite = 13
        ReactivePowerCheck = 14
        ReactivePowerRead = 15
        ApparentPowerWrite = 16
        ApparentPowerCheck = 17
        ApparentPowerRead = 18
        PowerFactorWrite = 19
        PowerFactorCheck = 20
        PowerFactorRead = 21
        FrequencyWrite = 22
        FrequencyCheck = 23
        FrequencyRead = 24
        PhaseAngleWrite = 25
        PhaseAngleCheck = 26
        PhaseAngleRead = 27
        PhaseRotationWrite = 28
        PhaseRotationCheck = 29
        PhaseRotationRead = 30
        Total1 = 31
        Total2 = 32
        NoCommand = 33
    End Enum

    ''' <summary>
    ''' Which callback set is bound to the channel; stopCommunication sends the COSEM release only
    ''' in DLMS mode.
    ''' </summary>
    Private Enum CommunicationType As Integer
        IEC = 0
        DLMS = 1
        Modem = 2
    End Enum

    ''' <summary>
    ''' Request awaiting confirmation, stored in mLastCommand.
    ''' </summary>
    Private Enum DlmsCommands As Integer
        None = 0
        ReadObjectList = 1
        ReadObjectListValue = 2
        ReadOleValue = 3
        ReadVariables = 4
        ReadSapAssignment = 5
        ReadGenericProfile = 6
        WriteVariables = 7
        Action = 8
        ReadLoadProfile = 9
    End Enum

#End Region

End Class
End Namespace
