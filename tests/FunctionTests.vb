''' <summary>
''' The worksheet functions as Excel calls them, behind the licence, with the fluids the Select
''' Fluids dialog leaves in ExcelFluids.
''' </summary>
Public Class FunctionTests

    ''' <summary>
    ''' Runs Body on the harness UI thread once the add-in is in its licensed state, with the given
    ''' array standing in as the fluids the worksheet functions resolve names against.
    ''' </summary>
    Private Shared Sub WithFluids(ByVal Body As Action, ByVal ParamArray Fluids() As CFluid)
        RunOnUi(Sub()
                    StartLicensed()
                    ' This must follow StartLicensed, because StartLicensed goes through
                    ' StartExcel, which sets ExcelFluids to Nothing.
                    ExcelFluids = Fluids
                    Body()
                End Sub)
    End Sub

    <Fact>
    Public Sub EachNamedFunctionGivesItsPropertyAsCPPropDoes()
        ' Each key is a worksheet function in CPExcelFunctions, and each value is the property
        ' code that CPProp takes for the same output.
        Dim Targets As New Dictionary(Of String, String) From {
            {"CPBeta", "B"}, {"CPBulkModulus", "KB"}, {"CPCompressibility", "Z"}, {"CPConductivity", "K"},
            {"CPDensity", "D"}, {"CPEnthalpy", "H"}, {"CPEntropy", "S"}, {"CPGamma", "GA"}, {"CPInternalEnergy", "U"},
            {"CPKinematicViscosity", "NU"}, {"CPPhase", "PH"}, {"CPPrandtl", "PR"}, {"CPPressure", "P"}, {"CPQuality", "X"},
            {"CPSonicVelocity", "A"}, {"CPSpecHeatP", "CP"}, {"CPSpecHeatV", "CV"}, {"CPSpecificVolume", "V"},
            {"CPSurfaceTension", "ST"}, {"CPTemperature", "T"}, {"CPTSuperheat", "TSUP"}, {"CPViscosity", "MU"}}
        WithFluids(Sub()
                       For Each Target In Targets
                           ' Called by reflection with the pressure first and the temperature
                           ' second, matching the order of the "P" and "T" codes. The fluid name
                           ' is empty, which works here because only one fluid is in the list;
                           ' with two fluids the same call returns "No fluid specified" (see
                           ' ErrorTexts).
                           Dim Named As Object = GetType(CPExcelFunctions).GetMethod(Target.Key).Invoke(Nothing, {14.7, 300.0, "P", "T", ""})
                           Assert.Equal(CPProp(14.7, 300, "P", "T", Target.Value), Named)
                       Next
                       ' If two functions are mapped to the same code, the distinct count drops
                       ' and this fails, so no property is checked twice while another goes
                       ' unchecked.
                       Assert.Equal(Targets.Count, Targets.Values.Distinct().Count())
                       Assert.Equal("Gas", CPPhase(14.7, 300, "P", "T"))
                       Assert.Equal(1.0, CDbl(CPCompressibility(14.7, 300, "P", "T")), 6)
                   End Sub, PureFluid("Water", 1))
    End Sub

    <Fact>
    Public Sub PureFluidStatesFromEachKindOfKnownPair()
        WithFluids(Sub()
                       ' With two fluids in the list, the name picks Nitrogen out of them.
                       Assert.Equal(0.0724, CDbl(CPDensity(14.7, 70, "P", "T", "Nitrogen")), 3)
                       ' Above, below and inside the saturation band at 14.7 psia.
                       For Each Temperature As Double In {300, 70}
                           Dim H As Double = CPEnthalpy(14.7, Temperature, "P", "T", "Water")
                           Assert.Equal(Temperature, CDbl(CPTemperature(14.7, H, "P", "H", "Water")), 2)
                       Next
                       ' An enthalpy of 500 at 14.7 psia has to land between the liquid and vapour
                       ' ends for the quality to fall inside the asserted range.
                       Dim X As Double = CPQuality(14.7, 500, "P", "H", "Water")
                       Assert.InRange(X, 0.01, 0.99)
                       Assert.Equal("Saturated", CPPhase(14.7, 500, "P", "H", "Water"))
                       ' With SATL and SATV the second value is not used, so 0 is passed; the
                       ' state is set by the 212 temperature alone.
                       Dim HL As Double = CPEnthalpy(212, 0, "T", "SATL", "Water")
                       Dim HV As Double = CPEnthalpy(212, 0, "T", "SATV", "Water")
                       ' Quality is taken in percent, 0 to 100 (see the error text in ErrorTexts),
                       ' so X = 50 must give the midpoint of the two saturated enthalpies.
                       Assert.Equal((HL + HV) / 2, CDbl(CPEnthalpy(212, 50, "T", "X", "Water")), 6)
                       ' X = 100 is the vapour end of the band and reads as "Saturated Vapor".
                       Assert.Equal("Saturated Vapor", CPPhase(212, 100, "T", "X", "Water"))
                       Dim S As Double = CPEntropy(5, 300, "P", "T", "Water")
                       ' Entropy taken at 5 psia and 300, then given back with the temperature,
                       ' must return the pressure to 3 places.
                       Assert.Equal(5.0, CDbl(CPPressure(300, S, "T", "S", "Water")), 3)
                       Dim D As Double = CPDensity(14.7, 400, "P", "T", "Water")
                       Assert.Equal(400.0, CDbl(CPTemperature(14.7, D, "P", "D", "Water")), 2)
                       ' At the saturation pressure for 212, an enthalpy equal to HV sits exactly
                       ' on the vapour boundary and must round-trip to HV.
                       Assert.Equal(HV, CDbl(CPEnthalpy(CPSatPressure(212, "Water"), HV, "P", "H", "Water")), 3)
                   End Sub, PureFluid("Water", 1), PureFluid("Nitrogen", 2))
    End Sub

    <Fact>
    Public Sub SaturationPressureAndTemperatureAreInverses()
        WithFluids(Sub()
                       ' No fluid name is given, so the call resolves to the single fluid in the
                       ' list.
                       Dim P As Double = CPSatPressure(150)
                       Assert.Equal(150.0, CDbl(CPSatTemperature(P)), 3)
                       ' Giving SATL with a pressure must return the same saturation temperature
                       ' as CPSatTemperature, and with no tolerance.
                       Assert.Equal(CDbl(CPTemperature(P, 0, "P", "SATL")), CDbl(CPSatTemperature(P)))
                       ' The codes are swapped along with their values, so each value is read by
                       ' its own code and not by its position.
                       Assert.Equal(CDbl(CPEnthalpy(P, 0, "P", "SATV")), CDbl(CPEnthalpy(0, P, "SATV", "P")))
                   End Sub, PureFluid("Propane", 4))
    End Sub

    <Fact>
    Public Sub MixturesFollowTheirFractionBasis()
        WithFluids(Sub()
                       ' Both mixtures hold 0.5 nitrogen and 0.5 methane, but one uses a mass
                       ' basis and the other a mole basis, so their densities must differ.
                       Dim ByMass As Double = CPDensity(14.7, 70, "P", "T", "By Mass")
                       Dim ByMole As Double = CPDensity(14.7, 70, "P", "T", "By Mole")
                       Assert.NotEqual(ByMass, ByMole, 4)
                       ' Ideal gas: the density follows the mole-average molecular weight.
                       Assert.Equal(0.5 * 28.013 + 0.5 * 16.043, CDbl(CPMolWeight("By Mole")), 3)
                       ' This is the ideal-gas density P·M/(R·T), where 529.67 is 70 plus the
                       ' 459.67 offset used elsewhere in this file. With M = 22.028 it gives about
                       ' 0.0570.
                       Assert.Equal(ByMole, 14.7 * CPMolWeight("By Mole") / (10.7316 * 529.67), 4)
                       Dim H As Double = CPEnthalpy(100, 70, "P", "T", "By Mole")
                       ' An enthalpy round trip through the mixture at 100 psia must recover 70 to
                       ' 2 places.
                       Assert.Equal(70.0, CDbl(CPTemperature(100, H, "P", "H", "By Mole")), 2)
                       Assert.Equal("Gas", CPPhase(100, 70, "P", "T", "By Mole"))
                   End Sub, Mixture("By Mass", mixtureBasisType.basisMassFraction, 0.5), Mixture("By Mole", mixtureBasisType.basisMoleFraction, 0.5))
    End Sub

    <Fact>
    Public Sub ADatabaseFluidFollowsOneProperty()
        WithFluids(Sub()
                       Dim Cold As Double = CPDensity(60, 0, "T", "P")
                       Dim Warm As Double = CPDensity(200, 0, "T", "P")
                       Assert.True(Cold > Warm)
                       Assert.Equal(Warm, CDbl(CPDensity(14.7, 200, "P", "T")))
                       Dim H As Double = CPEnthalpy(150, 0, "T", "P")
                       Assert.Equal(150.0, CDbl(CPTemperature(H, 0, "H", "P")), 1)
                       ' Two values of the same kind set no state, so an error text is returned
                       ' instead of a number.
                       Assert.StartsWith("*** Error", CStr(CPDensity(14.7, 0, "P", "P")))
                       ' A temperature of 900 lies past this fluid's range, and the error text
                       ' begins accordingly.
                       Assert.StartsWith("*** Error - Temperature outside", CStr(CPDensity(900, 0, "T", "P")))
                   End Sub, PureFluid("Ethylene Glycol", 650))
    End Sub

    <Fact>
    Public Sub FluidConstantsAndNames()
        WithFluids(Sub()
                       Assert.Equal(18.015, CDbl(CPMolWeight("Water")), 3)
                       Assert.Equal(3200.1, CDbl(CPPCritical("Water")), 1)
                       ' The critical temperature is expected in degrees F, the default
                       ' preference: 1164.78 R minus 459.67 gives 705.11.
                       Assert.Equal(1164.78 - 459.67, CDbl(CPTCritical("Water")), 2)
                       ' The index is 1-based into ExcelFluids, so with three fluids in the list,
                       ' 4 is out of bounds.
                       Assert.Equal("Water", CPFluid(1))
                       Assert.Equal("*** Error - Index out of bounds", CPFluid(4))
                       Assert.Equal("H2O", CPFluidAlias("Water"))
                       Assert.Equal("*** Error - No fluid specified", CPFluidAlias(""))
                       Assert.Equal("*** Error - Invalid fluid name", CPFluidAlias("Steam"))
                       ' The fluid "Air Like" is built with a nitrogen fraction of 0.75, which
                       ' leaves 0.25 for methane; the fraction comes back as a Single.
                       Assert.Equal("Nitrogen", CPMixtureComponent("Nitrogen", "Air Like"))
                       Assert.Equal("Nitrogen", CPMixtureComponentAlias("Nitrogen", "Air Like"))
                       Assert.Equal(0.25F, CPMixtureComponentFraction("Methane", "Air Like"))
                       ' Even with only one mixture in the list, omitting the mixture name is an
                       ' error.
                       Assert.Equal("*** Error - No mixture specified", CPMixtureComponent("Nitrogen"))
                       Assert.Equal("*** Error - Invalid mixture name", CPMixtureComponent("Nitrogen", "Air"))
                       Assert.Equal("*** Error - Not a mixture", CPMixtureComponentAlias("Nitrogen", "Water"))
                       Assert.Equal("*** Error - Invalid component name", CPMixtureComponentFraction("Oxygen", "Air Like"))
                       ' StartLicensed sets MixtureBasis to 1, which reads as "Mass Fraction".
                       Assert.Equal("Mass Fraction", CPMixtureBasis())
                       Assert.Equal("1.0.0", CPVersion())
                       ExcelFluids = {PureFluid("Water", 1)}
                       ' With Water as the only fluid, the omitted mixture name falls back to
                       ' Water, which is not a mixture.
                       Assert.Equal("*** Error - Not a mixture", CPMixtureComponent("Water"))
                       ExcelFluids = {Mixture("Air Like", 1, 0.75)}
                       ' With only a mixture in the list, the empty name falls back to that
                       ' mixture, and the alias lookup refuses it.
                       Assert.Equal("*** Error - Not a pure fluid", CPFluidAlias(""))
                   End Sub, New CFluid With {.FluidType = 2, .FluidName = "Water", .FluidNameAlias = "H2O", .CPFluidIR = 1},
                   PureFluid("Propane", 4), Mixture("Air Like", 1, 0.75))
    End Sub

    <Fact>
    Public Sub DescriptionsAndUnitsFollowThePreferences()
        WithFluids(Sub()
                       ' Codes are matched without regard to case, and a number is accepted as a
                       ' code, as 26.0 is on the next line.
                       Assert.Equal("Temperature", CPParameterDescription("t"))
                       Assert.Equal("Saturated Liquid", CPParameterDescription(26.0))
                       Assert.Equal("*** Error - Invalid Input Property Type", CPParameterDescription("Q"))
                       Assert.Equal("*** Error - Invalid Input Property Type", CPParameterUnits("Q"))
                       Assert.Equal("No Units", CPParameterUnits("X"))
                       ' These are the baseline values in the default units, taken before the
                       ' preferences change, so the assertions below can check each conversion.
                       Dim Fahrenheit As Double = CPTemperature(100, 1000, "P", "H")
                       Dim Density As Double = CPDensity(100, 500, "P", "T")
                       Dim Beta As Double = CPBeta(100, 500, "P", "T")
                       Dim Superheat As Double = CPTSuperheat(100, 500, "P", "T")
                       ParameterData.PreferredUnits(unitCategory.UTemperature) = "K"
                       ParameterData.PreferredUnits(unitCategory.UDensity) = "kg/m3"
                       ParameterData.PreferredUnits(unitCategory.UExpansivity) = "1/K"
                       ' With psig preferred, every pressure input is read as gauge, so 100 psia
                       ' is entered below as 100 − 14.696.
                       ParameterData.PreferredUnits(unitCategory.UPressure) = "psig"
                       Assert.Equal("K", CPParameterUnits("T"))
                       ' Temperature output moves to kelvin: (F + 459.67) / 1.8. For example, 300
                       ' °F gives 422.04 K.
                       Assert.Equal((Fahrenheit + 459.67) / 1.8, CDbl(CPTemperature(100 - 14.696, 1000, "P", "H")), 3)
                       ' 500/1.8 + 255.372 equals (500 + 459.67)/1.8, about 533.15 K, so this is
                       ' the same state. Density gains a factor of 16.018463 going from lbm/ft3 to
                       ' kg/m3.
                       Assert.Equal(Density * 16.018463, CDbl(CPDensity(100 - 14.696, 500 / 1.8 + 255.372, "P", "T")), 3)
                       ' Expansivity is per degree, so per-R becomes per-K by multiplying by 1.8.
                       Assert.Equal(Beta * 1.8, CDbl(CPBeta(100 - 14.696, 500 / 1.8 + 255.372, "P", "T")), 6)
                       ' Superheat is a temperature difference, so it is divided by 1.8 with no
                       ' offset.
                       Assert.Equal(Superheat / 1.8, CDbl(CPTSuperheat(100 - 14.696, 500 / 1.8 + 255.372, "P", "T")), 3)
                   End Sub, PureFluid("Water", 1))
    End Sub

    <Fact>
    Public Sub ErrorTexts()
        ' Uses RunOnUi directly because this test starts with no fluids at all: ExcelFluids is
        ' Nothing after StartLicensed.
        RunOnUi(Sub()
                    StartLicensed()
                    Assert.Equal("*** Error - No fluids added", CPDensity(14.7, 70, "P", "T"))
                    ' When the list is empty, naming a fluid gives the invalid-name text rather
                    ' than the empty-list text.
                    Assert.Equal("*** Error - Invalid fluid name", CPDensity(14.7, 70, "P", "T", "Water"))
                    ExcelFluids = {PureFluid("Water", 1), PureFluid("Nitrogen", 2)}
                    Assert.Equal("*** Error - No fluid specified", CPDensity(14.7, 70, "P", "T"))
                    Assert.Equal("*** Error - Invalid fluid name", CPDensity(14.7, 70, "P", "T", "Steam"))
                    Assert.Equal("*** Error - Invalid Input Property Type", CPDensity(14.7, 70, "P", "Q", "Water"))
                    Assert.Equal("*** Error - Quality must be between 0 and 100", CPDensity(14.7, 101, "P", "X", "Water"))
                    Assert.StartsWith("*** Error - Temperature outside the fluid's range", CStr(CPDensity(14.7, -100, "P", "T", "Water")))
                    ' A pressure of 4000 psia is above the critical pressure asserted for water
                    ' (3200.1), so no saturated state exists.
                    Assert.StartsWith("*** Error - No saturation above", CStr(CPDensity(4000, 0, "P", "SATL", "Water")))
                    ' An unavailable output comes back as the text "N/A" rather than as an error.
                    Assert.Equal("N/A", CPSonicVelocity(14.7, 70, "P", "T", "Water"))
                    ' Every failure above came back as cell text, so no message box was closed by
                    ' the harness.
                    Assert.Empty(Messages)
                End Sub)
    End Sub

End Class
