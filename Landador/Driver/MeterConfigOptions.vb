Imports Landador.Driver.CosemIC

Namespace Driver
''' <summary>
''' Plain option flags for one meter type. A new instance has every flag False and NumeroProfili 0,
''' so all reads and clock sync are off until set.
''' </summary>
Public Class MeterConfigOptions

	Private mNumeroProfili As Integer
	Private mIsDataPeriodical As Boolean
	Private mReadEnergyRegisters As Boolean
	Private mReadExternalRegisters As Boolean
	Private mReadHistoricalData As Boolean
	Private mReadLoggerPeriodical As Boolean
	Private mReadLoggerCounter As Boolean
	Private mSincroAbilitato As Boolean
	Private mIsIecR5W5 As Boolean
	Private mIsIecWriteWithPassword As Boolean

	''' <summary>
	''' indica quanti load profile sono presenti (massimo 2)
	''' </summary>
	Public Property NumeroProfili() As Integer
		Get
			Return mNumeroProfili
		End Get
		Set(ByVal value As Integer)
			mNumeroProfili = value
		End Set
	End Property
	''' <summary>
	''' indica se il data recording è su periodo (true) o ad ogni cambio
	''' </summary>
	Public Property IsDataPeriodical() As Boolean
		Get
			Return mIsDataPeriodical
		End Get
		Set(ByVal value As Boolean)
			mIsDataPeriodical = value
		End Set
	End Property
	''' <summary>
	''' indica se leggere i registri energia
	''' </summary>
	Public Property ReadEnergyRegisters() As Boolean
		Get
			Return mReadEnergyRegisters
		End Get
		Set(ByVal value As Boolean)
			mReadEnergyRegisters = value
		End Set
	End Property
	''' <summary>
	''' indica se leggere i registri from external apparatus
	''' </summary>
	Public Property ReadExternalRegisters() As Boolean
		Get
			Return mReadExternalRegisters
		End Get
		Set(ByVal value As Boolean)
			mReadExternalRegisters = value
		End Set
	End Property
	''' <summary>
	''' indica se leggere lo storico dati sul load profile periodico
	''' </summary>
	Public Property ReadHistoricalData() As Boolean
		Get
			Return mReadHistoricalData
		End Get
		Set(ByVal value As Boolean)
			mReadHistoricalData = value
		End Set
	End Property
	''' <summary>
	''' indica se leggere il logger periodico tramite registro compact
	''' </summary>
	Public Property ReadLoggerPeriodical() As Boolean
		Get
			Return mReadLoggerPeriodical
		End Get
		Set(ByVal value As Boolean)
			mReadLoggerPeriodical = value
		End Set
	End Property
	''' <summary>
	''' indica se leggere il logger counter tramite compact data
	''' </summary>
	Public Property ReadLoggerCounter() As Boolean
		Get
			Return mReadLoggerCounter
		End Get
		Set(ByVal value As Boolean)
			mReadLoggerCounter = value
		End Set
	End Property
	''' <summary>
	''' indica se è abilitata la sincronizzazione dell'orologio
	''' </summary>
	Public Property SincroAbilitato() As Boolean
		Get
			Return mSincroAbilitato
		End Get
		Set(ByVal value As Boolean)
			mSincroAbilitato = value
		End Set
	End Property
	''' <summary>
	''' in IEC101, indica se la directory va agganciata rileggendo tutta, per i misuratori (tipo E650) dove la list restituita con R5/W5 non contiene longname per l'agganciamento
	''' </summary>
	Public Property IsIecR5W5() As Boolean
		Get
			Return mIsIecR5W5
		End Get
		Set(ByVal value As Boolean)
			mIsIecR5W5 = value
		End Set
	End Property
	''' <summary>
	''' in IEC101, indica se la lettura completa va fatta con w5 (scrivendo le proprietà da leggere)
	''' E660 e E350 richiedono la lettura a blocchi prima per leggere e parsare poi raggrupparpare in un vettore
	''' </summary>
	Public Property IsIecWriteWithPassword() As Boolean
		Get
			Return mIsIecWriteWithPassword
		End Get
		Set(ByVal value As Boolean)
			mIsIecWriteWithPassword = value
		End Set
	End Property

End Class
End Namespace
