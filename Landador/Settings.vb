Imports System.Reflection
Imports System.Configuration
Imports Landador.McLog
Imports Landador.Driver
Imports Landador.ModbusUI
Imports Landador.Mapping
Imports Landador.Database
Imports Landador.Utility

<System.Reflection.Obfuscation(Exclude:=True)>
Public Class Settings
	Inherits Landador.Configurazione.UserSettingsBase
	''' <summary>
	''' Avvia il processo in modalita' invisibile
	''' </summary>
	Private mAvviaRidotto As Boolean
	''' <summary>
	''' Impostazioni del log
	''' </summary>
	Private mSettingsLog As ImpostazioniLog
	''' <summary>
	''' Impostazioni della finestra
	''' </summary>
	Private mSettingsFinestra As ImpostazioniFinestra
	''' <summary>
	''' Lista dei file recenti aperti
	''' </summary>
	Private mFileRecenti As List(Of String) = New List(Of String)
	''' <summary>
	''' Alla partenza avvia la lettura
	''' </summary>
	Private mAvviato As Boolean
	''' <summary>
	''' Lavora in simulazione
	''' </summary>
	Private mSimulation As Boolean
	''' <summary>
	''' Carica l'ultima configurazione
	''' </summary>
	Private mCaricaUltimaConf As Boolean
	''' <summary>
	''' Si chiude quando il client si scollega
	''' </summary>
	Private mExitWithNoClient As Boolean
	''' <summary>
	''' Language
	''' </summary>
	Private mLanguage As Languages = Languages.English
	''' <summary>
	''' TopMost
	''' </summary>
	Private mTopMost As Boolean = False

	''' <summary>
	''' These lists are read-only fields, so the instance never changes. Update them by clearing
	''' and refilling, not by replacing them.
	''' </summary>
	Private ReadOnly mObjectListColumnsWidths As New List(Of Integer)
	Private ReadOnly mGenericProfileColumnsWidths As New List(Of Integer)


	''' <summary>
	''' Impostazioni del log
	''' </summary>
	Public Property SettingsLog() As ImpostazioniLog
		Get
			Return mSettingsLog
		End Get
		Set(ByVal value As ImpostazioniLog)
			mSettingsLog = value
		End Set
	End Property

	''' <summary>
	''' Impostazioni della finestra
	''' </summary>
	Public Property SettingsFinestra() As ImpostazioniFinestra
		Get
			Return mSettingsFinestra
		End Get
		Set(ByVal value As ImpostazioniFinestra)
			mSettingsFinestra = value
		End Set
	End Property

	''' <summary>
	''' Lista dei file aperti di recente
	''' </summary>
	Public Property FileRecenti() As List(Of String)
		Get
			Return mFileRecenti
		End Get
		Set(ByVal value As List(Of String))
			mFileRecenti = value
		End Set
	End Property

	''' <summary>
	''' Alla partenza avvia la lettura
	''' </summary>
	Public Property Avviato() As Boolean
		Get
			Return mAvviato
		End Get
		Set(ByVal value As Boolean)
			mAvviato = value
		End Set
	End Property

	''' <summary>
	''' Gestirsi in modalita' simulazione senza collegare nessun strumento
	''' </summary>
	Public Property Simulation() As Boolean
		Get
			Return mSimulation
		End Get
		Set(ByVal value As Boolean)
			mSimulation = value
		End Set
	End Property

	''' <summary>
	''' Carica l'ultima configurazione
	''' </summary>
	Public Property CaricaUltimaConf() As Boolean
		Get
			Return mCaricaUltimaConf
		End Get
		Set(ByVal value As Boolean)
			mCaricaUltimaConf = value
		End Set
	End Property

	''' <summary>
	''' Si chiude quando il client si scollega
	''' </summary>
	Public Property ExitWithNoClient() As Boolean
		Get
			Return mExitWithNoClient
		End Get
		Set(ByVal value As Boolean)
			mExitWithNoClient = value
		End Set
	End Property

	''' <summary>
	''' Avvia il processo in modalita' invisibile
	''' </summary>
	Public Property AvviaRidotto() As Boolean
		Get
			Return mAvviaRidotto
		End Get
		Set(ByVal value As Boolean)
			' CaricaUltimaConf is read at the moment of assignment. If it is still False, the
			' stored value is False whatever is passed, and setting CaricaUltimaConf to True
			' later does not restore it. For example, AvviaRidotto = True followed by
			' CaricaUltimaConf = True leaves AvviaRidotto False, so set CaricaUltimaConf
			' first.
			mAvviaRidotto = value AndAlso CaricaUltimaConf
		End Set
	End Property

	''' <summary>
	''' Language
	''' </summary>
	Public Property Language() As Languages
		Get
			Return mLanguage
		End Get
		Set(ByVal value As Languages)
			mLanguage = value
		End Set
	End Property

	''' <summary>
	''' TopMost
	''' </summary>
	Public Property TopMost() As Boolean
		Get
			Return mTopMost
		End Get
		Set(ByVal value As Boolean)
			mTopMost = value
		End Set
	End Property

	''' <summary>
	''' This field is created with the object, so it is not Nothing on a fresh instance. The
	''' setter still accepts Nothing.
	''' </summary>
	Private mDateTimeFormat As New DateTimeFormats

	Public Property DateTimeFormat As DateTimeFormats
		Get
			Return mDateTimeFormat
		End Get
		Set(value As DateTimeFormats)
			mDateTimeFormat = value
		End Set
	End Property


	''' <summary>
	''' Object Properties DataGridView Column Width
	''' </summary>
	''' <value>
	''' Object Properties DataGridView Column Width
	''' </value>
	''' <returns>
	''' Object Properties DataGridView Column Width
	''' </returns>
	Public ReadOnly Property ObjectListColumnsWidths As List(Of Integer)
		Get
			Return mObjectListColumnsWidths
		End Get
	End Property

	''' <summary>
	''' Generic Profile DataGridView Column Width
	''' </summary>
	''' <value>
	''' Generic Profile DataGridView Column Width
	''' </value>
	''' <returns>
	''' Generic Profile DataGridView Column Width
	''' </returns>
	Public ReadOnly Property GenericProfileColumnsWidths As List(Of Integer)
		Get
			Return mGenericProfileColumnsWidths
		End Get
	End Property

	''' <summary>
	''' Refreshes the options.
	''' </summary>
	Public Shared Shadows Function Restore(ByVal file As String) As Settings
		' Shadows hides the base Restore, so calls through Settings return the typed Settings.
		Return Configurazione.UserSettingsBase.Restore(Of Settings)(file)
	End Function

	''' <summary>
	''' Refreshes the options.
	''' </summary>
	Public Shared Shadows Function Restore() As Settings
		Return Configurazione.UserSettingsBase.Restore(Of Settings)()
	End Function

	''' <summary>
	''' Never returns Nothing. A missing file gives defaults. Any exception from Restore is
	''' discarded and also gives defaults, so callers cannot tell a missing file from a failed
	''' load.
	''' </summary>
	Public Shared Function RestoreOrEmpty(ByVal file As String) As Settings
		If IO.File.Exists(file) Then
			Try
				Return Configurazione.UserSettingsBase.Restore(Of Settings)(file)
			Catch ex As Exception
				' The instance returned here has the same Nothing members as any new Settings.
				Return New Settings
			End Try
		Else
			Return New Settings
		End If
	End Function

	Public Sub New()
		MyBase.New()
	End Sub

	Public Sub New(ByVal file As String)
		MyBase.New(file)
	End Sub

	''' <summary>
	''' SettingsLog, SettingsFinestra and these settings fields have no initializer, so they are
	''' Nothing on a new Settings, including one from RestoreOrEmpty. Check them before use.
	''' </summary>
	Private mSettingsFinestraMBSlave As ImpostazioniFinestraMBSlave
	''' <summary>
	''' Backs the property named MappingSetting, which therefore holds the Modbus slave mapping.
	''' The database mapping lives in mDatabaseMappingSetting.
	''' </summary>
	Private mMBSlaveMappingSetting As MappingSetting

	Public Property SettingsFinestraMBSlave() As ImpostazioniFinestraMBSlave
		Get
			Return mSettingsFinestraMBSlave
		End Get
		Set(ByVal value As ImpostazioniFinestraMBSlave)
			mSettingsFinestraMBSlave = value
		End Set
	End Property

	''' <summary>
	''' Mapping Setting
	''' </summary>
	''' <value>
	''' Mapping Setting
	''' </value>
	''' <returns>
	''' Mapping Setting
	''' </returns>
	Public Property MappingSetting As MappingSetting
		Get
			Return mMBSlaveMappingSetting
		End Get
		Set(value As MappingSetting)
			mMBSlaveMappingSetting = value
		End Set
	End Property

	Private mSettingsFinestraDatabase As ImpostazioniFinestraDatabase
	Private mDatabaseMappingSetting As MappingSetting

	Public Property SettingsFinestraDatabase() As ImpostazioniFinestraDatabase
		Get
			Return mSettingsFinestraDatabase
		End Get
		Set(ByVal value As ImpostazioniFinestraDatabase)
			mSettingsFinestraDatabase = value
		End Set
	End Property

	''' <summary>
	''' Mapping Setting per il database
	''' </summary>
	''' <value>
	''' Mapping Setting per il database
	''' </value>
	''' <returns>
	''' Mapping Setting per il database
	''' </returns>
	Public Property DatabaseMappingSetting As MappingSetting
		Get
			Return mDatabaseMappingSetting
		End Get
		Set(value As MappingSetting)
			mDatabaseMappingSetting = value
		End Set
	End Property

End Class

''' <summary>
''' On a new instance Left, Top, Width, Height and PosSplitter are 0 and WindowState is Normal.
''' A zero size should be treated as not saved before it is applied to a form.
''' </summary>
Public Class ImpostazioniFinestra
	''' <summary>
	''' Left
	''' </summary>
	Private mLeft As Integer
	''' <summary>
	''' Top
	''' </summary>
	Private mTop As Integer
	Private mWidth As Integer
	Private mHeight As Integer
	Private mWindowState As System.Windows.Forms.FormWindowState = Windows.Forms.FormWindowState.Normal
	Private mPosSplitter As Integer
	''' <summary>
	''' These lists are read-only fields. Fill them in place, because a serializer or caller
	''' cannot replace the list instance.
	''' </summary>
	Private ReadOnly mLogColumnsWidths As New List(Of Integer)
	Private ReadOnly mVarColumnsWidths As New List(Of Integer)
	Private ReadOnly mConnColumnsWidths As New List(Of Integer)
	Private ReadOnly mDispColumnsWidths As New List(Of Integer)

	Public Property Left() As Integer
		Get
			Return mLeft
		End Get
		Set(ByVal value As Integer)
			mLeft = value
		End Set
	End Property

	Public Property Top() As Integer
		Get
			Return mTop
		End Get
		Set(ByVal value As Integer)
			mTop = value
		End Set
	End Property

	Public Property Width() As Integer
		Get
			Return mWidth
		End Get
		Set(ByVal value As Integer)
			mWidth = value
		End Set
	End Property

	Public Property Height() As Integer
		Get
			Return mHeight
		End Get
		Set(ByVal value As Integer)
			mHeight = value
		End Set
	End Property

	Public Property WindowState() As System.Windows.Forms.FormWindowState
		Get
			Return mWindowState
		End Get
		Set(ByVal value As System.Windows.Forms.FormWindowState)
			mWindowState = value
		End Set
	End Property

	Public Property PosSplitter() As Integer
		Get
			Return mPosSplitter
		End Get
		Set(ByVal value As Integer)
			mPosSplitter = value
		End Set
	End Property

	''' <summary>
	''' Larghezza delle colonne
	''' </summary>
	Public ReadOnly Property LogColumnsWidths() As List(Of Integer)
		Get
			Return mLogColumnsWidths
		End Get
	End Property

	''' <summary>
	''' Larghezza delle colonne
	''' </summary>
	Public ReadOnly Property VarColumnsWidths() As List(Of Integer)
		Get
			Return mVarColumnsWidths
		End Get
	End Property

	''' <summary>
	''' Larghezza delle colonne
	''' </summary>
	Public ReadOnly Property ConnColumnsWidths() As List(Of Integer)
		Get
			Return mConnColumnsWidths
		End Get
	End Property

	''' <summary>
	''' Larghezza delle colonne
	''' </summary>
	Public ReadOnly Property DispColumnsWidths() As List(Of Integer)
		Get
			Return mDispColumnsWidths
		End Get
	End Property

End Class
