' Extends the OPC-level application with metering features. It counts active devices, builds the
' OBIS and meter configurations on first use, keeps flags for protocol decoding display, and runs
' a one-minute scheduler that marks devices for profile download. startApplication enables the
' scheduler after the base start, and stopApplication disables it before the base stop.
' GetDataType maps .NET values to protocol data types.
Option Explicit On
Option Strict On
Option Infer Off

Imports Landador.Configurazione
Imports Landador.Controlli
Imports Landador.Database
Imports Landador.Driver
Imports Landador.McLog
Imports Landador.Parser
Imports Landador.Utility

Friend Class LandadorApplication
	Inherits LandadorApplicationOpc

	Private mConfigObis As ConfigObis
	Private mMetersConfig As MetersConfig
	''' <summary>
	''' The evaluator resolves every variable name through getVariable, which returns 0.0 whatever
	''' the name.
	''' </summary>
	Private ReadOnly mEvaluator As New Evaluator(AddressOf getVariable)

	Private Function getVariable(ByVal name As String) As Object
		Return 0.0
	End Function

	Public Overrides Function PuntiApp() As Integer
		Dim punti As Integer
		' A device is counted whenever it is active, even if its connection is not. For example,
		' two connections with 3 and 1 active devices give 4.
		For Each c As Connessione In Progetto.Connessioni
			For Each d As Dispositivo In c.Dispositivi
				If d.Attivo Then
					punti += 1
				End If
			Next
		Next
		Return punti
	End Function

	Public ReadOnly Property Evaluator() As Evaluator
		Get
			Return mEvaluator
		End Get
	End Property

	Public ReadOnly Property ConfigObis() As ConfigObis
		Get
			' Created on first read and reused afterwards.
			If mConfigObis Is Nothing Then mConfigObis = New ConfigObis()
			Return mConfigObis
		End Get
	End Property

	Public ReadOnly Property MetersConfig() As MetersConfig
		Get
			If mMetersConfig Is Nothing Then
				' The meter configuration is restored once from a resource string. The capture
				' objects are linked within the same first access, so no caller ever sees an
				' unlinked configuration.
				mMetersConfig = Landador.Driver.MetersConfig.RestoreFromString(Landador.Config.Res.MetersConfig)
				setObjectListElement()
			End If
			Return mMetersConfig
		End Get
	End Property

	''' <summary>
	''' Each of LoadProfile1, LoadProfile2 and BillingData that is present has its capture objects
	''' matched by LogicalName against the meter's ObjectList. The link is cleared first, so a
	''' capture object with no match ends up Nothing. The inner loop does not stop at the first
	''' match, so when names repeat, the last matching element is the one cloned.
	''' </summary>
	Private Sub setObjectListElement()
		For Each f As MeterConfig In mMetersConfig.Meters
			If f.LoadProfile1 IsNot Nothing Then
				For Each co As Cosem.CaptureObject In f.LoadProfile1.CaptureObjects
					co.ObjectListElement = Nothing
					For Each o As CosemIC.ObjectListElement In f.ObjectList
						If o.LogicalName = co.LogicalName Then
							co.ObjectListElement = o.Clone
						End If
					Next
				Next
			End If
			If f.LoadProfile2 IsNot Nothing Then
				For Each co As Cosem.CaptureObject In f.LoadProfile2.CaptureObjects
					co.ObjectListElement = Nothing
					For Each o As CosemIC.ObjectListElement In f.ObjectList
						If o.LogicalName = co.LogicalName Then
							co.ObjectListElement = o.Clone
						End If
					Next
				Next
			End If
			If f.BillingData IsNot Nothing Then
				For Each co As Cosem.CaptureObject In f.BillingData.CaptureObjects
					co.ObjectListElement = Nothing
					For Each o As CosemIC.ObjectListElement In f.ObjectList
						If o.LogicalName = co.LogicalName Then
							co.ObjectListElement = o.Clone
						End If
					Next
				Next
			End If
		Next
	End Sub

	Public Sub SaveProject()
		' A project still at NO_NAME is not saved, and Modificato is left as it was. The flag is
		' cleared only after Save returns, so it stays set if Save throws.
		If mProgetto.File <> NO_NAME Then
			mProgetto.Save()
			Modificato = False
		End If
	End Sub

	Private mDecodeProtocolApplication As Boolean = False
	Private mDecodeProtocolCosem As Boolean = False
	Private mDecodeProtocolHdlc As Boolean = False
	Private mShowCommand As Boolean = False

	Public Property DecodeProtocolApplication() As Boolean
		Get
			Return mDecodeProtocolApplication
		End Get
		Set(ByVal value As Boolean)
			mDecodeProtocolApplication = value
		End Set
	End Property

	Public Property DecodeProtocolCosem() As Boolean
		Get
			Return mDecodeProtocolCosem
		End Get
		Set(ByVal value As Boolean)
			mDecodeProtocolCosem = value
		End Set
	End Property

	Public Property DecodeProtocolHdlc() As Boolean
		Get
			Return mDecodeProtocolHdlc
		End Get
		Set(ByVal value As Boolean)
			mDecodeProtocolHdlc = value
		End Set
	End Property

	Public Property ShowCommand() As Boolean
		Get
			Return mShowCommand
		End Get
		Set(ByVal value As Boolean)
			mShowCommand = value
		End Set
	End Property

	''' <summary>
	''' Elapsed fires roughly once a minute while SchedulerEnabled is true, and
	''' mTimerScheduler_Elapsed handles it.
	''' </summary>
	Private WithEvents mTimerScheduler As New SyncTimer With {.Interval = SyncTimer.Intervals.Minute1}

	Private mTestDebug As Boolean = False
	Public Property TestDebug() As Boolean
		Get
			Return mTestDebug
		End Get
		Set(ByVal value As Boolean)
			mTestDebug = value
		End Set
	End Property

	Public Function LicenzaGenericProfileOK() As Boolean
		Return License.Option1LicenseIsOK()
	End Function

	Public Property SchedulerEnabled() As Boolean
		Get
			Return mTimerScheduler.Enabled
		End Get
		Set(ByVal value As Boolean)
			mTimerScheduler.Enabled = value
		End Set
	End Property

	''' <summary>
	''' For each schedule matching the signal time, every device is set to download only if both the
	''' device and its connection are active. Inactive devices are set back to False. When no
	''' schedule matches, the flags are left untouched.
	''' </summary>
	Private Sub mTimerScheduler_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles mTimerScheduler.Elapsed
		If mProgetto Is Nothing Then Return
		For Each s As Schedule In mProgetto.Schedules
			If s.IsTimeScheduled(e.SignalTime) Then
				For Each c As Connessione In mProgetto.Connessioni
					For Each d As Dispositivo In c.Dispositivi
						d.IsProfileToDownload = c.Attivo AndAlso d.Attivo
					Next
				Next
			End If
		Next
	End Sub

	Protected Overrides Sub startApplication()
		Logger.MaxControlItem = 20000
		MyBase.startApplication()
		SchedulerEnabled = True
	End Sub

	Protected Overrides Sub stopApplication()
		SchedulerEnabled = False
		MyBase.stopApplication()
	End Sub

	Friend Overrides Sub Init(ByVal isSoftwareLicense As Boolean, ByVal isHardwareLicense As Boolean)
		MyBase.Init(isSoftwareLicense, isHardwareLicense)
		Logger.MaxControlItem = 20000
		Database.modMain.LandadorApplication = New DatabaseApplication(Me)
		ModbusUI.ModbusUIConfig.UpdateLanguage()
	End Sub

	Protected Overrides Sub setLanguage()
		MyBase.setLanguage()
		Database.modMain.UpdateLanguage()
		ModbusUI.ModbusUIConfig.UpdateLanguage()
	End Sub

	Friend Sub InitService(ByVal isSoftwareLicense As Boolean, ByVal isHardwareLicense As Boolean)
		' Unlike Init, this sets the database link before the base initialisation runs.
		Database.modMain.LandadorApplication = New DatabaseApplication(Me)
		MyBase.InitService(isSoftwareLicense, isHardwareLicense)
	End Sub

	''' <summary>
	''' An enum is mapped through its underlying type, so an enum declared As Byte gives
	''' TypeUnsigned8. Types are compared by full name. Any unlisted type, such as Decimal or Char,
	''' gives TypeInteger32. A Nothing argument throws at GetType.
	''' </summary>
	Public Overrides Function GetDataType(ByVal obj As Object) As ProtocolDataType
		Dim t As Type = obj.GetType
		If t.IsEnum Then
			t = t.GetEnumUnderlyingType()
		End If
		Select Case t.FullName
			Case GetType(Boolean).FullName
				Return ProtocolDataType.TypeBoolean
			Case GetType(SByte).FullName
				Return ProtocolDataType.TypeInteger8
			Case GetType(Short).FullName
				Return ProtocolDataType.TypeInteger16
			Case GetType(Integer).FullName
				Return ProtocolDataType.TypeInteger32
			Case GetType(Long).FullName
				Return ProtocolDataType.TypeInteger64
			Case GetType(Byte).FullName
				Return ProtocolDataType.TypeUnsigned8
			Case GetType(UShort).FullName
				Return ProtocolDataType.TypeUnsigned16
			Case GetType(UInteger).FullName
				Return ProtocolDataType.TypeUnsigned32
			Case GetType(ULong).FullName
				Return ProtocolDataType.TypeUnsigned64
			Case GetType(Single).FullName
				Return ProtocolDataType.TypeFloat32
			Case GetType(Double).FullName
				Return ProtocolDataType.TypeFloat64
			Case GetType(String).FullName
				Return ProtocolDataType.VisibleString
			Case GetType(Date).FullName
				Return ProtocolDataType.TypeDateTime
			Case Else
				Return ProtocolDataType.TypeInteger32
		End Select
	End Function

	Public ReadOnly Property DateTimeFormat() As DateTimeFormats
		Get
			' Read from the current project's options on each access, so a project must be loaded.
			Return mProgetto.OpzioniProgetto.DateTimeFormat
		End Get
	End Property

End Class
