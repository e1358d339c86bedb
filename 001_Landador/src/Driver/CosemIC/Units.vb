Namespace Driver.CosemIC

    ''' <summary>
    ''' Unit codes of scaler_unit (Blue Book, unit enumeration). The member name is shown as the
    ''' unit text. NotDefined (0) stands for a missing or unknown unit.
    ''' </summary>
    Public Enum Units As Byte
        ''' <summary>
        ''' The enum is backed by Byte, so each member maps one to one onto the single unit byte of
        ''' scaler_unit, and any byte from 0 to 255 can be cast straight to Units.
        ''' </summary>
        NotDefined = 0
        Year = 1
        Month = 2
        Week = 3
        Day = 4
        Hour = 5
        Minute = 6
        Second = 7
        PhaseAngleDegree = 8
        DegreeCelsius = 9
        Currency = 10
        Metre = 11
        MetrePerSecond = 12
        CubicMetre = 13
        CorrectedCubicMetre = 14
        CubicMetrePerHour = 15
        CorrectedCubicMetrePerHour = 16
        CubicMetrePerDay = 17
        CorrectedCubicMetrePerDay = 18
        Litre = 19
        Kilogram = 20
        Newton = 21
        NewtonMetre = 22
        Pascal = 23
        Bar = 24
        Joule = 25
        JoulePerHour = 26
        Watt = 27
        VoltAmpere = 28
        Var = 29
        WattHour = 30
        VoltAmpereHour = 31
        VarHour = 32
        Ampere = 33
        Coulomb = 34
        Volt = 35
        VoltPerMetre = 36
        Farad = 37
        Ohm = 38
        OhmSquareMetrePerMetre = 39
        Weber = 40
        Tesla = 41
        AmperePerMetre = 42
        Henry = 43
        Hertz = 44
        ActiveEnergyMeterConstant = 45
        ReactiveEnergyMeterConstant = 46
        ApparentEnergyMeterConstant = 47
        VoltSquaredHour = 48
        AmpereSquaredHour = 49
        KilogramPerSecond = 50
        Siemens = 51
        Kelvin = 52
        VoltSquaredHourMeterConstant = 53
        AmpereSquaredHourMeterConstant = 54
        VolumeMeterConstant = 55
        Percentage = 56
        AmpereHour = 57
        ''' <summary>
        ''' Codes 58 and 59 have no member. A byte of either value cast to Units has no name, and
        ''' its ToString gives the number instead of a unit text.
        ''' </summary>
        EnergyPerVolume = 60
        CalorificValue = 61
        MolePercent = 62
        MassDensity = 63
        DynamicViscosity = 64
        SpecificEnergy = 65
        ''' <summary>
        ''' Other and Count take the top two byte values, 254 and 255, so codes 66 to 253 have no
        ''' member; 255 is also the largest value the Byte base allows.
        ''' </summary>
        Other = 254
        Count = 255
    End Enum

End Namespace
