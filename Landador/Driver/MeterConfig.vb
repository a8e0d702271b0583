Imports Landador.Driver.CosemIC

Namespace Driver
''' <summary>
''' Settings for one meter type: the profiles and variables to read and the measures to show.
''' ToString gives only the type, so configs of the same type print alike.
''' </summary>
Public Class MeterConfig

	Private mTipo As MeterType
	Private mOptions As MeterConfigOptions
	''' <summary>
	''' These profile and variable fields stay Nothing until assigned, so readers must check them
	''' before use.
	''' </summary>
	Private mLoadProfile1 As ProfGeneric
	Private mLoadProfile2 As ProfGeneric
	Private mBillingData As ProfGeneric
	Private mManufacturingNumber As Variabile
	Private mLoadProfile2_CapturePeriod As Variabile

	''' <summary>
	''' Indica il tipo di meter di questa config
	''' </summary>
	Public Property Tipo As MeterType
		Get
			Return mTipo
		End Get
		Set(ByVal value As MeterType)
			mTipo = value
		End Set
	End Property
	''' <summary>
	''' Indica le opzioni del meter
	''' </summary>
	Public Property Options As MeterConfigOptions
		Get
			Return mOptions
		End Get
		Set(ByVal value As MeterConfigOptions)
			mOptions = value
		End Set
	End Property

	''' <summary>
	''' lista di oggetti da aggiungere come registri energia
	''' </summary>
	Private mRegistriEnergia As List(Of Variabile) = New List(Of Variabile)
	''' <summary>
	''' The lists below are created with the object and have no setter, so they are never Nothing
	''' and are always changed in place.
	''' </summary>
	Public ReadOnly Property RegistriEnergia() As List(Of Variabile)
		Get
			Return mRegistriEnergia
		End Get
	End Property

	''' <summary>
	''' lista degli oggetti dell'object list
	''' </summary>
	Private mObjectList As List(Of ObjectListElement) = New List(Of ObjectListElement)
	Public ReadOnly Property ObjectList() As List(Of ObjectListElement)
		Get
			Return mObjectList
		End Get
	End Property

	''' <summary>
	''' Load Profile 1 per la lettura dello storico valori da log periodico storico
	''' </summary>
	Public Property LoadProfile1() As ProfGeneric
		Get
			Return mLoadProfile1
		End Get
		Set(ByVal value As ProfGeneric)
			mLoadProfile1 = value
		End Set
	End Property

	''' <summary>
	''' Load Profile 2 per la lettura dei registri energia
	''' </summary>
	Public Property LoadProfile2() As ProfGeneric
		Get
			Return mLoadProfile2
		End Get
		Set(ByVal value As ProfGeneric)
			mLoadProfile2 = value
		End Set
	End Property

	''' <summary>
	''' Variabile per la lettura del manufacturing number
	''' </summary>
	Public Property ManufacturingNumber() As Variabile
		Get
			Return mManufacturingNumber
		End Get
		Set(ByVal value As Variabile)
			mManufacturingNumber = value
		End Set
	End Property

	''' <summary>
	''' variabile capture period (in secondi)
	''' </summary>
	Public Property LoadProfile2_CapturePeriod() As Variabile
		Get
			' Per its description this variable holds the capture period in seconds.
			Return mLoadProfile2_CapturePeriod
		End Get
		Set(ByVal value As Variabile)
			mLoadProfile2_CapturePeriod = value
		End Set
	End Property

	''' <summary>
	''' Information profile per leggere la billing data
	''' </summary>
	Public Property BillingData() As ProfGeneric
		Get
			Return mBillingData
		End Get
		Set(ByVal value As ProfGeneric)
			mBillingData = value
		End Set
	End Property

	''' <summary>
	''' lista delle MISURE RegistriEnergia da aggiungere all'ui
	''' </summary>
	Private mMisureRegistriEnergia As List(Of Misure) = New List(Of Misure)
	Public ReadOnly Property MisureRegistriEnergia() As List(Of Misure)
		Get
			Return mMisureRegistriEnergia
		End Get
	End Property

	''' <summary>
	''' lista delle MISURE ValoriStorici da aggiungere all'ui
	''' </summary>
	Private mMisureValoriStorici As List(Of Misure) = New List(Of Misure)
	Public ReadOnly Property MisureValoriStorici() As List(Of Misure)
		Get
			Return mMisureValoriStorici
		End Get
	End Property

	''' <summary>
	''' ordine delle MISURE per la LoadProfile 1 se presente
	''' </summary>
	Private mOrdineLoadProfile1 As List(Of Integer) = New List(Of Integer)
	''' <summary>
	''' Integers giving the order of the measures for LoadProfile1; only meaningful when that
	''' profile is set.
	''' </summary>
	Public ReadOnly Property OrdineLoadProfile1() As List(Of Integer)
		Get
			Return mOrdineLoadProfile1
		End Get
	End Property

	Public Overrides Function ToString() As String
		Return Tipo.ToString()
	End Function

End Class
End Namespace
