''' <summary>
''' Unit conversions, what a worksheet keeps, and the small rules the add-in's features rest on.
''' </summary>
Public Class StorageTests

    <Fact>
    Public Sub ConversionsAtKnownPointsAndBackAgain()
        RunOnUi(Sub()
                    StartExcel()
                    ' An empty target unit is the internal one, which these results show to be
                    ' Rankine: 32 °F gives 491.67.
                    Assert.Equal(491.67, ConvertTemperature(32, "deg. F", "", False), 9)
                    Assert.Equal(273.15, ConvertTemperature(32, "deg. F", "K", False), 9)
                    Assert.Equal(0.0, ConvertTemperature(491.67, "deg. R", "deg. C", False), 9)
                    ' The True flag treats the value as a difference, so 9 becomes 5 with no
                    ' offset.
                    Assert.Equal(5.0, ConvertTemperature(9, "", "deg. C", True), 9)
                    Assert.Equal(14.696, ConvertPressure(0, "psig", "psia"), 9)
                    Assert.Equal(1.01325, ConvertPressure(0, "psig", "bar"), 3)
                    ' 14.696 psi × 0.068947573 is 1.01325 bar absolute, which is 0 bar(g).
                    Assert.Equal(0.0, ConvertPressure(14.696 * 0.068947573, "bar", "bar(g)"), 9)
                    Assert.Equal("K", ChangeBetaUnitsToTemperature("1/K"))
                    ' For every unit name in every list, the two density factors must multiply to
                    ' 1, and pressure and temperature conversions through the internal unit must
                    ' return 123.4.
                    For Each Units As String In UnitLists.SelectMany(Function(List) List)
                        Assert.Equal(1.0, Convert_To_lbm_ft3(Units) * Convert_From_lbm_ft3(Units), 9)
                        Assert.Equal(123.4, ConvertPressure(ConvertPressure(123.4, Units, ""), "", Units), 9)
                        Assert.Equal(123.4, ConvertTemperature(ConvertTemperature(123.4, Units, "", False), "", Units, False), 9)
                    Next
                    ' A kJ/kg factor times 429.9226 gives 1000.
                    Assert.Equal(1000.0, Convert_From_Btu_p_lbm("kJ/kg") * 429.9226, 3)
                    Assert.Equal(1.0, Convert_From_Centistoke("m2/sec") * 1000000.0, 9)
                End Sub)
    End Sub

    <Fact>
    Public Sub UnitPreferencesThroughTheSheet()
        RunOnUi(Sub()
                    Dim App = StartExcel()
                    Dim Sheet As Excel.Worksheet = App.ActiveWorkbook.ActiveSheet
                    ParameterData.PreferredUnits(unitCategory.UPressure) = "kPa"
                    ' The atmospheric pressure, its units and its psia value are all saved
                    ' alongside the units.
                    ParameterData.AtmosphericPressure = 1.01
                    ParameterData.AtmosphericPressureUnits = "bar"
                    ParameterData.PAtmPSIA = 14.5
                    ' Saved and read where the decimal separator is a comma.
                    Dim Culture As Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
                    ' In de-DE the decimal separator is a comma, so saving and reading back must
                    ' not depend on the culture.
                    Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
                    Try
                        SaveUnitPrefsToWorksheet(Sheet)
                        ' The defaults are reloaded between saving and loading, so the asserted
                        ' values can only have come from the sheet.
                        LoadUnitPrefDefaults()
                        LoadUnitPrefsFromWorksheet(Sheet)
                    Finally
                        Thread.CurrentThread.CurrentCulture = Culture
                    End Try
                    Assert.Equal("kPa", ParameterData.PreferredUnits(unitCategory.UPressure))
                    Assert.Equal(1.01, ParameterData.AtmosphericPressure)
                    Assert.Equal("bar", ParameterData.AtmosphericPressureUnits)
                    Assert.Equal(14.5, ParameterData.PAtmPSIA)

                    ' A sheet with no stored preferences yields the defaults, psia among them.
                    LoadUnitPrefsFromWorksheet(App.ActiveWorkbook.Worksheets.Add("Empty"))
                    Assert.Equal("psia", ParameterData.PreferredUnits(unitCategory.UPressure))

                    ' A value this short cannot be read back. Loading falls back to the defaults,
                    ' including 14.696 psia, and reports a message naming ReadUnitPrefsFromString.
                    SetCustomProperty(Sheet, "Unit Preferences", "2;psia")
                    LoadUnitPrefsFromWorksheet(Sheet)
                    Assert.Equal("psia", ParameterData.PreferredUnits(unitCategory.UPressure))
                    Assert.Equal(14.696, ParameterData.PAtmPSIA)
                    Assert.Contains(Messages, Function(M) M.Contains("ReadUnitPrefsFromString"))
                End Sub)
    End Sub

    <Fact>
    Public Sub FluidsThroughTheSheetWithAMixture()
        RunOnUi(Sub()
                    Dim App = StartExcel()
                    Dim Sheet As Excel.Worksheet = App.ActiveWorkbook.ActiveSheet
                    Dim Water As CFluid = PureFluid("Water", 1)
                    Water.FluidNameAlias = "H2O"
                    ' MixtureBasis is saved with the fluids, and loading sets it back (from 1 to
                    ' 2).
                    MixtureBasis = 2
                    SaveFluidsToWorksheet(Sheet, {Water, Mixture("Fuel", 2, 0.3)})
                    MixtureBasis = 1
                    Dim Loaded() As CFluid = Nothing
                    LoadFluidsFromWorksheet(Sheet, Loaded)
                    Assert.Equal(2, MixtureBasis)
                    ' Comparing BuildData output checks every stored field of the pure fluid at
                    ' once.
                    Assert.Equal(Water.BuildData(), Loaded(0).BuildData())
                    Assert.Equal("H2O", Loaded(0).FluidNameAlias)
                    Assert.Equal(2, Loaded(1).CPNumFluidsInMixture)
                    Assert.Equal(0.3F, Loaded(1).CPMixture(0).MixtureFraction)
                    Assert.Equal("Methane", Loaded(1).CPMixture(1).FluidName)
                    Assert.Equal(mixtureBasisType.basisMoleFraction, CType(Loaded(1).MixtureFractionType, mixtureBasisType))

                    ' Saving Nothing clears the stored fluids, so loading returns Nothing rather
                    ' than an empty array.
                    SaveFluidsToWorksheet(Sheet, Nothing)
                    LoadFluidsFromWorksheet(Sheet, Loaded)
                    Assert.Null(Loaded)
                End Sub)
    End Sub

    <Fact>
    Public Sub TheOutputTableCrossesToTheFunctionsAsText()
        RunOnUi(Sub()
                    StartExcel()
                    ' The whole output table travels as one string joined by "|", with one entry
                    ' for each of the 32 outputs.
                    Dim Entries() As String = ExcelRibbon.GetPropOutputParamsStr().Split("|"c)
                    Assert.Equal(32, Entries.Length)
                    For i As Integer = 0 To 31
                        Dim Parsed As COutputParam = ParseCOutputParamString(Entries(i))
                        ' Each entry must parse and regenerate to the same text, and its ID must
                        ' equal its position, so the entries can be indexed by propertyEnum.
                        Assert.Equal(Entries(i), GenerateCOutputParamString(Parsed))
                        Assert.Equal(i, Parsed.ID)
                    Next
                    Dim Phase As COutputParam = ParseCOutputParamString(Entries(propertyEnum.propertyPhase))
                    Assert.True(Phase.TextOnlyOutput)
                    Assert.False(Phase.UsesUnits)
                    Assert.Equal(unitCategory.UTemperature, CType(ParseCOutputParamString(Entries(propertyEnum.propertyTempSat)).UnitType, unitCategory))
                End Sub)
    End Sub

    <Fact>
    Public Sub PropertyNamesAndPhaseTexts()
        ' Lowercase names are accepted, and an unknown name maps to propertyUndefined.
        Assert.Equal(propertyEnum.propertyVaporPressure, ConvertStringToProperty("psat"))
        Assert.Equal(propertyEnum.propertySaturatedVapor, ConvertStringToProperty("SATV"))
        Assert.Equal(propertyEnum.propertyUndefined, ConvertStringToProperty("Q"))
        ' The phase value selects a text: 2.95 gives Liquid, −3 Super Critical, 0.5 Saturated, and
        ' 1 Saturated Vapor.
        Assert.Equal("Liquid", GetTextOnlyOutput(2.95, propertyEnum.propertyPhase))
        Assert.Equal("Super Critical", GetTextOnlyOutput(-3, propertyEnum.propertyPhase))
        Assert.Equal("Saturated", GetTextOnlyOutput(0.5, propertyEnum.propertyPhase))
        Assert.Equal("Saturated Vapor", GetTextOnlyOutput(1, propertyEnum.propertyPhase))
        Assert.Equal("N/A", GetTextOnlyOutput(GetSpecialOutputFlags(0, False), propertyEnum.propertyPhase))
        ' Text-only output applies to the phase alone; any other property gives N/A.
        Assert.Equal("N/A", GetTextOnlyOutput(3, propertyEnum.propertyDensity))
        ' A flag still reads as one after the largest and smallest unit factors.
        Assert.Equal("N/A", GetSpecialOutputText(GetSpecialOutputFlags(0, False) * 0.0001))
        Assert.Equal("N/A", GetSpecialOutputText(GetSpecialOutputFlags(0, False) * 10000))
        ' Code 3 scaled by the smallest factor is not a flag, so no text is returned.
        Assert.Equal("", GetSpecialOutputText(GetSpecialOutputFlags(3, False) * 0.0001))
        ' Even the smallest scaled flag stays at or below the all-negative-numbers threshold.
        Assert.True(GetSpecialOutputFlags(0, False) * 0.0001 <= GetSpecialOutputFlags(OutputFlagCodeType.allNegativeNumbers, True))
    End Sub

    <Fact>
    Public Sub AddingAndRemovingFluids()
        Dim Fluids() As CFluid = Nothing
        ' Adding to Nothing starts a new array.
        AddFluidToArray(Fluids, PureFluid("A", 1))
        AddFluidToArray(Fluids, PureFluid("B", 2))
        AddFluidToArray(Fluids, PureFluid("C", 3))
        ' Removing index 0 shifts the remaining fluids down one place.
        RemoveFluidFromArray(Fluids, 0)
        Assert.Equal({"B", "C"}, Fluids.Select(Function(F) F.FluidName))
        RemoveFluidFromArray(Fluids, 1)
        RemoveFluidFromArray(Fluids, 0)
        ' Removing the last fluid leaves Nothing, and removing from Nothing returns False.
        Assert.Null(Fluids)
        Assert.False(RemoveFluidFromArray(Fluids, 0))
    End Sub

    <Fact>
    Public Sub OldFluidStrings()
        ' After the name and two header fields, each component takes four fields: name, alias,
        ' index and fraction.
        Dim Pure As CFluid = ParseOldFluidString(String.Join(vbTab, "Water", "0", "1", "Water", "H2O", "1", "1"))
        Assert.Equal(fluidType.ftPureFluid, CType(Pure.FluidType, fluidType))
        Assert.Equal("H2O", Pure.FluidNameAlias)
        Assert.Equal(1, Pure.CPFluidIR)
        Dim Mix As CFluid = ParseOldFluidString(String.Join(vbTab, "Fuel", "1", "2", "Nitrogen", "N2", "2", "0.25", "Methane", "CH4", "3", "0.75"))
        Assert.Equal(fluidType.ftMixture, CType(Mix.FluidType, fluidType))
        Assert.Equal(2, Mix.CPNumFluidsInMixture)
        Assert.Equal(3, Mix.CPMixture(1).FluidIR)
        Assert.Equal(0.25F, Mix.CPMixture(0).MixtureFraction)
    End Sub

End Class
