''' <summary>
''' Unit preferences and conversions between the user's units and the engine's (psia, deg. R,
''' lbm/ft3, ft3/lbm, Btu/lbm, Btu/lbm-R, lbm/sec-ft, Btu/hr-ft-R, ft/sec, centistokes, dynes/cm,
''' 1/deg. R). An empty unit is the engine's unit.
''' </summary>
Public Module UnitConversion

    ''' <summary>
    ''' The units of each unitCategory the properties use, the default first; the Unit Preferences
    ''' dialog offers the same strings.
    ''' </summary>
    Friend ReadOnly UnitLists()() As String = {
        New String() {"psia", "psig", "bar", "bar(g)", "kPa", "kPa(g)", "MPa", "atm"},
        New String() {"lbm/ft3", "kg/m3", "g/cm3"},
        New String() {"ft3/lbm", "m3/kg"},
        New String() {"Btu/lbm", "kJ/kg"},
        New String() {"Btu/lbm-R", "kJ/kg-K"},
        New String() {"lbm/sec-ft", "cP", "Pa-s"},
        New String() {"Btu/hr-ft-R", "W/m-K"},
        New String() {"deg. F", "deg. R", "deg. C", "K"},
        New String() {"ft/sec", "m/sec"},
        New String() {"centistokes", "ft2/sec", "m2/sec"},
        New String() {"dynes/cm", "N/m"},
        New String() {"1/deg. R", "1/K"}}

    Friend ReadOnly UnitCategoryNames() As String = {"Pressure", "Density", "Specific Volume", "Enthalpy",
        "Entropy and Specific Heat", "Viscosity", "Thermal Conductivity", "Temperature", "Velocity",
        "Kinematic Viscosity", "Surface Tension", "Volume Expansivity"}

    ''' <summary>
    ''' How many of each unit make one engine unit (gauge pressures before the offset).
    ''' </summary>
    Private ReadOnly Factors As New Dictionary(Of String, Double) From {
        {"bar", 0.068947573}, {"bar(g)", 0.068947573}, {"kPa", 6.8947573}, {"kPa(g)", 6.8947573},
        {"MPa", 0.0068947573}, {"atm", 0.068045964}, {"kg/m3", 16.018463}, {"g/cm3", 0.016018463},
        {"m3/kg", 0.062427961}, {"kJ/kg", 2.326}, {"kJ/kg-K", 4.1868}, {"cP", 1488.1639},
        {"Pa-s", 1.4881639}, {"W/m-K", 1.7307347}, {"m/sec", 0.3048}, {"ft2/sec", 0.000010763910},
        {"m2/sec", 0.000001}, {"N/m", 0.001}}

    Private Function Factor(ByVal Units As String) As Double
        Dim Value As Double
        If Units IsNot Nothing AndAlso Factors.TryGetValue(Units, Value) Then Return Value
        Return 1
    End Function

    Friend Sub LoadUnitPrefDefaults()
        ParameterData = New CParameterData With {.UnitSystem = 1, .AtmosphericPressure = 14.696,
                                                 .AtmosphericPressureUnits = "psia", .PAtmPSIA = 14.696}
        ParameterData.PreferredUnits = Array.ConvertAll(UnitLists, Function(List) List(0))
    End Sub

    Friend Function IsGauge(ByVal Units As String) As Boolean
        Return Units = "psig" OrElse (Units IsNot Nothing AndAlso Units.EndsWith("(g)"))
    End Function

    ''' <summary>
    ''' Gauge units are relative to ParameterData.PAtmPSIA.
    ''' </summary>
    Friend Function ConvertPressure(ByVal Value As Double, ByVal FromUnits As String, ByVal ToUnits As String) As Double
        Dim Psia As Double = Value / Factor(FromUnits) + If(IsGauge(FromUnits), ParameterData.PAtmPSIA, 0)
        Return (Psia - If(IsGauge(ToUnits), ParameterData.PAtmPSIA, 0)) * Factor(ToUnits)
    End Function

    ''' <summary>
    ''' With Difference set, only the size of the degree changes (a temperature difference).
    ''' </summary>
    Friend Function ConvertTemperature(ByVal Value As Double, ByVal FromUnits As String, ByVal ToUnits As String, ByVal Difference As Boolean) As Double
        If Difference Then Return Value / DegreeSize(FromUnits) * DegreeSize(ToUnits)
        Return (Value - AbsoluteZero(FromUnits)) / DegreeSize(FromUnits) * DegreeSize(ToUnits) + AbsoluteZero(ToUnits)
    End Function

    ''' <summary>
    ''' Degrees of the unit in one deg. R.
    ''' </summary>
    Private Function DegreeSize(ByVal Units As String) As Double
        Return If(Units = "K" OrElse Units = "deg. C", 5.0 / 9.0, 1.0)
    End Function

    Private Function AbsoluteZero(ByVal Units As String) As Double
        Select Case Units
            Case "deg. F"
                Return -459.67
            Case "deg. C"
                Return -273.15
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' "1/K" gives "K": the temperature unit whose degree the expansivity is per.
    ''' </summary>
    Friend Function ChangeBetaUnitsToTemperature(ByVal Units As String) As String
        If Units IsNot Nothing AndAlso Units.StartsWith("1/") Then Return Units.Substring(2)
        Return Units
    End Function

    Friend Function Convert_To_lbm_ft3(ByVal Units As String) As Double
        Return 1 / Factor(Units)
    End Function

    Friend Function Convert_To_ft3_lbm(ByVal Units As String) As Double
        Return 1 / Factor(Units)
    End Function

    Friend Function Convert_To_Btu_p_lbm(ByVal Units As String) As Double
        Return 1 / Factor(Units)
    End Function

    Friend Function Convert_To_Btu_p_lbm_R(ByVal Units As String) As Double
        Return 1 / Factor(Units)
    End Function

    Friend Function Convert_From_lbm_ft3(ByVal Units As String) As Double
        Return Factor(Units)
    End Function

    Friend Function Convert_From_ft3_lbm(ByVal Units As String) As Double
        Return Factor(Units)
    End Function

    Friend Function Convert_From_Btu_p_lbm(ByVal Units As String) As Double
        Return Factor(Units)
    End Function

    Friend Function Convert_From_Btu_p_lbm_R(ByVal Units As String) As Double
        Return Factor(Units)
    End Function

    Friend Function Convert_From_lbm_p_sec_ft(ByVal Units As String) As Double
        Return Factor(Units)
    End Function

    Friend Function Convert_From_Btu_p_hr_ft_R(ByVal Units As String) As Double
        Return Factor(Units)
    End Function

    Friend Function Convert_From_FPS(ByVal Units As String) As Double
        Return Factor(Units)
    End Function

    Friend Function Convert_From_Centistoke(ByVal Units As String) As Double
        Return Factor(Units)
    End Function

    Friend Function Convert_From_Dynes_p_cm(ByVal Units As String) As Double
        Return Factor(Units)
    End Function

End Module
