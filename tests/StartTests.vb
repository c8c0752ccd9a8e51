''' <summary>
''' Drives the add-in's startup against the Excel object model on the harness UI thread. StartExcel
''' loads the add-in, whose licence check refuses, while StartLicensed sets the state a passing
''' check would leave. Tests press ribbon buttons with OnDialog queuing the step that closes each
''' modal dialog, and activate sheets or open workbooks to check that fluids, unit preferences and
''' defined names come back from what a sheet stores or from an older data sheet. Module globals
''' such as FoundLicFile and AppDir persist between tests on the shared thread, so the tests restore
''' them in Finally blocks.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartRefusesTheLicenceAndLeavesTheCalculationItemsOff()
        RunOnUi(Sub()
                    Dim App = StartExcel()
                    ' With no licence file the refusal is shown in a message box, which the
                    ' harness closes and records.
                    Assert.Contains(Messages, Function(M) M.Contains("No licence file"))
                    Assert.False(InitializedAddIn)
                    Assert.True(EXE_Mode)
                    ' Only About stays enabled; the calculation items wait for initialization.
                    Assert.False(App.Ribbon.IsEnabled("SelectFluids"))
                    Assert.False(App.Ribbon.IsEnabled("UnitPreferences"))
                    Assert.True(App.Ribbon.IsEnabled("About"))
                    Assert.IsAssignableFrom(Of ISharedObject)(App.COMAddIns.Cast(Of COMAddIn).Single().Object)
                    Assert.True(IO.File.Exists(INI_FileName))
                    ' Before initialization, every function call returns the not-initialized text
                    ' instead of a value.
                    Assert.Equal("*** Error - Chempak not initialized", CPExcelFunctions.CPDensity(14.7, 70, "P", "T"))
                End Sub)
    End Sub

    <Fact>
    Public Sub TheLicenceStandInsRefuseEvenWithALicenceFileFound()
        RunOnUi(Sub()
                    Dim App = StartExcel()
                    ' Sets the flags as if a licence file were found, so InitializeAddIn runs its
                    ' later protection check.
                    FoundLicFile = True
                    ProtectionCheckFailed = False
                    Try
                        ' The check still fails: InitializeAddIn returns False, sets
                        ' ProtectionCheckFailed, and leaves the loading form hidden.
                        Assert.False(InitializeAddIn())
                        Assert.True(ProtectionCheckFailed)
                        Assert.False(LoadingForm.Visible)
                        Assert.False(App.Ribbon.IsEnabled("SelectFluids"))
                    Finally
                        ' Restored here so that later tests again start with no licence file
                        ' found.
                        FoundLicFile = False
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub EachRibbonButtonOpensItsDialogOrExcelsHelp()
        RunOnUi(Sub()
                    Dim App = StartLicensed()
                    Dim Opened As New List(Of String)
                    ' Records each dialog's caption and then closes it, so that Press can return.
                    Dim Close = Sub(F As Form)
                                    Opened.Add(F.Text)
                                    F.Close()
                                End Sub
                    For Each Button As String In {"SelectFluids", "UnitPreferences", "About", "Order", "LicenseManager"}
                        ' Exactly one step is queued per button; the harness tick runs it when
                        ' that button's modal dialog appears.
                        OnDialog(Of Form)(Close)
                        Assert.True(App.Ribbon.Press(Button))
                    Next
                    ' Captions arrive in press order, and the first one includes the active
                    ' sheet's name.
                    Assert.Equal({"Fluids in worksheet ""Sheet1""", "Unit Preferences", "About Chempak AddIn", "Order Chempak AddIn", "License Manager"}, Opened)
                    Assert.True(App.Ribbon.Press("Help"))
                    Assert.EndsWith("CPViewAdd.chm", App.LastHelp)
                    Assert.Empty(Messages)
                End Sub)
    End Sub

    <Fact>
    Public Sub HelpWithoutItsFileSaysSo()
        RunOnUi(Sub()
                    Dim App = StartLicensed()
                    ' Points AppDir at a folder with no help file; FindAppDir restores the real
                    ' folder whatever Press does.
                    AppDir = IO.Path.GetTempPath()
                    Try
                        App.Ribbon.Press("Help")
                    Finally
                        AppDir = FindAppDir(AFTAppNameVer)
                    End Try
                    Assert.Null(App.LastHelp)
                    Assert.StartsWith("Could not find a CPViewAdd.chm file", Messages.Single())
                End Sub)
    End Sub

    <Fact>
    Public Sub ActivatingASheetLoadsItsFluidsAndUnitsAndAddsTheNames()
        RunOnUi(Sub()
                    Dim App = StartLicensed()
                    Dim Plain As Excel.Worksheet = App.ActiveWorkbook.ActiveSheet
                    Dim Kept As Excel.Worksheet = App.ActiveWorkbook.Worksheets.Add("Kept")
                    MixtureBasis = 2
                    SaveFluidsToWorksheet(Kept, {PureFluid("Water", 1)})
                    ParameterData.PreferredUnits(unitCategory.UTemperature) = "deg. C"
                    SaveUnitPrefsToWorksheet(Kept)

                    ' A sheet that stores nothing clears the fluids and puts the default
                    ' temperature unit back.
                    Plain.Activate()
                    Assert.Null(ExcelFluids)
                    Assert.Equal("deg. F", ParameterData.PreferredUnits(unitCategory.UTemperature))

                    ' Activating Kept restores its fluid, its basis and its unit preference.
                    Kept.Activate()
                    Assert.Equal("Water", CPExcelFunctions.CPFluid(1))
                    Assert.Equal(2, MixtureBasis)
                    Assert.Equal("deg. C", CPExcelFunctions.CPParameterUnits("T"))
                    Dim Names = Kept.Names.Cast(Of Excel.Name).ToDictionary(Function(N) N.Name, Function(N) N.RefersTo)
                    Assert.Equal(29, Names.Count)
                    ' Each defined name refers to a value that converts to a propertyEnum member.
                    Assert.Equal(propertyEnum.propertyPressure, CType(Names("Kept!P"), propertyEnum))
                    Assert.Equal(propertyEnum.propertyCriticalTemperature, CType(Names("Kept!TC"), propertyEnum))
                    ' Activating the same sheet a second time must not add the 29 names again.
                    Kept.Activate()
                    Assert.Equal(29, Kept.Names.Count)
                End Sub)
    End Sub

    <Fact>
    Public Sub OpeningAWorkbookWithOldChempakDataImportsItOnce()
        RunOnUi(Sub()
                    Dim App = StartLicensed()
                    Dim Wb As New Excel.Workbook("Old")
                    Dim First As Excel.Worksheet = Wb.Worksheets.Add("Sheet1")
                    Dim Data As Excel.Worksheet = Wb.Worksheets.Add("Chempak Data")
                    Data.Range("F2").Value = 2
                    Data.Range("F3").Value = 2
                    ' In the old layout, each fluid is one tab-separated row, and the G cells hold
                    ' the unit settings as labelled text.
                    Data.Range("F4").Value = String.Join(vbTab, "Water", "0", "1", "Water", "H2O", "1", "1")
                    Data.Range("F5").Value = String.Join(vbTab, "Fuel", "1", "2", "Nitrogen", "N2", "2", "0.25", "Methane", "CH4", "3", "0.75")
                    Data.Range("G2").Value = "Unit System: 1"
                    Data.Range("G3").Value = "Preferred Units: psia,lbm/ft3,ft3/lbm,Btu/lbm,Btu/lbm-R,lbm/sec-ft,Btu/hr-ft-R,K,ft/sec,centistokes,dynes/cm,1/K"
                    Data.Range("G4").Value = "Atmospheric Pressure: 14.5,psia"
                    App.Workbooks.Open(Wb)

                    Assert.Equal({"Water", "Fuel"}, ExcelFluids.Select(Function(F) F.FluidName))
                    Assert.Equal("H2O", CPExcelFunctions.CPFluidAlias("Water"))
                    Assert.Equal(0.75F, CPExcelFunctions.CPMixtureComponentFraction("Methane", "Fuel"))
                    Assert.Equal("Mole Fraction", CPExcelFunctions.CPMixtureBasis())
                    Assert.Equal("K", CPExcelFunctions.CPParameterUnits("T"))
                    ' The import marks the data sheet with an "Imported" custom property.
                    Assert.True(SheetProperty(Data, "Imported"))

                    ' The old data now names Propane, but on reopening the first fluid is the
                    ' Nitrogen saved on Sheet1, so the import does not run a second time.
                    Data.Range("F4").Value = String.Join(vbTab, "Propane", "0", "1", "Propane", "Propane", "4", "1")
                    SaveFluidsToWorksheet(First, {PureFluid("Nitrogen", 2)})
                    App.Workbooks.Open(Wb)
                    Assert.Equal("Nitrogen", CPExcelFunctions.CPFluid(1))
                End Sub)
    End Sub

End Class
