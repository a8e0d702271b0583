' Connection states, signal quality levels, connection kinds, and delegates that pass a variable
' with its quality, with or without a timestamp.
Namespace Driver
	Public Enum StatoEnum As UShort
		Disconnesso
		Connesso
		Errore
		Indefinito
		LastKnowValue
	End Enum

	Public Enum Quality As Short
		Bad = 0
		ConfigurationError = 4
		NotConnected = 8
		DeviceFailure = 12

		SensorFailure = 16

		LastKnownValue = 20
		CommFailure = 24
		OutOfService = 28

		Uncertain = 64

		Good = 192
	End Enum

	Public Enum TipiConnessione
		ConnComOnTcp
		''' <summary>
		''' ConnTCP aliases ConnComOnTcp at 0; ConnCOM jumps to 2, so WrapperTCP is 3 and
		''' ConserethTCP is 4.
		''' </summary>
		ConnTCP = ConnComOnTcp
		ConnCOM = 2
		WrapperTCP
		ConserethTCP
	End Enum

	Public Delegate Sub TagDelegate(ByVal item As IVariable, ByVal quality As Quality)
	Public Delegate Sub TagWithTimestampDelegate(ByVal item As IVariable, ByVal quality As Quality, ByVal timestamp As Date)
End Namespace
