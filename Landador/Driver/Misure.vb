Namespace Driver

	''' <summary>
	''' Lista delle possibili misure che possono essere ottenute dal contatore.
	''' </summary>
	Public Enum Misure
		''' <summary>
		''' Codice OBIS
		''' </summary>
		ObisCode = -100

		''' <summary>
		''' The negative members lie outside the measurement range. ActiveEnergyImp is 0 and each
		''' later member adds one, up to ReactiveEnergyQIIIQIV at 34, so Count is 35. That makes
		''' Count usable as an array length with indexes 0 to 34. Add new measurements just before
		''' Count. Inserting one earlier shifts every later value.
		''' </summary>
		StatusDesc = -2
		''' <summary>
		''' Status (0xff or invalid parameter and 0 otherwise)
		''' </summary>
		Status = -1
		''' <summary>Active Energy Import</summary>
		ActiveEnergyImp
		''' <summary>Active Energy Export</summary>
		ActiveEnergyExp
		''' <summary>Reactive Energy Import</summary>
		ReactiveEnergyImp
		''' <summary>Reactive Energy Export</summary>
		ReactiveEnergyExp
		''' <summary>Reactive Energy Inductive</summary>
		ReactiveEnergyInd
		''' <summary>Reactive Energy Capacitive</summary>
		ReactiveEnergyCap

		''' <summary>Reactive Energy Quadrant I</summary>
		ReactiveEnergyQI
		''' <summary>Reactive Energy Quadrant II</summary>
		ReactiveEnergyQII
		''' <summary>Reactive Energy Quadrant III</summary>
		ReactiveEnergyQIII
		''' <summary>Reactive Energy Quadrant IV</summary>
		ReactiveEnergyQIV

		''' <summary>Apparent Energy Import</summary>
		ApparentEnergyImp
		''' <summary>Apparent Energy Export</summary>
		ApparentEnergyExp
		''' <summary>Phase Voltage</summary>
		PhaseVoltage
		''' <summary>Fase to Fase Voltage</summary>
		LineToLineVoltage
		''' <summary>Current</summary>
		Current
		''' <summary>Active Power</summary>
		ActivePower
		''' <summary>Reactive Power</summary>
		ReactivePower
		''' <summary>Apparent Power</summary>
		ApparentPower
		''' <summary>Frequency</summary>
		Frequency
		''' <summary>Phase angle</summary>
		PhaseAngle
		''' <summary>Power Factor</summary>
		PowerFactor
		''' <summary>Total Harmonic Distortion Voltage</summary>
		THDVoltage
		''' <summary>Total Harmonic Distortion Current</summary>
		THDCurrent
		''' <summary>External Register 1</summary>
		ExternalRegister1
		''' <summary>External Register 2</summary>
		ExternalRegister2
		''' <summary>External Register 3</summary>
		ExternalRegister3
		''' <summary>External Register 4</summary>
		ExternalRegister4
		''' <summary>External Register 5</summary>
		ExternalRegister5
		''' <summary>External Register 6</summary>
		ExternalRegister6
		''' <summary>External Register 7</summary>
		ExternalRegister7
		''' <summary>External Register 8</summary>
		ExternalRegister8

		''' <summary>Fundamental Active Energy Import</summary>
		FundamentalActiveEnergyImp
		''' <summary>Fundamental Active Energy Export</summary>
		FundamentalActiveEnergyExp

		''' <summary>Reactive Energy Quadrant I+II</summary>
		ReactiveEnergyQIQII
		''' <summary>Reactive Energy Quadrant III+IV</summary>
		ReactiveEnergyQIIIQIV

		''' <summary>quantita' dei valori</summary>
		Count

	End Enum

End Namespace
