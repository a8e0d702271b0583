Imports Landador.Driver.CosemIC

Namespace Driver
''' <summary>
''' Holds one MeterConfig per meter type and is loaded and saved through UserSettingsBase;
''' RestoreFromString expects the JSON text form.
''' </summary>
Public Class MetersConfig
	Inherits Landador.Configurazione.UserSettingsBase

	Private mMeters As List(Of MeterConfig) = New List(Of MeterConfig)

	''' <summary>
	''' inizializza un config con nome di default
	''' </summary>
	Public Sub New()
		MyBase.New(False)
	End Sub

	''' <summary>
	''' inizializza un config specificando un file
	''' </summary>
	''' <param name="file"></param>
	Public Sub New(ByVal file As String)
		MyBase.New(file, False)
	End Sub

	''' <summary>
	''' Restituisce un oggetto MetersConfig inizializzato dal file specificato
	''' </summary>
	''' <param name="file">file specifico da deserializzare</param>
	''' <returns></returns>
	Public Overloads Shared Function Restore(ByVal file As String) As MetersConfig
		Return Configurazione.UserSettingsBase.Restore(Of MetersConfig)(file)
	End Function

	''' <summary>
	''' Restituisce un oggetto MetersConfig inizializzato dal file di configurazione applicativo
	''' </summary>
	''' <returns></returns>
	Public Overloads Shared Function Restore() As MetersConfig
		Return Configurazione.UserSettingsBase.Restore(Of MetersConfig)()
	End Function

	''' <summary>
	''' Restituisce un oggetto MetersConfig deserializzando la stringa specificata
	''' </summary>
	''' <param name="str">stringa json da deserializzare</param>
	''' <returns></returns>
	Public Overloads Shared Function RestoreFromString(ByVal str As String) As MetersConfig
		Return Configurazione.UserSettingsBase.RestoreFromString(Of MetersConfig)(str)
	End Function


	''' <summary>
	''' The live list is returned, so callers edit the stored configuration directly.
	''' </summary>
	Public ReadOnly Property Meters() As List(Of MeterConfig)
		Get
			Return Me.mMeters
		End Get
	End Property

	''' <summary>
	''' Returns the first config whose Tipo matches, or Nothing when the type has none; with
	''' duplicates the later entries are never found.
	''' </summary>
	Public Function GetMeterConfig(ByVal type As MeterType) As MeterConfig
		For Each config As MeterConfig In mMeters
			If config.Tipo = type Then Return config
		Next
		Return Nothing
	End Function

End Class
End Namespace
