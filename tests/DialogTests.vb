''' <summary>
''' Each test drives the add-in's dialogs on the UI thread: it starts a licensed Excel and queues
''' actions with OnDialog for each form it expects to be shown. It then presses a ribbon button, or
''' shows the form itself, and checks the sheet's custom properties, the worksheet functions and
''' App.FullCalculations. The two OK paths expect exactly one full recalculation, and the Cancel
''' path expects none and unchanged fluid data.
''' </summary>
Public Class DialogTests

    ''' <summary>
    ''' Control.OnKeyDown is protected, so reflection calls it with Keys.Return to raise the box's
    ''' KeyDown handlers as a real Enter key would, letting the test check that Enter alone applies
    ''' an alias without the Set button.
    ''' </summary>
    Private Shared Sub PressEnter(ByVal Box As TextBox)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Box, {New KeyEventArgs(Keys.Return)})
    End Sub

    ''' <summary>
    ''' Queues two steps for adding one pure fluid: the fluid selection form opens the mixture form
    ''' in single-fluid mode, where the named fluid is picked and confirmed.
    ''' </summary>
    Private Shared Sub AddPure(ByVal Name As String)
        OnDialog(Of SelectFluidsForm)(Sub(F) F.BTN_SelectSingleFluid.PerformClick())
        OnDialog(Of CreateMixtureForm)(Sub(F)
                                           F.LST_Fluids.SelectedItem = Name
                                           F.BTN_OK.PerformClick()
                                       End Sub)
    End Sub

    ''' <summary>
    ''' The project ends with Nitrogen, Propane and Fuel Gas, which is Nitrogen 40 and Methane 60 on
    ''' a mole basis, and Propane is then removed, so the sheet records two fluids.
    ''' </summary>
    <Fact>
    Public Sub SelectFluidsAddsAFluidAndAMixtureSetsAliasesRemovesAndSavesOnOK()
        RunOnUi(Sub()
                    Dim App = StartLicensed()
                    AddPure("Nitrogen")
                    AddPure("Propane")
                    OnDialog(Of SelectFluidsForm)(Sub(F) F.BTN_SelectMixture.PerformClick())
                    OnDialog(Of CreateMixtureForm)(Sub(F)
                                                       F.LST_Fluids.SelectedItem = "Nitrogen"
                                                       ' The percentage is entered as 40 but read back as a
                                                       ' fraction, 40 / 100 = 0.4, by
                                                       ' CPMixtureComponentFraction below.
                                                       F.TXT_Percent.Text = "40"
                                                       F.BTN_AddComponent.PerformClick()
                                                       F.LST_Fluids.SelectedItem = "Methane"
                                                       F.TXT_Percent.Text = "60"
                                                       F.BTN_AddComponent.PerformClick()
                                                       F.TXT_MixtureName.Text = "Fuel Gas"
                                                       F.OPT_Basis_Mole.Checked = True
                                                       F.BTN_OK.PerformClick()
                                                   End Sub)
                    OnDialog(Of SelectFluidsForm)(Sub(F)
                                                      Assert.True(F.OPT_MixtureBasis_Mole.Checked)
                                                      ' Node 0 is Nitrogen, the first fluid added; after
                                                      ' the alias is set, the tree shows the alias
                                                      ' followed by the fluid name in brackets.
                                                      TreeNodeClicked(F.TVW_ProjectFluids.Nodes(0))
                                                      F.TXT_Alias.Text = "N2"
                                                      PressEnter(F.TXT_Alias)
                                                      Assert.Equal("N2 (Nitrogen)", F.TVW_ProjectFluids.Nodes(0).Text)
                                                      TreeNodeClicked(F.TVW_ProjectFluids.Nodes(1))
                                                      F.TXT_Alias.Text = "R-290"
                                                      F.BTN_SetAlias.PerformClick()
                                                      ' Reset undoes the R-290 alias on Propane, so the
                                                      ' node text goes back to the bare name; RemoveFluid
                                                      ' then drops that still-selected node.
                                                      F.BTN_ResetAlias.PerformClick()
                                                      Assert.Equal("Propane", F.TVW_ProjectFluids.Nodes(1).Text)
                                                      F.BTN_RemoveFluid.PerformClick()
                                                      F.BTN_OK.PerformClick()
                                                  End Sub)
                    App.Ribbon.Press("SelectFluids")

                    Dim Sheet As Excel.Worksheet = App.ActiveWorkbook.ActiveSheet
                    Assert.Equal(2, SheetProperty(Sheet, "Fluid Count"))
                    ' The Mixture Basis property is 2 for the mole basis, which CPMixtureBasis
                    ' reports as "Mole Fraction".
                    Assert.Equal(2, SheetProperty(Sheet, "Mixture Basis"))
                    Assert.Equal(1, App.FullCalculations)
                    Assert.Equal("Nitrogen", CPExcelFunctions.CPFluid(1))
                    Assert.Equal("Fuel Gas", CPExcelFunctions.CPFluid(2))
                    Assert.Equal("N2", CPExcelFunctions.CPFluidAlias("Nitrogen"))
                    Assert.Equal("Mole Fraction", CPExcelFunctions.CPMixtureBasis())
                    Assert.Equal(0.4F, CPExcelFunctions.CPMixtureComponentFraction("Nitrogen", "Fuel Gas"))
                    ' xUnit rounds both values to 3 decimals before comparing; the inputs are in
                    ' the default units, psia for pressure as the unit test below confirms.
                    Assert.Equal(0.0724, CDbl(CPExcelFunctions.CPDensity(14.7, 70, "P", "T", "Nitrogen")), 3)
                End Sub)
    End Sub

    <Fact>
    Public Sub CancelDropsTheEdits()
        RunOnUi(Sub()
                    Dim App = StartLicensed()
                    ' MainForm is rebuilt after ExcelFluids is set, so the dialog opens with Water
                    ' and Nitrogen already in its tree.
                    ExcelFluids = {PureFluid("Water", 1), PureFluid("Nitrogen", 2)}
                    MainForm = New SelectFluidsForm()
                    AddPure("Methane")
                    OnDialog(Of SelectFluidsForm)(Sub(F)
                                                      TreeNodeClicked(F.TVW_ProjectFluids.Nodes(1))
                                                      F.TXT_Alias.Text = "N2"
                                                      F.BTN_SetAlias.PerformClick()
                                                      ' The edits are to alias Nitrogen (node 1), remove
                                                      ' Water (node 0) and add Methane; Cancel must drop
                                                      ' all three. The unset alias reads back as the fluid
                                                      ' name itself.
                                                      TreeNodeClicked(F.TVW_ProjectFluids.Nodes(0))
                                                      F.BTN_RemoveFluid.PerformClick()
                                                      F.BTN_Cancel.PerformClick()
                                                  End Sub)
                    App.Ribbon.Press("SelectFluids")
                    Assert.Equal({"Water", "Nitrogen"}, ExcelFluids.Select(Function(F) F.FluidName))
                    Assert.Equal("Nitrogen", ExcelFluids(1).FluidNameAlias)
                    Assert.Equal(0, App.FullCalculations)
                End Sub)
    End Sub

    <Fact>
    Public Sub CreateMixtureKeepsTheDialogOpenOnAMistake()
        RunOnUi(Sub()
                    StartLicensed()
                    Dim Result As DialogResult
                    ' An empty mixture gives the first expected message, "Please add at least two
                    ' components."
                    OnDialog(Of CreateMixtureForm)(Sub(F) F.BTN_OK.PerformClick())
                    OnDialog(Of CreateMixtureForm)(Sub(F)
                                                       F.LST_Fluids.SelectedItem = "Water"
                                                       F.TXT_Percent.Text = "50"
                                                       F.BTN_AddComponent.PerformClick()
                                                       F.LST_Fluids.SelectedItem = "Propane"
                                                       F.TXT_Percent.Text = "40"
                                                       ' 50 + 40 = 90, so OK gives the second message and
                                                       ' the dialog stays open for the next queued step.
                                                       F.BTN_AddComponent.PerformClick()
                                                       F.BTN_OK.PerformClick()
                                                   End Sub)
                    OnDialog(Of CreateMixtureForm)(Sub(F)
                                                       ' Adding 10 brings the total to 100, and with no
                                                       ' name entered OK now gives the third message;
                                                       ' Cancel then closes the dialog.
                                                       F.TXT_Percent.Text = "10"
                                                       F.BTN_AddComponent.PerformClick()
                                                       F.BTN_OK.PerformClick()
                                                   End Sub)
                    OnDialog(Of CreateMixtureForm)(Sub(F) F.BTN_Cancel.PerformClick())
                    Using Dialog As New CreateMixtureForm
                        Dialog.ShowMixtureData()
                        Result = Dialog.ShowDialog()
                    End Using
                    Assert.Equal(DialogResult.Cancel, Result)
                    Assert.Equal({"Please add at least two components.", "The percentages add up to 90. They must add up to 100.",
                                  "Please enter a name for the mixture."}, Messages)
                    ' Every attempt failed or was cancelled, so no fluid reached the main form's
                    ' tree.
                    Assert.Equal(0, MainForm.TVW_ProjectFluids.Nodes.Count)
                End Sub)
    End Sub

    <Fact>
    Public Sub UnitPreferencesOKStoresTheUnitsAndCancelChangesNothing()
        RunOnUi(Sub()
                    Dim App = StartLicensed()
                    ExcelFluids = {PureFluid("Water", 1)}
                    ' Computed under the default units so it can be compared once pressure and
                    ' temperature change: 14.696 psia is the same pressure as 1.01325 bar.
                    Dim Fahrenheit As Double = CPExcelFunctions.CPSatTemperature(14.696)
                    OnDialog(Of UnitPreferenceForm)(Sub(F)
                                                        ' The unit combo boxes are not fields of the form,
                                                        ' so they are found by name with searchAllChildren
                                                        ' True; CBO_Units0 drives the pressure units and
                                                        ' CBO_Units7 the temperature units.
                                                        CType(F.Controls.Find("CBO_Units0", True)(0), ComboBox).SelectedItem = "kPa"
                                                        F.BTN_Cancel.PerformClick()
                                                    End Sub)
                    App.Ribbon.Press("UnitPreferences")
                    Assert.Equal("psia", CPExcelFunctions.CPParameterUnits("P"))
                    OnDialog(Of UnitPreferenceForm)(Sub(F)
                                                        CType(F.Controls.Find("CBO_Units0", True)(0), ComboBox).SelectedItem = "bar"
                                                        CType(F.Controls.Find("CBO_Units7", True)(0), ComboBox).SelectedItem = "deg. C"
                                                        F.TXT_AtmPressure.Text = "1"
                                                        F.CBO_AtmPressureUnits.SelectedItem = "atm"
                                                        F.BTN_OK.PerformClick()
                                                    End Sub)
                    App.Ribbon.Press("UnitPreferences")
                    Assert.Equal("deg. C", CPExcelFunctions.CPParameterUnits("T"))
                    ' The same saturation point in deg. C is (F - 32) / 1.8, which is checked to
                    ' one decimal.
                    Assert.Equal((Fahrenheit - 32) / 1.8, CDbl(CPExcelFunctions.CPSatTemperature(1.01325)), 1)
                    ' An atmospheric pressure of 1 atm is stored in psia, 14.696 to 3 decimals,
                    ' whatever unit it was entered in.
                    Assert.Equal(14.696, ParameterData.PAtmPSIA, 3)
                    Assert.Contains("deg. C", CStr(SheetProperty(App.ActiveWorkbook.ActiveSheet, "Unit Preferences")))
                    Assert.Equal(1, App.FullCalculations)
                End Sub)
    End Sub

End Class
