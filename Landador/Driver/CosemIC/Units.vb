Namespace Driver.CosemIC
    ''' <summary>
    ''' Unit codes of the COSEM scaler_unit (IEC 62056-62 / DLMS UA 1000-1). The value is the code
    ''' sent by the meter, so do not renumber.
    ''' </summary>
    Public Enum Units As Byte
        ''' <summary>
        ''' This is the value ScalerUnit.Unit starts with until a unit is assigned.
        ''' </summary>
        NotDefined = 0
        Year = 1
        Month = 2
        Week = 3
        Day = 4
        Hour = 5
        Minute = 6
        Second = 7
        PhaseAngle = 8
        Temperature = 9
        LocalCurrency = 10
        Length = 11
        Speed = 12
        Volume = 13
        CorrectedVolume = 14
        VolumeFluxHour = 15
        CorrectedVolumeFluxHour = 16
        VolumeFluxDay = 17
        CorrectedVolumeFluxDay = 18
        VolumeLiter = 19
        MassKg = 20
        Force = 21
        Energy = 22
        PressurePascal = 23
        PressureBar = 24
        EnergyJoule = 25
        ThermalPower = 26
        ActivePower = 27
        ApparentPower = 28
        ReactivePower = 29
        ActiveEnergy = 30
        ApparentEnergy = 31
        ReactiveEnergy = 32
        Current = 33
        ElectricalCharge = 34
        Voltage = 35
        ElectricFieldStrength = 36
        Capacity = 37
        Resistance = 38
        Resistivity = 39
        MagneticFlux = 40
        Induction = 41
        MagneticFieldStrength = 42
        Inductivity = 43
        Frequency = 44
        ActiveEnergyMeterConstant = 45
        ReactiveEnergyMeterConstant = 46
        ApparentEnergyMeterConstant = 47
        VoltageSquaredHours = 48
        AmpereSquaredHours = 49
        MassFlux = 50
        Conductance = 51
        Kelvin = 52
        VoltageSquaredHoursMeterConstant = 53
        AmpereSquaredHoursMeterConstant = 54
        VolumeMeterConstant = 55
        Percentage = 56
        AmpereHour = 57
        ''' <summary>
        ''' Codes 58–59 and 68–69 have no member. A received byte in those gaps still converts to
        ''' Units, but it has no name, so ToString shows the bare number.
        ''' </summary>
        EnergyPerVolume = 60
        CalorificValue = 61
        MolePercent = 62
        MassDensity = 63
        DynamicViscosity = 64
        SpecificEnergy = 65
        Pressure = 66
        PressureAtmosphere = 67
        SignalStrengthDbm = 70
        SignalStrengthDbMicroVolt = 71
        Decibel = 72
        OtherUnit = 254
        ''' <summary>
        ''' Count and Unitless hold the same value, so they compare equal and ToString on 255 may
        ''' return either name. Test the number, not the name.
        ''' </summary>
        Count = 255
        ''' <summary>
        ''' Code 255 stands for "count" and "no unit" alike.
        ''' </summary>
        Unitless = 255
    End Enum
End Namespace
