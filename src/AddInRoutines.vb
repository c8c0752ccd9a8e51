' Supports an Excel add-in that computes fluid properties. At start-up it finds the installation
' folder, registers the XLL that matches the process bitness and runs licence checks. It then
' offers dialogs and stores the chosen fluids and unit preferences as custom properties on each
' worksheet. A calculation converts the user's inputs to base units and sets the engine state,
' either directly or through search routines that step and then narrow an unknown pressure or
' temperature until a target property matches; GetResultsInUserUnits converts the results back.
' The selected fluids live in the top-level nodes of MainForm's tree and in the TempExcelFluids
' array, and both must stay in the same order. InitializeAddIn creates MainForm, so it has to
' succeed before any form or tree routine runs.
Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

Module AddInRoutines

    ''' <summary>
    ''' ShowHelp looks for this file in AppDir. InitializeAddIn sets HelpFilePath separately through
    ''' BuildFilePath with a different file name, so the two help paths are independent.
    ''' </summary>
    Friend Const AddInHelpFile As String = "CPViewAdd.chm"

    ''' <summary>
    ''' Only phase values above the notApplicable flag are given a name, and everything else reads
    ''' "N/A". Fractions strictly between 0.000001 and 0.99999 are qualities
    ''' and read "Saturated". Other values round to the nearest code after adding 0.1, so 2.95 gives
    ''' 3 ("Liquid") and -3.0 gives -3. Codes with no Case read "N/A".
    ''' </summary>
    Friend Function GetTextOnlyOutput(ByVal PropertyValue As Double, ByVal PropertyType As propertyEnum) As String

        ' AndAlso keeps every other property type out of this block, so a non-phase property
        ' always falls through to "N/A", whatever its value.
        If PropertyValue > GetSpecialOutputFlags(OutputFlagCodeType.notApplicable, True) AndAlso PropertyType = propertyEnum.propertyPhase Then
            If PropertyValue > 0.000001 And PropertyValue < 0.99999 Then
                Return "Saturated"
            End If
            ' CInt rounds to the nearest integer, with ties going to the even one, so after the
            ' 0.1 shift any value from just above 2.4 to just below 3.4 maps to 3. A raw 0.0000005
            ' fails the fraction test and gives CInt(0.1000005) = 0, "Saturated Liquid". A raw
            ' 0.999995 gives CInt(1.099995) = 1, "Saturated Vapor".
            Select Case CInt(PropertyValue + 0.1)
                Case 3
                    Return "Liquid"
                Case 4
                    Return "Gas"
                Case -3
                    Return "Super Critical"
                Case 5
                    Return "Super Critical Liquid"
                Case 6
                    Return "Super Critical Vapor"
                Case -2
                    Return "Gas"
                Case -1
                    Return "Liquid"
                Case 2
                    Return "Saturated"
                Case 0
                    Return "Saturated Liquid"
                Case 1
                    Return "Saturated Vapor"
            End Select
        End If

        Return "N/A"

    End Function

    ''' <summary>
    ''' Turns a numeric result into replacement text. Anything above the blankOutput flag reads
    ''' "N/A", and everything else gives an empty string.
    ''' </summary>
    Friend Function GetSpecialOutputText(ByVal OutputValue As Double) As String

        ' On Error Resume Next carries execution past a failing line. If reading the flag fails,
        ' SpecialFlag stays 0 for the comparison below.
        If EXE_Mode Then
            On Error Resume Next
        End If

        Dim SpecialFlag As Double = GetSpecialOutputFlags(OutputFlagCodeType.blankOutput, True)

        If OutputValue > SpecialFlag Then
            GetSpecialOutputText = "N/A"
            Exit Function
        End If

        GetSpecialOutputText = ""

    End Function

    ''' <summary>
    ''' Runs the start-up steps in order and returns False at the first one that fails. It finds the
    ''' installation folder, points native DLL loading at it and makes sure the XLL is registered
    ''' and installed. In EXE_Mode it then checks the licence. Last, it creates MainForm and enables
    ''' the ribbon. OpenSelectFluids, SetupWorkingFluid and the tree routines all use the MainForm
    ''' created here.
    ''' </summary>
    Friend Function InitializeAddIn() As Boolean

        Dim AddInFound As Boolean
        Dim AddIn As Excel.AddIn
        Dim xllName As String

        ' AppDir is shared state. A folder found earlier, for example by FindStandaloneDir, is
        ' reused without a new search.
        If AppDir Is Nothing Then
            AppDir = FindAppDir(AFTAppNameVer)
            If AppDir Is Nothing Then
                Beep()
                Dim Msg As String = "Could not find your " & AFTAppNameVer & " installation."
                Msg &= " You may need to reinstall " & AFTAppNameVer & "."
                MsgBox(Msg, MsgBoxStyle.Critical, AFTAppName)
                Return False
            End If
        End If

        ' SetDllDirectory adds AppDir to the Windows DLL search path, so native libraries loaded
        ' later are found in the installation folder.
        SetDllDirectory(AppDir)

        'First, check add-in loaded
        If System.Environment.Is64BitProcess Then
            ' The file name must match the process bitness. A 64-bit process looks for the
            ' assembly name with "64" before ".xll", and a 32-bit process looks for the plain
            ' name.
            xllName = My.Application.Info.AssemblyName & "64.xll"
        Else
            xllName = My.Application.Info.AssemblyName & ".xll"
        End If
        AddInFound = False
        ' An add-in that Excel already lists only needs Installed set. The match is on the exact
        ' file name, so any other name is treated as not found and the file is added from AppDir.
        For Each AddIn In ExcelApp.AddIns
            If AddIn.Name = xllName Then
                AddInFound = True
                AddIn.Installed = True
                Exit For
            End If
        Next
        If AddInFound = False Then
            Try
                ' Registers the XLL from the installation folder. Any exception is shown with its
                ' full text, and start-up stops.
                AddIn = ExcelApp.AddIns.Add(AppDir & "\" & xllName, True)
                AddIn.Installed = True
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Critical, AFTAppName)
                Return False
            End Try
        End If

        If EXE_Mode Then

            ' Only non-demo runs without a licence file reach GetUserInfoFromLicense. FoundLicFile
            ' is tested again after the call; if it is still False, the text the call returned is
            ' shown as the error.
            If FoundLicFile = False And DemoType = 0 Then
                Dim AchURL As String
                Dim UseStandalone As Boolean
                AchURL = GetUserInfoFromLicense(0, UseStandalone)
                If FoundLicFile = False Then
                    MsgBox(AchURL, MsgBoxStyle.Critical, AFTAppName)
                    Return False
                End If
            End If

            ' CheckProtection shows its own messages and closes its startup form before returning
            ' False, so this branch only has to stop.
            If CheckProtection() = False Then
                Return (False)
            End If

        End If

        HelpFilePath = BuildFilePath("CPView.chm", 1, 0)

        MainForm = New SelectFluidsForm()

        ' A stored basis that is neither mass fraction nor mole fraction is reset to mass fraction
        ' before the ribbon is enabled.
        If MixtureBasis <> mixtureBasisType.basisMassFraction AndAlso MixtureBasis <> mixtureBasisType.basisMoleFraction Then
            MixtureBasis = mixtureBasisType.basisMassFraction
        End If

        ' Every failure path above returns before this line, so menu items are enabled only after
        ' all checks pass.
        ExcelRibbon.EnableMenuItems(True)

        Return True

    End Function

    ''' <summary>
    ''' Runs the licence checks behind a startup form. Returns False if the application check fails,
    ''' or if the fluid-database licence is missing on a non-demo run. Non-demo runs close the form
    ''' at the end; demo runs show the demo notice instead.
    ''' </summary>
    Private Function CheckProtection() As Boolean

        Dim AppMsg As String
        Dim AppFlag As Boolean
        Dim ExpiredLic As Boolean

        LoadingForm = New CancelForm

        If DemoType = 0 Then
            LoadingForm.ShowStartupMessage(True)
        End If

        'Lengthy process of checking or rechecking any protection
        'Do checks for any protection types that have not yet been checked.

        Const NoCheck As Integer = 0

        ' ProtectionMode is set to no-protection just before it is tested, so the block below is
        ' always entered and CheckAppProtection always runs with NoCheck.
        ProtectionMode = protectmodeEnum.protectmodeNoProtection

        If ProtectionMode = protectmodeEnum.protectmodeNoProtection Then

            AppMsg = ""
            AppFlag = True
            ExpiredLic = True
            CopyControl.CheckAppProtection(NoCheck, AppMsg, AppFlag, ExpiredLic)

        End If

        ' The application check reports its outcome through the shared ProtectionCheckFailed flag
        ' rather than through a return value.
        If ProtectionCheckFailed Then
            'This is the only CheckFailed condition now.
            LoadingForm.Close()
            Return False
        End If

        ' The database protection mode is copied from the application mode settled just above.
        ChempakProtectionMode = ProtectionMode

        Dim ErrMsg As String = ""

        ExpiredLic = True
        ' ErrMsg collects the reason text that the failure message appends. Success is judged by
        ' ChempakStatus: 0 on a non-demo run fails start-up.
        CopyControl.CheckChempakProtection(ErrMsg, ExpiredLic)

        ' A demo run carries on even without a database licence.
        If ChempakStatus = 0 AndAlso DemoType = 0 Then
            Dim Msg As String = "A valid Chempak fluid database license could not be obtained."
            Msg += ControlChars.NewLine
            Msg += ControlChars.NewLine + ErrMsg
            MsgBox(Msg, MsgBoxStyle.Critical, AFTAppName)
            LoadingForm.Close()
            Return False
        End If

        If DemoType = 0 Then
            LoadingForm.Close()
        Else
            ShowDemoMessage()
        End If

        Return True

    End Function

    ''' <summary>
    ''' Takes the INI path from PathObj(1). If the file is missing, it creates it with one line
    ''' holding the upper-cased application name plus " INI FILE", followed by a blank line.
    ''' </summary>
    Friend Sub SetInitialFileNames()

        ' In EXE_Mode, a failure while creating the file is skipped and start-up continues without
        ' it.
        If EXE_Mode Then
            On Error Resume Next
        End If

        INI_FileName = PathObj(1).FileNameAndPath

        If Not FileExists(INI_FileName) Then

            Dim FN As Integer

            ' FreeFile supplies an unused file number for the legacy FileOpen, PrintLine and
            ' FileClose calls.
            FN = FreeFile()
            FileOpen(FN, INI_FileName, OpenMode.Output)
            PrintLine(FN, AFTAppNameVer.ToUpper & " INI FILE")
            PrintLine(FN)
            FileClose(FN)

        End If

    End Sub

    Friend Sub OpenSelectFluids()

        ' MainForm must already exist. On OK, the chosen fluids are written to the active sheet's
        ' custom properties before the full recalculation runs.
        If MainForm.ShowDialog() = DialogResult.OK Then
            SaveFluidsToWorksheet(ExcelApp.ActiveWorkbook.ActiveSheet, ExcelFluids)
            RecalculateAll()
        End If

    End Sub

    ''' <summary>
    ''' CheckProtection shows this notice on demo runs in place of closing the startup form.
    ''' </summary>
    Private Sub ShowDemoMessage()

        Dim Msg As String = ""

        Msg = "This is a demo of the Chempak AddIn for Excel from BrimeRia."
        Msg += " The Chempak AddIn allows access to 26 thermo-physical properties from a range of about 700 fluids."
        Msg += " It allows the user to create mixtures of liquids or gases."
        Msg += ControlChars.NewLine
        Msg += ControlChars.NewLine
        Msg += "This demo calculates the physical properties and then multiples the results by a random number."
        Msg += " Therefore no quantitative properties can be obtained from this demo."
        Msg += ControlChars.NewLine
        Msg += ControlChars.NewLine
        Msg += "Accessing the Chempak AddIn functions is very straightforward."
        Msg += " Consult the help system for more information."
        MsgBox(Msg, MsgBoxStyle.Information, AFTAppName)

    End Sub

    Friend Sub ShowAboutForm()
        Dim Display As New AboutForm
        Display.ShowDialog()
    End Sub

    ''' <summary>
    ''' A ContextID below 0, including the default -1, opens the help file at its start. A value of
    ''' 0 or more opens that context topic. AppDir is found on demand, as in InitializeAddIn, and a
    ''' missing folder or help file gives a warning rather than an exception.
    ''' </summary>
    Friend Sub ShowHelp(Optional ByVal ContextID As Integer = -1)

        If AppDir Is Nothing Then
            AppDir = FindAppDir(AFTAppNameVer)
            If AppDir Is Nothing Then
                Beep()
                Dim Msg As String = "Could not find the " & AFTAppNameVer & " installation directory."
                Msg &= " You may need to reinstall " & AFTAppNameVer & "."
                MsgBox(Msg, MsgBoxStyle.Exclamation, AFTAppName)
                Exit Sub
            End If
        End If

        If Not FileExists(AppDir & "\" & AddInHelpFile) Then
            Beep()
            Dim Msg As String
            Msg = "Could not find a " & AddInHelpFile & " file in the "
            Msg &= AFTAppNameVer
            Msg &= " installation directory."
            Msg &= " You may need to reinstall "
            Msg &= AFTAppNameVer
            Msg &= "."
            MsgBox(Msg, MsgBoxStyle.Exclamation, AFTAppName)
            Exit Sub
        End If

        If ContextID >= 0 Then
            ExcelApp.Help(AppDir & "\" & AddInHelpFile, ContextID)
        Else
            ExcelApp.Help(AppDir & "\" & AddInHelpFile)
        End If

    End Sub

    Friend Sub ShowOrderForm()
        Dim Display As New OrderForm
        Display.ShowDialog()
    End Sub

    Friend Sub ShowUnitPrefs()
        Dim Display As New UnitPreferenceForm
        ' The full recalculation follows only an OK result; Cancel leaves the cells
        ' unrecalculated.
        If Display.ShowDialog = DialogResult.OK Then
            RecalculateAll()
        End If
    End Sub

    ''' <summary>
    ''' Decides whether two input properties may be used together. With CalcASME off, every pair
    ''' passes, even undefined or repeated types. Otherwise undefined or identical types fail, and
    ''' the rest are checked against a table keyed on the lower enum value. For example, quality
    ''' with enthalpy fails whichever of the two is lower, because neither table row lists the
    ''' other.
    ''' </summary>
    Friend Function ValidPropertyCombo(ByVal Property1Type As propertyEnum, ByVal Property2Type As propertyEnum) As Boolean

        If CalcASME = False Then
            Return (True)
        End If

        If Property1Type = propertyEnum.propertyUndefined OrElse Property2Type = propertyEnum.propertyUndefined Then
            Return (False)
        End If

        If Property1Type = Property2Type Then
            Return (False)
        End If

        ' The swap puts the numerically smaller enum value first. Each table row therefore lists
        ' only partners that can sort after it, and the answer does not depend on argument order.
        If Property1Type > Property2Type Then
            Swap(Property1Type, Property2Type)
        End If

        Select Case Property1Type
            Case propertyEnum.propertyQuality
                Select Case Property2Type
                    Case propertyEnum.propertyPressure, propertyEnum.propertyTemperature
                        Return (True)
                    Case Else
                        Return (False)
                End Select
            Case propertyEnum.propertyEnthalpy
                Select Case Property2Type
                    Case propertyEnum.propertyPressure, propertyEnum.propertyTemperature, propertyEnum.propertyEntropy, propertyEnum.propertySaturatedLiquid, propertyEnum.propertySaturatedVapor
                        Return (True)
                    Case Else
                        Return (False)
                End Select
            Case propertyEnum.propertyEntropy
                Select Case Property2Type
                    Case propertyEnum.propertyPressure, propertyEnum.propertyTemperature, propertyEnum.propertyEnthalpy, propertyEnum.propertySaturatedLiquid, propertyEnum.propertySaturatedVapor
                        Return (True)
                    Case Else
                        Return (False)
                End Select
            Case propertyEnum.propertyDensity, propertyEnum.propertySpecificVolume
                Select Case Property2Type
                    Case propertyEnum.propertyPressure, propertyEnum.propertyTemperature, propertyEnum.propertySaturatedLiquid, propertyEnum.propertySaturatedVapor
                        Return (True)
                    Case Else
                        Return (False)
                End Select
            ' Any lower property not listed above pairs with every partner except internal energy.
            Case Else
                Select Case Property2Type
                    Case propertyEnum.propertyInternalEnergy
                        Return (False)
                    Case Else
                        Return (True)
                End Select
        End Select

    End Function

    ''' <summary>
    ''' Maps short property codes to propertyEnum, ignoring case, so "ph" and "PH" both give phase.
    ''' Unknown codes give propertyUndefined, which ValidPropertyCombo rejects when CalcASME is on.
    ''' A Nothing argument throws at ToUpper. AddNamesToWorksheet defines names on the sheet from
    ''' the same set of codes.
    ''' </summary>
    Friend Function ConvertStringToProperty(ByVal PropertyType As String) As propertyEnum

        Select Case PropertyType.ToUpper
            Case "P"
                Return propertyEnum.propertyPressure
            Case "T"
                Return propertyEnum.propertyTemperature
            Case "D"
                Return propertyEnum.propertyDensity
            Case "V"
                Return propertyEnum.propertySpecificVolume
            Case "H"
                Return propertyEnum.propertyEnthalpy
            Case "U"
                Return propertyEnum.propertyInternalEnergy
            Case "S"
                Return propertyEnum.propertyEntropy
            Case "X"
                Return propertyEnum.propertyQuality
            Case "PH"
                Return propertyEnum.propertyPhase
            Case "PSAT"
                Return propertyEnum.propertyVaporPressure
            Case "Z"
                Return propertyEnum.propertyCompressibilityFactor
            Case "CP"
                Return propertyEnum.propertyCp
            Case "CV"
                Return propertyEnum.propertyCv
            Case "MU"
                Return propertyEnum.propertyViscosity
            Case "K"
                Return propertyEnum.propertyThermalConductivity
            Case "A"
                Return propertyEnum.propertySonicVelocity
            Case "GA"
                Return propertyEnum.propertyGamma
            Case "PR"
                Return propertyEnum.propertyPrandtlNumber
            Case "KB"
                Return propertyEnum.propertyBulkModulus
            Case "NU"
                Return propertyEnum.propertyKinematicViscosity
            Case "TSAT"
                Return propertyEnum.propertyTempSat
            Case "TSUP"
                Return propertyEnum.propertyTSuperSub
            Case "MW"
                Return propertyEnum.propertyMolecularWeight
            Case "PC"
                Return propertyEnum.propertyCriticalPressure
            Case "TC"
                Return propertyEnum.propertyCriticalTemperature
            Case "ST"
                Return propertyEnum.propertySurfaceTension
            Case "B"
                Return propertyEnum.propertyBeta
            Case "SATL"
                Return propertyEnum.propertySaturatedLiquid
            Case "SATV"
                Return propertyEnum.propertySaturatedVapor
            Case Else
                Return propertyEnum.propertyUndefined
        End Select

    End Function

    ''' <summary>
    ''' Recalculates every formula in all open workbooks. Errors are shown and not rethrown, so
    ''' callers such as dialog handlers carry on.
    ''' </summary>
    Friend Sub RecalculateAll()
        Try
            ExcelApp.CalculateFull()
        Catch ex As Exception
            ShowErrorMessage(ex, "AddInRoutines", "RecalculateAll")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True whenever AppDir is set, even if the add-in lookup filled it. Only an unset
    ''' AppDir triggers a search under the standalone name.
    ''' </summary>
    Friend Function FindStandaloneDir() As Boolean

        If AppDir Is Nothing Then
            AppDir = FindAppDir(StandaloneNameVer)
        End If

        Return (AppDir IsNot Nothing)

    End Function

    Friend Sub ShowLicenseManager()
        Dim Display As New eLManager
        Display.FormUsage = eLManager.FormUsageEnum.Display
        Display.ShowDialog()
    End Sub

    ''' <summary>
    ''' Stores the whole preference set as one string property on the sheet, overwriting any earlier
    ''' value with the same name.
    ''' </summary>
    Friend Sub SaveUnitPrefsToWorksheet(ByVal sheet As Object)

        Try
            SetCustomProperty(sheet, "Unit Preferences", ConvertUnitPrefsToString)
        Catch ex As Exception
            ShowErrorMessage(ex, "AddInRoutines", "SaveUnitPrefsToWorksheet")
        End Try

    End Sub

    ''' <summary>
    ''' The defaults are loaded in three cases: the property is missing, the sheet is not a
    ''' worksheet (GetCustomProperty returns False), or reading fails. ReadUnitPrefsFromString also
    ''' falls back to the defaults on a parse error.
    ''' </summary>
    Friend Sub LoadUnitPrefsFromWorksheet(ByVal sheet As Object)

        Dim Text As String

        Try

            Text = ""
            If GetCustomProperty(sheet, "Unit Preferences", Text) Then
                ReadUnitPrefsFromString(Text)
            Else
                LoadUnitPrefDefaults()
            End If

        Catch ex As Exception

            ShowErrorMessage(ex, "AddInRoutines", "LoadUnitPrefsFromWorksheet")
            LoadUnitPrefDefaults()

        End Try

    End Sub

    ''' <summary>
    ''' Format is
    ''' "UnitSystem;unit0,unit1,...;AtmosphericPressure,AtmosphericPressureUnits,PAtmPSIA", for
    ''' example "2;psia,F;14.7,psia,14.7". Empty slots are written as empty fields so positions are
    ''' kept. Numbers use the invariant culture, so a decimal comma never splits a field.
    ''' </summary>
    Friend Function ConvertUnitPrefsToString() As String

        Dim fieldStr As String
        Dim i As Integer
        Dim str As System.Text.StringBuilder

        ' The builder is created outside the Try. If a step fails part way, the error is shown and
        ' the text built so far is still returned.
        str = New System.Text.StringBuilder

        Try

            str.Append(ParameterData.UnitSystem.ToString)
            str.Append(";")

            ' A Nothing entry becomes an empty field, so every unit keeps its position.
            ' ReadUnitPrefsFromString maps the fields back by index.
            For i = 0 To ParameterData.PreferredUnits.Length - 1
                fieldStr = ParameterData.PreferredUnits(i)
                If fieldStr Is Nothing Then
                    fieldStr = ""
                End If
                str.Append(fieldStr + ",")
            Next i

            ' Overwrites the comma left after the last unit, so "psia" and "F" end as "psia,F;"
            ' rather than "psia,F,;".
            str(str.Length - 1) = ";"c 'Replace the final comma with a semicolon
            str.Append(ParameterData.AtmosphericPressure.ToString(Globalization.CultureInfo.InvariantCulture))
            str.Append("," + ParameterData.AtmosphericPressureUnits)
            str.Append("," + ParameterData.PAtmPSIA.ToString(Globalization.CultureInfo.InvariantCulture))

        Catch ex As Exception

            ShowErrorMessage(ex, "AddInRoutines", "ConvertUnitPrefsToString")

        End Try

        Return str.ToString

    End Function

    ''' <summary>
    ''' Reverses ConvertUnitPrefsToString. "2;psia,F;14.7,psia,14.7" splits into "2", "psia,F" and
    ''' "14.7,psia,14.7". That gives UnitSystem 2, PreferredUnits(0) "psia" and (1) "F", then the
    ''' three atmospheric values. A missing part or a parse error loads the defaults over any fields
    ''' already set.
    ''' </summary>
    Friend Sub ReadUnitPrefsFromString(ByVal input As String)

        Try

            Dim TotalStr() As String
            Dim PrefUnits() As String
            Dim StrArray() As String

            Dim i As Integer

            TotalStr = input.Split(";"c)

            ' Integer.Parse without a culture uses the current culture; only the two Double fields
            ' below are parsed with the invariant culture.
            ParameterData.UnitSystem = Integer.Parse(TotalStr(0))

            PrefUnits = TotalStr(1).Split(","c)

            ' Units are copied into the existing PreferredUnits array by position. Slots past the
            ' stored count keep their current values. More stored units than slots throws, which
            ' falls back to the defaults.
            For i = 0 To PrefUnits.Length - 1
                ParameterData.PreferredUnits(i) = PrefUnits(i)
            Next i

            StrArray = TotalStr(2).Split(","c)
            ParameterData.AtmosphericPressure = Double.Parse(StrArray(0), Globalization.CultureInfo.InvariantCulture)
            ParameterData.AtmosphericPressureUnits = StrArray(1)
            ParameterData.PAtmPSIA = Double.Parse(StrArray(2), Globalization.CultureInfo.InvariantCulture)

        Catch ex As Exception

            ShowErrorMessage(ex, "AddInRoutines", "ReadUnitPrefsFromString")
            LoadUnitPrefDefaults()

        End Try

    End Sub

    ''' <summary>
    ''' Looks up a custom property by name on a worksheet. Chart and other sheet types return False
    ''' without touching value. On a match, value receives the stored object, and a typed variable
    ''' passed ByRef is converted from Object when copied back.
    ''' </summary>
    Friend Function GetCustomProperty(ByVal sheet As Object, _
                                      ByVal name As String, _
                                      ByRef value As Object) As Boolean

        Dim customProp As Microsoft.Office.Interop.Excel.CustomProperty

        'Get a property value from a worksheet

        If sheet.Type <> Excel.XlSheetType.xlWorksheet Then
            Return (False)
        End If

        ' The first property with a matching name is returned.
        For Each customProp In sheet.CustomProperties
            If customProp.Name = name Then
                value = customProp.Value
                Return (True)
            End If
        Next

        Return (False)

    End Function

    ''' <summary>
    ''' Updates the first property with this name in place, or adds a new one if none exists, so
    ''' repeated saves through here do not create duplicates. Non-worksheets are ignored without
    ''' notice.
    ''' </summary>
    Friend Sub SetCustomProperty(ByVal sheet As Object, _
                                 ByVal name As String, _
                                 ByVal value As Object)

        Dim customProp As Microsoft.Office.Interop.Excel.CustomProperty

        'Set a property value in a worksheet

        If sheet.Type <> Excel.XlSheetType.xlWorksheet Then
            Exit Sub
        End If

        'First, check whether property already exists
        'and modify it if already there

        For Each customProp In sheet.CustomProperties
            If customProp.Name = name Then
                customProp.Value = value
                Exit Sub
            End If
        Next

        'Create a new property

        sheet.CustomProperties.Add(name, value)

    End Sub

    ''' <summary>
    ''' Defines a sheet-level name for each property code, holding its propertyEnum number. Only
    ''' enum values numerically between pressure and critical temperature are visited. A visited
    ''' value with no Case keeps an empty Name and is skipped, and names already on the sheet are
    ''' left alone.
    ''' </summary>
    Friend Sub AddNamesToWorksheet(ByVal sheet As Object)

        Dim i As Integer
        Dim Name As String
        Dim Comment As String

        If sheet.Type <> Excel.XlSheetType.xlWorksheet Then
            Exit Sub
        End If

        'Add names of outputs corresponding
        'to the propertyEnum.

        For i = propertyEnum.propertyPressure To propertyEnum.propertyCriticalTemperature

            Name = ""
            Comment = ""

            Select Case i
                Case propertyEnum.propertyPressure
                    Name = "P"
                    Comment = "Pressure"
                Case propertyEnum.propertyTemperature
                    Name = "T"
                    Comment = "Temperature"
                Case propertyEnum.propertyDensity
                    Name = "D"
                    Comment = "Density"
                Case propertyEnum.propertySpecificVolume
                    Name = "V"
                    Comment = "Specific Volume"
                Case propertyEnum.propertyEnthalpy
                    Name = "H"
                    Comment = "Enthalpy"
                Case propertyEnum.propertyInternalEnergy
                    Name = "U"
                    Comment = "Internal Energy"
                Case propertyEnum.propertyEntropy
                    Name = "S"
                    Comment = "Entropy"
                Case propertyEnum.propertyQuality
                    Name = "X"
                    Comment = "Quality"
                Case propertyEnum.propertyPhase
                    Name = "PH"
                    Comment = "Phase"
                Case propertyEnum.propertyVaporPressure
                    Name = "PSAT"
                    Comment = "Saturation Pressure"
                Case propertyEnum.propertyCompressibilityFactor
                    Name = "Z"
                    Comment = "Compressibility Factor"
                Case propertyEnum.propertyCp
                    Name = "CP"
                    Comment = "Specific Heat, cp"
                Case propertyEnum.propertyCv
                    Name = "CV"
                    Comment = "Specific Heat, cv"
                Case propertyEnum.propertyViscosity
                    Name = "MU"
                    Comment = "Viscosity"
                Case propertyEnum.propertyThermalConductivity
                    Name = "K"
                    Comment = "Thermal Conductivity"
                Case propertyEnum.propertySonicVelocity
                    Name = "A"
                    Comment = "Sonic Velocity"
                Case propertyEnum.propertyGamma
                    Name = "GA"
                    Comment = "Gamma"
                Case propertyEnum.propertyPrandtlNumber
                    Name = "PR"
                    Comment = "Prandtl Number"
                Case propertyEnum.propertyBulkModulus
                    Name = "KB"
                    Comment = "Bulk Modulus of Elasticity"
                Case propertyEnum.propertyKinematicViscosity
                    Name = "NU"
                    Comment = "Kinematic Viscosity"
                Case propertyEnum.propertyTempSat
                    Name = "TSAT"
                    Comment = "Saturation Temperature"
                Case propertyEnum.propertyTSuperSub
                    Name = "TSUP"
                    Comment = "Temperature Superheat/Subcooled"
                Case propertyEnum.propertyMolecularWeight
                    Name = "MW"
                    Comment = "Molecular Weight"
                Case propertyEnum.propertyCriticalPressure
                    Name = "PC"
                    Comment = "Critical Pressure"
                Case propertyEnum.propertyCriticalTemperature
                    Name = "TC"
                    Comment = "Critical Temperature"
                Case propertyEnum.propertySurfaceTension
                    Name = "ST"
                    Comment = "Surface Tension"
                Case propertyEnum.propertyBeta
                    Name = "B"
                    Comment = "Volume Expansitivty"
                Case propertyEnum.propertySaturatedLiquid
                    Name = "SATL"
                    Comment = "Saturated Liquid"
                Case propertyEnum.propertySaturatedVapor
                    Name = "SATV"
                    Comment = "Saturated Vapor"

            End Select

            ' Only a code that got a Case above reaches AddNameToWorksheet.
            If String.IsNullOrWhiteSpace(Name) = False Then
                AddNameToWorksheet(sheet, Name, Comment, i)
            End If

        Next i

    End Sub

    ''' <summary>
    ''' Adds one sheet-level name for the given integer unless NameIsInWorksheet already finds it.
    ''' Errors are shown and swallowed, so one failed name does not stop AddNamesToWorksheet from
    ''' adding the rest.
    ''' </summary>
    Friend Sub AddNameToWorksheet(ByVal sheet As Object, _
                                  ByVal name As String, _
                                  ByVal comment As String, _
                                  ByVal value As Integer)

        Try

            If sheet.Type <> Excel.XlSheetType.xlWorksheet Then
                Exit Sub
            End If

            If NameIsInWorksheet(sheet, name) = False Then
                sheet.Names.Add(name, value, 3)
            End If

        Catch ex As Exception

            ShowErrorMessage(ex, "AddInRoutines", "AddNameToWorksheet")

        End Try

    End Sub

    ''' <summary>
    ''' Compares each entry against "SheetName!name", the form in which the loop expects sheet-level
    ''' names. Any error returns False, which lets AddNameToWorksheet try the add.
    ''' </summary>
    Friend Function NameIsInWorksheet(ByVal sheet As Object, _
                                      ByVal name As String) As Boolean

        Dim Xlname As Object

        'Check whether name of a range is already
        'present in this worksheet.

        Try

            If sheet.Type <> Excel.XlSheetType.xlWorksheet Then
                Return (False)
            End If

            For Each Xlname In sheet.Names
                If Xlname.Name = sheet.name & "!" & name Then
                    Return (True)
                End If
            Next

            Return (False)

        Catch ex As Exception
            ShowErrorMessage(ex, "AddInRoutines", "NameIsInWorksheet")
            Return (False)
        End Try

    End Function

    'Support for older Add-In versions

    Friend Sub LoadUnitPrefsFromOldVersion(ByVal Wb As Microsoft.Office.Interop.Excel.Workbook, _
                                           ByVal dataSheet As Object)

        'For use with workbooks made with early versions of the add-in.
        'Formerly, the unit preferences were stored in DataSheet.
        'This was changed because it was better to store the preferences in each worksheet.

        Dim xlrange As Microsoft.Office.Interop.Excel.Range
        ' Reads the legacy layout. G2 holds the unit system, G3 the comma-separated units and G4
        ' the atmospheric pressure with its units, each after a fixed-length text prefix that
        ' Substring skips. A blank cell stops the import, but values already read stay applied to
        ' ParameterData.
        Dim xlrange2 As Microsoft.Office.Interop.Excel.Range
        Dim xlrange3 As Microsoft.Office.Interop.Excel.Range
        Dim PrefUnits() As String
        Dim StrArray() As String
        Dim TextStr As String
        Dim TextStr2 As String
        Dim TextStr3 As String
        Dim dataSheet2 As Object

        Try

            xlrange = dataSheet.Range("G2")
            If String.IsNullOrWhiteSpace(xlrange.Value) Then
                Exit Sub
            End If
            TextStr = xlrange.Value
            TextStr = TextStr.Substring(13)

            ParameterData.UnitSystem = Integer.Parse(TextStr)

            xlrange2 = dataSheet.Range("G3")
            If String.IsNullOrWhiteSpace(xlrange2.Value) Then
                Exit Sub
            End If
            TextStr2 = xlrange2.Value
            TextStr2 = TextStr2.Substring(17)
            PrefUnits = TextStr2.Split(","c)
            ' Here PreferredUnits is replaced by the split array itself, so its length becomes the
            ' number of stored units. ReadUnitPrefsFromString copies element by element instead.
            ParameterData.PreferredUnits = PrefUnits

            xlrange3 = dataSheet.Range("G4")
            If String.IsNullOrWhiteSpace(xlrange3.Value) Then
                Exit Sub
            End If

            TextStr3 = xlrange3.Value
            TextStr3 = TextStr3.Substring(22)
            StrArray = TextStr3.Split(","c)

            ' This layout has no PAtmPSIA field, so that value keeps whatever it held before.
            ParameterData.AtmosphericPressure = Double.Parse(StrArray(0), Globalization.CultureInfo.InvariantCulture)
            ParameterData.AtmosphericPressureUnits = StrArray(1)

            ' Only after all three cells have been read does every sheet except the data sheet
            ' receive the preferences as its own property.
            For Each dataSheet2 In Wb.Worksheets
                If dataSheet2.Name <> dataSheet.Name Then
                    SaveUnitPrefsToWorksheet(dataSheet2)
                End If
            Next dataSheet2

        Catch ex As Exception

            ShowErrorMessage(ex, "AddInRoutines", "LoadUnitPrefsFromOldVersion")

        End Try

    End Sub

    ''' <summary>
    ''' Migrates, once, a workbook whose fluids and preferences sit on a single data sheet found by
    ''' a fixed name. After the first run the Imported property marks that sheet, and later calls
    ''' skip the copy. The mark is written on every call, even when it is already present.
    ''' </summary>
    Friend Sub LoadDataFromOldVersion(ByVal Wb As Microsoft.Office.Interop.Excel.Workbook)

        'For use with workbooks made with early versions of the add-in.
        'Formerly, the unit preferences and fluids were stored in DataSheet.
        'This was changed because it was better to store the preferences and fluids
        'in each worksheet.

        Dim DataSheetNeeded As Object
        Dim DataSheetName As String

        Dim sheet As Object
        Dim value As Object

        DataSheetName = "Chempak Data"
        DataSheetNeeded = Nothing

        For Each sheet In Wb.Worksheets
            If sheet.Name = DataSheetName Then
                DataSheetNeeded = sheet
                Exit For
            End If
        Next

        If DataSheetNeeded Is Nothing Then
            Exit Sub
        End If

        If GetCustomProperty(DataSheetNeeded, "Imported", value) = False Then
            ' Fluids are imported first. Each routine then writes its result to every other
            ' worksheet.
            LoadFluidsFromOldVersion(Wb, DataSheetNeeded, ExcelFluids)
            LoadUnitPrefsFromOldVersion(Wb, DataSheetNeeded)
        End If

        SetCustomProperty(DataSheetNeeded, "Imported", True)

    End Sub

    ''' <summary>
    ''' Returns the label for a mixture. With includeBasis False, or a basis that is neither mass
    ''' nor mole fraction, it returns the plain "(mixture)".
    ''' </summary>
    Friend Function MixString(Optional ByVal includeBasis As Boolean = True) As String

        If includeBasis Then
            Select Case MixtureBasis
                Case mixtureBasisType.basisMassFraction
                    Return ("(mixture by mass fraction)")
                Case mixtureBasisType.basisMoleFraction
                    Return ("(mixture by mole fraction)")
            End Select
        End If

        Return ("(mixture)")

    End Function

    ''' <summary>
    ''' Builds the CFluid for the fluid just added to the project tree and appends it to
    ''' TempExcelFluids. The node is chosen by position: node 0 when no fluids exist yet, otherwise
    ''' node TempExcelFluids.Count, so the newest top-level node must sit at that index. Keeping
    ''' array and tree in step is what lets TreeNodeClicked index the array by node position.
    ''' </summary>
    Friend Sub SetupWorkingFluid(ByVal FluidType As Integer)

        Dim NumPureFluids As Integer

        Dim i As Integer
        Dim MixtureNode As TreeNode
        Dim ProjectFluidsNode As TreeNode

        If EXE_Mode Then
            On Error Resume Next
        End If

        NumPureFluids = 0

        If TempExcelFluids Is Nothing Then
            ProjectFluidsNode = MainForm.TVW_ProjectFluids.Nodes(0)
        Else
            ProjectFluidsNode = MainForm.TVW_ProjectFluids.Nodes(TempExcelFluids.Count)
        End If

        WorkingFluidObj = New CFluid

        With WorkingFluidObj
            .FluidType = FluidType
            .MixtureFractionType = MixtureBasis

            ' A SysPropFluidType result of 1 selects the mixture layout. The top node's children
            ' become components, each with its IR from the child's Name and its fraction parsed
            ' from the child's Tag text.
            If SysPropFluidType(ProjectFluidsNode.Name) = 1 Then

                .FluidName = RemoveEndParentheticalString(ProjectFluidsNode.Text)
                .FluidNameAlias = GetAliasName(TempExcelFluids, .FluidName)

                ' NumPureFluids starts at 0 on each call, so a mixture always gets CPMixtureNumber
                ' 1 here. Its own CPFluidIR is 0, and only the components carry IRs.
                NumPureFluids = NumPureFluids + 1
                .CPFluidIR = 0
                .CPMixtureNumber = NumPureFluids

                For i = 0 To ProjectFluidsNode.GetNodeCount(False) - 1
                    .AddMixtureItem()
                    MixtureNode = ProjectFluidsNode.Nodes(i)
                    .CPMixture(i).FluidName = RemoveEndParentheticalString(MixtureNode.Text)
                    .CPMixture(i).FluidNameAlias = GetAliasName(TempExcelFluids, .CPMixture(i).FluidName)

                    .CPMixture(i).FluidIR = SysPropGetIR(MixtureNode.Name)
                    .CPMixture(i).MixtureFraction = CSingle(CStr(MixtureNode.Tag), False, False)
                    ' Each name-alias pair is also appended to MainForm's alias lists, one entry
                    ' per call, even if the same fluid was added before.
                    AddNewAlias(.CPMixture(i).FluidName, .CPMixture(i).FluidNameAlias)
                Next i
            Else
                .FluidName = ProjectFluidsNode.Text
                .FluidNameAlias = GetAliasName(TempExcelFluids, .FluidName)
                .CPMixtureNumber = 0
                .CPFluidIR = SysPropGetIR(ProjectFluidsNode.Name)
                AddNewAlias(ProjectFluidsNode.Text, .FluidNameAlias)
            End If

            ' The fluid keeps the temperature unit that was preferred when it was set up.
            .TemperatureUnits = ParameterData.PreferredUnits(unitCategory.UTemperature)

        End With

        ' AddFluidToArray takes the array ByRef, so TempExcelFluids ends up pointing at the
        ' enlarged array.
        AddFluidToArray(TempExcelFluids, WorkingFluidObj)

    End Sub

    ''' <summary>
    ''' Keeps the alias controls in step with the clicked node. Pure fluids and mixture components
    ''' enable the controls, put the stored name into Tag and show the alias. Mixture roots and
    ''' Nothing disable and clear them. A component node indexes TempExcelFluids by its parent's
    ''' position and CPMixture by its own, so both orders must match the tree.
    ''' </summary>
    Friend Sub TreeNodeClicked(ByVal node As TreeNode)

        Dim form As SelectFluidsForm

        form = MainForm

        If node IsNot Nothing AndAlso NodeIsMixture(node) = False Then
            form.TXT_Alias.Enabled = True
            form.LBL_Alias.Enabled = True
            form.BTN_SetAlias.Enabled = True
            form.BTN_ResetAlias.Enabled = True
            If node.Parent IsNot Nothing Then
                form.TXT_Alias.Tag = TempExcelFluids(node.Parent.Index).CPMixture(node.Index).FluidName
                form.TXT_Alias.Text = TempExcelFluids(node.Parent.Index).CPMixture(node.Index).FluidNameAlias
            Else
                form.TXT_Alias.Tag = TempExcelFluids(node.Index).FluidName
                form.TXT_Alias.Text = TempExcelFluids(node.Index).FluidNameAlias
            End If
        Else
            form.TXT_Alias.Enabled = False
            form.LBL_Alias.Enabled = False
            form.BTN_SetAlias.Enabled = False
            form.BTN_ResetAlias.Enabled = False
            form.TXT_Alias.Tag = Nothing
            form.TXT_Alias.Clear()
        End If

        form.TVW_ProjectFluids.SelectedNode = node

    End Sub

    ''' <summary>
    ''' Returns the alias of the first top-level fluid named fluidName. If the array is Nothing or
    ''' has no match, the name itself is returned: an entry "Water" with alias "W" yields "W", while
    ''' an unlisted "Air" yields "Air". Mixture components are not searched.
    ''' </summary>
    Friend Function GetAliasName(ByVal fluidArray() As CFluid, _
                                 ByVal fluidName As String) As String

        Dim i As Integer
        Dim Found As Boolean

        If fluidArray Is Nothing Then
            Return (fluidName)
        End If

        Found = False

        For i = 0 To fluidArray.Length - 1
            If fluidArray(i).FluidName = fluidName Then
                Found = True
                Exit For
            End If
        Next

        ' After Exit For, i still holds the matching index. Found covers the case where the loop
        ' ran to its end and left i one past the last element.
        If Found Then
            Return (fluidArray(i).FluidNameAlias)
        End If

        Return (fluidName)

    End Function

    ''' <summary>
    ''' Appends one name-alias pair to MainForm's two parallel arrays, growing both by one with
    ''' ReDim Preserve. NumFluidAlias is incremented first, so the pair lands at the new last index.
    ''' A duplicate name is appended again, not merged.
    ''' </summary>
    Friend Sub AddNewAlias(ByVal fluidName As String, ByVal fluidAlias As String)

        With MainForm
            .NumFluidAlias += 1
            ReDim Preserve .CPFluidName(.NumFluidAlias - 1)
            ReDim Preserve .CPFluidNameAlias(.NumFluidAlias - 1)
            .CPFluidName(.NumFluidAlias - 1) = fluidName
            .CPFluidNameAlias(.NumFluidAlias - 1) = fluidAlias
        End With

    End Sub

    ''' <summary>
    ''' A mixture is a top-level node with children. Component nodes have a parent and pure fluids
    ''' have no children, so both return False.
    ''' </summary>
    Friend Function NodeIsMixture(ByVal node As TreeNode) As Boolean

        If node IsNot Nothing AndAlso node.Parent Is Nothing AndAlso _
           node.GetNodeCount(False) > 0 Then
            Return (True)
        End If

        Return (False)

    End Function

    ''' <summary>
    ''' ReDim Preserve to an upper bound equal to the old length adds exactly one slot: a 3-element
    ''' array becomes 4, and the fluid goes to index 3. A Nothing array becomes a one-element array.
    ''' Because FluidArray is ByRef, the caller's variable ends up pointing at the new array.
    ''' </summary>
    Friend Function AddFluidToArray(ByRef FluidArray() As CFluid, ByVal Fluid As CFluid) As Boolean

        'Add a new fluid object to the end of a fluid array.

        Try

            If FluidArray IsNot Nothing Then
                ReDim Preserve FluidArray(FluidArray.Length)
            Else
                ReDim FluidArray(0)
            End If
            FluidArray(FluidArray.Length - 1) = Fluid

            Return (True)

        Catch ex As Exception

            ShowErrorMessage(ex, "AddInRoutines", "AddFluidToArray")

            Return (False)

        End Try

    End Function

    ''' <summary>
    ''' Shifts every entry after FluidIndex down by one and drops the last slot. Removing index 1
    ''' from four entries moves entries 2 and 3 to 1 and 2, leaving three. A one-entry array becomes
    ''' Nothing whatever the index. Nothing or empty input returns False and changes nothing.
    ''' </summary>
    Friend Function RemoveFluidFromArray(ByRef FluidArray() As CFluid, ByVal FluidIndex As Integer) As Boolean

        'Remove a new fluid object from a fluid array.
        'Reduces the size of the array if necessary.

        Dim i As Integer

        Try

            If FluidArray Is Nothing OrElse FluidArray.Length = 0 Then
                Return (False)
            End If

            If FluidArray.Length = 1 Then
                FluidArray = Nothing
            Else
                For i = FluidIndex To FluidArray.Length - 2
                    FluidArray(i) = FluidArray(i + 1)
                Next i
                ReDim Preserve FluidArray(FluidArray.Length - 2)
            End If

            Return (True)

        Catch ex As Exception

            ShowErrorMessage(ex, "AddInRoutines", "RemoveFluidFromArray")

            Return (False)

        End Try

    End Function

    ''' <summary>
    ''' Adds one top-level tree node for a fluid. A pure fluid uses its IR as the node key and shows
    ''' "alias (name)" when the alias differs from the name. A mixture gets a keyless node with one
    ''' child per component, keyed by the component's IR and labelled with its fraction as a
    ''' percentage, so 0.25 shows as "25%". Any other fluid type adds nothing and returns False.
    ''' </summary>
    Friend Function LoadFluidIntoTree(ByVal Fluid As CFluid) As Boolean

        Dim ExcelNode As TreeNode
        Dim cpPure As CCPMixture
        Dim i As Integer

        Try

            Select Case Fluid.FluidType

                Case fluidType.ftPureFluid
                    If String.IsNullOrWhiteSpace(Fluid.FluidNameAlias) OrElse _
                       Fluid.FluidNameAlias = Fluid.FluidName Then
                        ExcelNode = MainForm.TVW_ProjectFluids.Nodes.Add(CStr(Fluid.CPFluidIR), Fluid.FluidName)
                    Else
                        ExcelNode = MainForm.TVW_ProjectFluids.Nodes.Add(CStr(Fluid.CPFluidIR), Fluid.FluidNameAlias & " (" & Fluid.FluidName & ")")
                    End If

                Case fluidType.ftMixture
                    ExcelNode = MainForm.TVW_ProjectFluids.Nodes.Add(Fluid.FluidName)

                    For i = 0 To Fluid.CPNumFluidsInMixture - 1
                        cpPure = Fluid.CPMixture(i)
                        ExcelNode.Nodes.Add(CStr(cpPure.FluidIR), cpPure.FluidName & " (" & (cpPure.MixtureFraction * 100).ToString & "%)")
                    Next i

                Case Else
                    Return (False)

            End Select

            Return (True)

        Catch ex As Exception
            ShowErrorMessage(ex, "AddInRoutines", "LoadFluidIntoTree")
            Return (False)
        End Try

    End Function

    ''' <summary>
    ''' Sets the alias of the first top-level fluid whose name matches FluidName after
    ''' RemoveEndParentheticalString; mixture components are not reached. A Nothing or empty array,
    ''' or a blank name or alias, leaves everything unchanged, so this path cannot set an alias to
    ''' blank.
    ''' </summary>
    Friend Sub SetAliasName(ByVal FluidArray() As CFluid, ByVal FluidName As String, ByVal FluidAlias As String)

        Dim i As Integer

        If FluidArray Is Nothing Then
            Exit Sub
        End If

        If FluidArray.Length = 0 Then
            Exit Sub
        End If

        If String.IsNullOrWhiteSpace(FluidName) Then
            Exit Sub
        End If

        If String.IsNullOrWhiteSpace(FluidAlias) Then
            Exit Sub
        End If

        FluidName = RemoveEndParentheticalString(FluidName)

        For i = 0 To FluidArray.Length - 1
            If FluidArray(i).FluidName = FluidName Then
                FluidArray(i).FluidNameAlias = FluidAlias
                Exit For
            End If
        Next i

    End Sub

    Friend Function IsLDBFluid(ByVal Fluid As CFluid) As Boolean

        'Returns True if this Fluid object is a liquid, special saturation fluid
        'containing a database for quickly returning saturated fluid properties as a function
        'of temperature.

        If Fluid.FluidType = fluidType.ftMixture Then
            Return (False)
        End If

        ' A pure fluid qualifies only when its IR lies from 600 to 755 inclusive.
        If Fluid.CPFluidIR < 600 Or Fluid.CPFluidIR > 755 Then
            Return (False)
        End If

        Return (True)

    End Function

    Friend Function LDBPropertyOK(ByVal PropertyType As propertyEnum) As Boolean

        'A "special" property is only supported in special saturation fluid database.
        'This is a database intented to return saturated fluid properties as a function
        'of temperature, and only the properties enumerated here can be calculated.
        'A "special" property is one that is not normally supported by the saturated
        'fluid database.

        Select Case PropertyType

            ' Exactly six properties are accepted; everything else, including pressure, is
            ' refused.
            Case propertyEnum.propertyTemperature, _
                 propertyEnum.propertyEnthalpy, _
                 propertyEnum.propertyDensity, _
                 propertyEnum.propertySpecificVolume, _
                 propertyEnum.propertyEntropy, _
                 propertyEnum.propertyInternalEnergy

                Return (True)

            Case Else

                Return (False)

        End Select

    End Function

    Friend Function IsSpecialProperty(ByVal PropertyType As propertyEnum) As Boolean

        'A "special" property is one that is not normally supported by the saturated
        'fluid database.

        Select Case PropertyType

            ' Only sonic velocity, gamma and bulk modulus count as special here.
            Case propertyEnum.propertySonicVelocity, _
                 propertyEnum.propertyGamma, _
                 propertyEnum.propertyBulkModulus

                Return (True)

            Case Else

                Return (False)

        End Select

    End Function

    ''' <summary>
    ''' Converts the single input and sets the state for a saturated-database fluid. Temperature
    ''' goes straight to Var2Calc. Enthalpy, density, specific volume, entropy and internal energy
    ''' are solved by ChempakLDBFromP_Any. Any other type makes no engine call and still reports
    ''' success. Returns Nothing on success, or error text with CancelOp True.
    ''' </summary>
    Friend Function CalculatePureFluidLDB(ByVal Property1Type As propertyEnum, _
                                          ByVal Property1Value As Double, _
                                          ByVal Property1Units As String, _
                                          ByRef CancelOp As Boolean) As String

        'Calculates a fluid composed of a single compound
        'Property1 can be vapor pressure, temperature, or a "LDB_prop" composite value.

        Dim ErrorFlag As Integer

        Select Case Property1Type

            Case propertyEnum.propertyPressure
                ' Converting to an empty unit string gives the base units the solver works in.
                ' GetResultsInUserUnits converts back from an empty source unit.
                Property1Value = ConvertPressure(Property1Value, Property1Units, "")

            Case propertyEnum.propertyTemperature
                Property1Value = ConvertTemperature(Property1Value, Property1Units, "", False)

            Case propertyEnum.propertySaturatedLiquid, _
                 propertyEnum.propertySaturatedVapor
                'Do not need to do anything - no conversion necessary.

            Case propertyEnum.propertyQuality
                ' Quality arrives as a percentage, so 35 becomes 0.35.
                Property1Value /= 100

            Case propertyEnum.propertyDensity
                Property1Value *= Convert_To_lbm_ft3(Property1Units)

            Case propertyEnum.propertySpecificVolume
                Property1Value *= Convert_To_ft3_lbm(Property1Units)

            Case propertyEnum.propertyEnthalpy, _
                 propertyEnum.propertyInternalEnergy
                Property1Value *= Convert_To_Btu_p_lbm(Property1Units)

            Case propertyEnum.propertyEntropy
                Property1Value *= Convert_To_Btu_p_lbm_R(Property1Units)

            Case Else
                'Do not need any unit conversion.

        End Select

        ErrorFlag = 0

        Select Case Property1Type

            Case propertyEnum.propertyTemperature
                Var2Calc(CSng(Property1Value))

            Case propertyEnum.propertyEnthalpy, _
                 propertyEnum.propertyDensity, _
                 propertyEnum.propertySpecificVolume, _
                 propertyEnum.propertyEntropy, _
                 propertyEnum.propertyInternalEnergy
                ChempakLDBFromP_Any(Property1Type, Property1Value, ErrorFlag)

            Case Else
                'No conversion necessary

        End Select

        ' Any non-zero ErrorFlag from the solver counts as failure. The wait cursor is reset
        ' before the error text is returned.
        If ErrorFlag Then
            Cursor.Current = Cursors.Default
            CancelOp = True
            Return ("*** Error calculating properties")
        End If

        'No errors. Return empty error message
        CancelOp = False
        Return (Nothing)

    End Function

    ''' <summary>
    ''' Solves for the LDB fluid state whose property KnownStateType equals KnownValue. It brackets
    ''' the answer downward in PDel steps from the critical temperature, then refines by interpolation
    ''' between the bracket ends. ErrorFlag is Boolean here, so an Integer passed by the caller
    ''' receives -1 for True when VB copies it back.
    ''' </summary>
    Friend Sub ChempakLDBFromP_Any(ByVal KnownStateType As Integer, _
                                   ByVal KnownValue As Double, _
                                   ByRef ErrorFlag As Boolean)

        'Press = Pressure of fluid
        'PDel = Amount to change for first try
        'Eps = Tolerance (relative error allowed)
        'N = index on state
        'Check = local variable used to update PDel
        'MaxCount = # of times fluid property routing can be called

        Const PDel As Double = 10.0#
        Const Eps As Double = 0.00001
        Const MaxCount As Integer = 10000

        Dim Count As Long
        Dim Check As Double
        Dim result(3) As Double
        Dim downhill As Boolean
        Dim ans As Double
        Dim tempan As Double
        Dim rho As Double

        Dim Sens(3) As Double
        Dim N As Integer

        ErrorFlag = False

        ' State index 3 is passed to every property read in this routine.
        N = 3

        ' The search starts at the critical temperature. Sens(3) sits 1 below it and Sens(1) sits
        ' PDel = 10 below it, so a critical value of 500 gives a first pair of 499 and 490.
        Check = AFTGetPropertyResults(propertyEnum.propertyCriticalTemperature, N, True)
        Sens(3) = Check - 1.0#
        Var2Calc(CSng(Sens(3)))
        result(3) = AFTGetPropertyResults(KnownStateType, N, True)

        Sens(1) = Check - PDel
        Var2Calc(CSng(Sens(1)))
        result(1) = AFTGetPropertyResults(KnownStateType, N, True)

        ' downhill records whether the property is larger at the warmer end. That fixes which side
        ' of KnownValue each end of the bracket must lie on for the rest of the search.
        If result(3) > result(1) Then
            downhill = True
        Else
            downhill = False
        End If

        Count = 0
        ' Slides the pair down by 10 until result(1) passes KnownValue in the expected direction,
        ' for example 490/480, then 480/470. Each step sets the state once and reads the property
        ' once. The loop stops with an error after MaxCount steps, or when a step leaves the value
        ' unchanged.
        Do While Count <= MaxCount AndAlso Not (KnownValue > result(1) AndAlso downhill = True) AndAlso Not (KnownValue < result(1) AndAlso downhill = False)
            Count += 1
            result(3) = result(1)
            Sens(3) = Sens(1)
            Sens(1) = Sens(1) - PDel
            Var2Calc(CSng(Sens(1)))
            result(1) = AFTGetPropertyResults(KnownStateType, N, True)
            If Sens(3) = Sens(1) Then
                If EXE_Mode Then
                    ErrorFlag = True
                    Exit Sub
                Else
                    ErrorFlag = True
                    Exit Sub
                End If
            End If
        Loop
        If Count >= MaxCount Then
            If EXE_Mode Then
                ErrorFlag = True
                Exit Sub
            Else
                ErrorFlag = True
                Exit Sub
            End If
        End If

        ' Avg_S of the bracket ends gives the first refined trial; after that, Interpolate_Y gives
        ' each new trial from the current bracket.
        Sens(2) = Avg_S(Sens(1), Sens(3))
        Var2Calc(CSng(Sens(2)))
        result(2) = AFTGetPropertyResults(KnownStateType, N, True)

        tempan = Sens(2)
        ' Equal end values leave nothing to interpolate between, so the state stays at the first
        ' refined trial.
        If result(1) <> result(3) Then

            Count = 0
            Do
                Count += 1
                ans = tempan
                ' The new value replaces the bracket end on its own side of KnownValue, keeping
                ' KnownValue between result(1) and result(3).
                If (KnownValue > result(2) AndAlso downhill = True) OrElse (KnownValue < result(2) AndAlso downhill = False) Then
                    result(1) = result(2)
                    Sens(1) = Sens(2)
                Else
                    result(3) = result(2)
                    Sens(3) = Sens(2)
                End If
                Sens(2) = Interpolate_Y(KnownValue, result(3), result(1), Sens(3), Sens(1))
                tempan = Sens(2)
                Var2Calc(CSng(Sens(2)))
                result(2) = AFTGetPropertyResults(KnownStateType, N, True)
                rho = result(2)
            Loop While Count <= MaxCount AndAlso (Not (KnownValue = 0 OrElse Math.Abs((KnownValue - rho) / KnownValue) < Eps) OrElse Not (Math.Abs((tempan - ans) / tempan) < Eps))
            ' Convergence needs the property within relative Eps = 0.00001 of KnownValue (or
            ' KnownValue equal to 0), and a trial that moved by less than that fraction. A target
            ' of 200, for example, is met once the value is within 0.002.
            If Count >= MaxCount Then
                If EXE_Mode Then
                    ErrorFlag = True
                    Exit Sub
                Else
                    ErrorFlag = True
                    Exit Sub
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Converts both inputs, then sets the engine state according to the pair of types. Pressure
    ''' with temperature, and the saturation cases, call Var1Calc directly. Pressure, temperature or
    ''' a saturation flag paired with enthalpy, density, specific volume, entropy or internal energy
    ''' hands off to a search routine. Unlisted pairs make no engine call and still return success.
    ''' Nothing means success; otherwise error text returns with CancelOp True.
    ''' </summary>
    Friend Function CalculateFluidNonLDB(ByVal Property1Type As propertyEnum, _
                                         ByVal Property1Value As Double, _
                                         ByVal Property1Units As String, _
                                         ByVal Property2Type As propertyEnum, _
                                         ByVal Property2Value As Double, _
                                         ByVal Property2Units As String, _
                                         ByRef CancelOp As Boolean) As String

        'Calculates a fluid composed of either a single compound or a mixture
        'Property1 can be vapor quality

        Dim ErrorFlag As Integer

        Try
            ' Quality is reset to -1 first, clearing any quality an earlier call set. A failure
            ' here is shown, and the calculation still goes on.
            AFTSetQuality(-1)
        Catch ex As Exception
            ShowErrorMessage(ex, "AddInRoutines", "CalculateFluidNonLDB")
        End Try

        Select Case Property1Type

            Case propertyEnum.propertyPressure
                Property1Value = ConvertPressure(Property1Value, Property1Units, "")

            Case propertyEnum.propertyTemperature
                Property1Value = ConvertTemperature(Property1Value, Property1Units, "", False)

            Case propertyEnum.propertySaturatedLiquid
                ' A saturation flag sets quality 0 or 1 during conversion; the state call below
                ' then uses the -1 form of Var1Calc.
                AFTSetQuality(0)

            Case propertyEnum.propertySaturatedVapor
                AFTSetQuality(1)

            Case propertyEnum.propertyQuality
                ' Quality must lie between 0 and 100 percent. It is scaled and set on the engine
                ' here, before the state call further down.
                If Property1Value > 100 Or Property1Value < 0 Then
                    Cursor.Current = Cursors.Default
                    CancelOp = True
                    Return ("*** Error - Quality must be between 0 and 100")
                Else
                    Property1Value /= 100
                    AFTSetQuality(CSng(Property1Value))
                End If

            Case propertyEnum.propertyDensity
                Property1Value *= Convert_To_lbm_ft3(Property1Units)

            Case propertyEnum.propertySpecificVolume
                Property1Value *= Convert_To_ft3_lbm(Property1Units)

            Case propertyEnum.propertyEnthalpy, _
                 propertyEnum.propertyInternalEnergy
                Property1Value *= Convert_To_Btu_p_lbm(Property1Units)

            Case propertyEnum.propertyEntropy
                Property1Value *= Convert_To_Btu_p_lbm_R(Property1Units)

            Case Else
                'Do not need any unit conversion.

        End Select

        'Convert second property to Chempak Engine units

        Select Case Property2Type

            Case propertyEnum.propertyPressure
                Property2Value = ConvertPressure(Property2Value, Property2Units, "")

            Case propertyEnum.propertyTemperature
                Property2Value = ConvertTemperature(Property2Value, Property2Units, "", False)

            Case propertyEnum.propertySaturatedLiquid
                AFTSetQuality(0)

            Case propertyEnum.propertySaturatedVapor
                AFTSetQuality(1)

            Case propertyEnum.propertyQuality
                If Property2Value > 100 Or Property2Value < 0 Then
                    Cursor.Current = Cursors.Default
                    CancelOp = True
                    Return ("*** Error - Quality must be between 0 and 100")
                Else
                    Property2Value /= 100
                    AFTSetQuality(CSng(Property2Value))
                End If

            Case propertyEnum.propertyDensity
                Property2Value *= Convert_To_lbm_ft3(Property2Units)

            Case propertyEnum.propertySpecificVolume
                Property2Value *= Convert_To_ft3_lbm(Property2Units)

            Case propertyEnum.propertyEnthalpy, _
                 propertyEnum.propertyInternalEnergy
                Property2Value *= Convert_To_Btu_p_lbm(Property2Units)

            Case propertyEnum.propertyEntropy
                Property2Value *= Convert_To_Btu_p_lbm_R(Property2Units)

            Case Else
                'Do not need any unit conversion.

        End Select

        ErrorFlag = 0

        Select Case Property1Type

            Case propertyEnum.propertyPressure
                Select Case Property2Type
                    Case propertyEnum.propertyTemperature
                        ' Var1Calc takes pressure first and temperature second. The 0 form fixes
                        ' both. The -1 form, used here for every saturation pair, passes 0 for the
                        ' value that is not given.
                        Var1Calc(CSng(Property1Value), CSng(Property2Value), 0)
                        Exit Select
                    Case propertyEnum.propertyQuality, propertyEnum.propertySaturatedLiquid, propertyEnum.propertySaturatedVapor
                        Var1Calc(CSng(Property1Value), 0.0!, -1)
                        Exit Select
                    Case propertyEnum.propertyEnthalpy, propertyEnum.propertyDensity, propertyEnum.propertySpecificVolume, propertyEnum.propertyEntropy, propertyEnum.propertyInternalEnergy
                        ' ChempakFromP_Any takes the searched property first and the known
                        ' pressure last, so the arguments are reversed from the input order.
                        ChempakFromP_Any(Property2Type, Property2Value, Property1Value, ErrorFlag)
                        Exit Select
                End Select
            Case propertyEnum.propertyTemperature
                Select Case Property2Type
                    Case propertyEnum.propertyPressure
                        Var1Calc(CSng(Property2Value), CSng(Property1Value), 0)
                        Exit Select
                    Case propertyEnum.propertyQuality, propertyEnum.propertySaturatedLiquid, propertyEnum.propertySaturatedVapor
                        Var1Calc(0.0!, CSng(Property1Value), -1)
                        Exit Select
                    Case propertyEnum.propertyEnthalpy, propertyEnum.propertyDensity, propertyEnum.propertySpecificVolume, propertyEnum.propertyEntropy, propertyEnum.propertyInternalEnergy
                        ChempakFromT_Any(Property2Type, Property2Value, Property1Value, ErrorFlag)
                        Exit Select
                    ' Temperature paired with temperature has no action, so the engine state is
                    ' left untouched.
                    Case propertyEnum.propertyTemperature
                End Select
            Case propertyEnum.propertySaturatedLiquid, propertyEnum.propertySaturatedVapor
                Select Case Property2Type
                    Case propertyEnum.propertyPressure
                        Var1Calc(CSng(Property2Value), 0.0!, -1)
                        Exit Select
                    Case propertyEnum.propertyTemperature
                        Var1Calc(0.0!, CSng(Property2Value), -1)
                        Exit Select
                    Case propertyEnum.propertyEnthalpy, propertyEnum.propertyDensity, propertyEnum.propertySpecificVolume, propertyEnum.propertyEntropy, propertyEnum.propertyInternalEnergy
                        ChempakFromSAT_Any(Property2Type, Property2Value, ErrorFlag)
                        Exit Select
                End Select
            Case propertyEnum.propertyQuality
                Select Case Property2Type
                    Case propertyEnum.propertyPressure
                        Var1Calc(CSng(Property2Value), 0.0!, -1)
                        ' Quality was first set during conversion and is applied again after this
                        ' saturation state call.
                        AFTSetQuality(CSng(Property1Value))
                        Exit Select
                    Case propertyEnum.propertyTemperature
                        Var1Calc(0.0!, CSng(Property2Value), -1)
                        AFTSetQuality(CSng(Property1Value))
                        Exit Select
                End Select
            ' With the searched property first, the roles are swapped relative to the rows above,
            ' but the same solvers are called.
            Case propertyEnum.propertyEnthalpy, propertyEnum.propertyDensity, propertyEnum.propertySpecificVolume, propertyEnum.propertyEntropy, propertyEnum.propertyInternalEnergy
                Select Case Property2Type
                    Case propertyEnum.propertyPressure
                        ChempakFromP_Any(Property1Type, Property1Value, Property2Value, ErrorFlag)
                        Exit Select
                    Case propertyEnum.propertyTemperature
                        ChempakFromT_Any(Property1Type, Property1Value, Property2Value, ErrorFlag)
                        Exit Select
                    Case propertyEnum.propertySaturatedLiquid, propertyEnum.propertySaturatedVapor
                        ChempakFromSAT_Any(Property1Type, Property1Value, ErrorFlag)
                        Exit Select
                End Select
            Case Else
                'No conversion necessary

        End Select

        If ErrorFlag Then
            Cursor.Current = Cursors.Default
            CancelOp = True
            Return ("*** Error calculating properties")
        End If

        'No errors. Return empty error message
        CancelOp = False
        Return (Nothing)

    End Function

    ''' <summary>
    ''' Given a pressure, finds the temperature at which the KnownStateType property equals
    ''' KnownValue; soln() holds temperatures. It first reads the index-0 and index-1 saturated
    ''' values, which the quality formula maps to quality 0 and 1. A value between them sets a
    ''' quality and stops. Otherwise it steps temperature away from saturation in increments of PDel
    ''' = 10 until the target is bracketed, then narrows the bracket with Avg_S trials.
    ''' </summary>
    Friend Sub ChempakFromP_Any(ByVal KnownStateType As Integer, _
                                ByVal KnownValue As Double, _
                                ByVal PKnown As Double, _
                                ByRef ErrorFlag As Integer)

        'PKnown = Known Pressure
        'KnownValue = Some Property
        '
        'TEMP1 = Low Temperature
        'TEMP3 = High Temperature
        'TEMP2 = Mid  Temperature
        'ANS2 = Mid  Property  ANS2 = (
        'TKnown
        '
        'SOLN1 = Low Property Value
        'SOLN2 = Mid Property Value
        'SOLN3 = High Property Value
        'RESULT1 = Low PropTempResult
        'RESULT2 = Mid PropTempResult
        'RESULT3 = High PropTempResult
        '
        'PDel = Amount to change for first try
        'Eps = Tolerance (relative error allowed)
        'N = index on state
        'MaxCount = # of times fluid property routing can be called

        Const PDel As Double = 10.0#
        Const Eps As Double = 0.00001
        Const MaxCount As Integer = 10000

        Dim downhill As Boolean
        Dim Count As Long
        Dim soln(3) As Double
        Dim result(3) As Double
        Dim minprop As Double
        Dim ans As Double
        Dim tempan As Double
        Dim rho As Double

        Const TestVer As Double = 0.999999

        Dim Quality As Double

        ErrorFlag = 0

        Dim TempSat As Double
        Dim PropSat1 As Double
        Dim PropSat2 As Double

        If IsLDBFluid(WorkingFluidObj) Then

        Else
            Var1Calc(CSng(PKnown), 0.0F, -1)
            TempSat = AFTGetPropertyResults(propertyEnum.propertyTemperature, 0, False)

        End If

        PropSat1 = AFTGetPropertyResults(KnownStateType, 0, False)
        PropSat2 = AFTGetPropertyResults(KnownStateType, 1, False)

        ' TestVer = 0.999999 widens the two-phase band by about one part in a million on each
        ' side, so a value sitting on a saturated value still counts as two-phase. With saturated
        ' values 100 and 1000, KnownValue 325 gives (100 - 325) / (100 - 1000) = 0.25. The two
        ' branches cover either order of the saturated values.
        If KnownValue <= PropSat1 / TestVer AndAlso KnownValue >= TestVer * PropSat2 Then
            Quality = (PropSat1 - KnownValue) / (PropSat1 - PropSat2)
            AFTSetQuality(CSng(Quality))
            Exit Sub
        ElseIf KnownValue >= TestVer * PropSat1 AndAlso KnownValue <= PropSat2 / TestVer Then
            Quality = (PropSat1 - KnownValue) / (PropSat1 - PropSat2)
            AFTSetQuality(CSng(Quality))
            Exit Sub
        End If

        ' The first trial sits PDel below the saturation temperature, or at 90% of it when that
        ' temperature is 20 or less: 300 gives 290, and 15 gives 13.5.
        If TempSat > 2.0# * PDel Then
            soln(1) = TempSat - PDel
        Else
            soln(1) = 0.9 * TempSat
        End If
        Var1Calc(CSng(PKnown), CSng(soln(1)), 0)
        ' The quality is used as the state index for the next read of the property at
        ' this trial point.
        Dim Quality1 As Integer = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))

        result(1) = AFTGetPropertyResults(KnownStateType, Quality1, False)

        ' minprop becomes the saturated value nearest KnownValue, the edge of the band on
        ' KnownValue's side. It stands in for the property at TempSat when the bracket is closed
        ' at the saturation point.
        If KnownValue > PropSat2 AndAlso PropSat2 > PropSat1 Then
            minprop = PropSat2
        ElseIf KnownValue < PropSat1 AndAlso PropSat1 < PropSat2 Then
            minprop = PropSat1
        ElseIf KnownValue > PropSat2 AndAlso PropSat2 < PropSat1 Then
            minprop = PropSat1
        ElseIf KnownValue < PropSat1 AndAlso PropSat1 > PropSat2 Then
            minprop = PropSat2
        End If

        ' downhill is False when the trial below saturation lies above both saturated values, and
        ' True when it lies below both. A trial between them leaves downhill at its default of
        ' False.
        If result(1) > PropSat2 AndAlso result(1) > PropSat1 Then
            downhill = False
        ElseIf result(1) < PropSat2 AndAlso result(1) < PropSat1 Then
            downhill = True
        End If

        Count = 0

        ' If KnownValue lies beyond the band on the side the sub-saturation trial does not reach,
        ' the answer is above saturation and the search walks upward. Otherwise it walks downward
        ' from just below saturation.
        If (KnownValue > PropSat2 AndAlso KnownValue > PropSat1 AndAlso downhill = True) OrElse _
            (KnownValue < PropSat2 AndAlso KnownValue < PropSat1 AndAlso downhill = False) Then
            'Already above superheat curve. Just need to walk upward waiting for temperature
            'to be inside the two curves.

            soln(1) = TempSat + 0.0001

            ' The upward walk starts 0.0001 above TempSat with a window PDel wide. Each pass moves
            ' the window up by 10 until result(3) passes KnownValue.
            soln(3) = soln(1) + PDel
            soln(2) = Avg_S(soln(1), soln(3))

            Var1Calc(CSng(PKnown), CSng(soln(1)), 0)
            Quality1 = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))
            result(1) = AFTGetPropertyResults(KnownStateType, Quality1, False)

            Var1Calc(CSng(PKnown), CSng(soln(2)), 0)
            Quality1 = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))
            result(2) = AFTGetPropertyResults(KnownStateType, Quality1, False)

            Var1Calc(CSng(PKnown), CSng(soln(3)), 0)
            Quality1 = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))
            result(3) = AFTGetPropertyResults(KnownStateType, Quality1, False)

            Do While Count <= MaxCount AndAlso Not (KnownValue < result(3) AndAlso downhill = True) AndAlso Not (KnownValue > result(3) AndAlso downhill = False)
                Count += 1
                result(1) = result(3)
                soln(1) = soln(3)
                soln(3) = soln(3) + PDel

                Var1Calc(CSng(PKnown), CSng(soln(3)), 0)
                Quality1 = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))
                result(3) = AFTGetPropertyResults(KnownStateType, Quality1, False)
                If ErrorFlag > 0 Then
                    If EXE_Mode Then
                        Exit Sub
                    Else
                        Exit Sub
                    End If
                End If
                ' A step that no longer changes the trial value ends the search with ErrorFlag -1.
                ' Both branches store -1, because True converts to -1 in an Integer.
                If soln(3) = soln(1) Then

                    If EXE_Mode Then
                        ErrorFlag = -1
                        Exit Sub
                    Else
                        ErrorFlag = True
                        Exit Sub
                    End If

                End If
            Loop
        Else
            'Already below the vapor curve. Just walk down waiting for temperature
            'to be between the two curves.

            soln(3) = TempSat - 0.0001

            ' The downward walk starts 0.0001 below TempSat. The lower end drops by PDel, or to
            ' 90% once the upper end is 20 or less, and is kept above 0.
            If soln(3) > 2.0 * PDel Then
                soln(1) = soln(3) - PDel
            Else
                soln(1) = 0.9 * soln(3)
            End If
            If soln(1) <= 0.0# Then
                soln(1) = 0.01
            End If

            Var1Calc(CSng(PKnown), CSng(soln(1)), 0)
            Quality1 = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))
            result(1) = AFTGetPropertyResults(KnownStateType, Quality1, False)

            Var1Calc(CSng(PKnown), CSng(soln(3)), 0)
            Quality1 = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))
            result(3) = AFTGetPropertyResults(KnownStateType, Quality1, False)

            ' If KnownValue already lies between the point just below saturation and the
            ' saturation line, the bracket becomes that point and TempSat itself, with minprop as
            ' the value at TempSat, and the walk is skipped.
            If (KnownValue > result(3) AndAlso downhill = True) OrElse (KnownValue < result(3) AndAlso downhill = False) Then
                result(1) = result(3)
                soln(1) = soln(3)
                result(3) = minprop
                soln(3) = TempSat
                GoTo SearchLevel
            End If
            '    PKnown = Pressure
            '    KnownValue = some property
            '
            '    TEMP1 = Low Temperature
            '    TEMP3 = High Temperature
            '    TEMP2 = Mid  Temperature
            '
            '    SOLN1 = Low Property Value
            '    SOLN2 = Mid Property Value
            '    SOLN3 = High Property Value
            '    RESULT1 = Low PropTempResult
            '    RESULT2 = Mid PropTempResult
            '    RESULT3 = High PropTempResult
            Do While Count <= MaxCount AndAlso Not (KnownValue > result(1) AndAlso downhill = True) AndAlso Not (KnownValue < result(1) AndAlso downhill = False)
                ' Each pass moves the upper end to the old lower end and picks a new lower end by
                ' the same rule. Starting from 30, that gives 20, then 18, then 16.2.
                Count += 1
                result(3) = result(1)
                soln(3) = soln(1)

                If soln(3) > 2.0 * PDel Then
                    soln(1) = soln(3) - PDel
                Else
                    soln(1) = 0.9 * soln(3)
                End If

                If soln(1) <= 0 Then
                    soln(1) = 0.0001
                End If
                Var1Calc(CSng(PKnown), CSng(soln(1)), 0)
                Quality1 = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))
                result(1) = AFTGetPropertyResults(KnownStateType, Quality1, False)

                If soln(3) = soln(1) Then
                    If EXE_Mode Then
                        ErrorFlag = -1
                        Exit Sub
                    Else
                        ErrorFlag = True
                        Exit Sub
                    End If
                End If
            Loop
        End If
SearchLevel:
        ' Count reaches MaxCount only when a walk ran out of steps. The jump from the shortcut
        ' above arrives with Count still 0.
        If Count >= MaxCount Then
            If EXE_Mode Then
                ErrorFlag = -1
                Exit Sub
            Else
                ErrorFlag = True
                Exit Sub
            End If
        End If

        soln(2) = Avg_S(soln(1), soln(3))
        Var1Calc(CSng(PKnown), CSng(soln(2)), 0)
        Quality1 = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))
        result(2) = AFTGetPropertyResults(KnownStateType, Quality1, False)

        tempan = soln(2)
        ' Each pass replaces the bracket end on the same side of KnownValue as the newest trial
        ' and takes the next trial from Avg_S of the ends. It stops when both the property error
        ' and the change in trial temperature fall below relative Eps, or after MaxCount passes.
        If result(1) <> result(3) Then
            Count = 0
            Do
                Count += 1
                ans = tempan
                If (KnownValue > result(2) AndAlso downhill = True) OrElse (KnownValue < result(2) AndAlso downhill = False) Then
                    result(1) = result(2)
                    soln(1) = soln(2)
                Else
                    result(3) = result(2)
                    soln(3) = soln(2)
                End If
                soln(2) = Avg_S(soln(1), soln(3))
                tempan = soln(2)
                Var1Calc(CSng(PKnown), CSng(soln(2)), 0)
                Quality1 = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))
                result(2) = AFTGetPropertyResults(KnownStateType, Quality1, False)
                rho = result(2)

            Loop While Count <= MaxCount AndAlso (Not (KnownValue = 0 OrElse Math.Abs((KnownValue - rho) / KnownValue) < Eps) OrElse Not (Math.Abs((tempan - ans) / tempan) < Eps))
            ' Running out of passes sets ErrorFlag -1. Otherwise the engine is left at the last
            ' trial state.
            If Count >= MaxCount Then
                ErrorFlag = -1
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mirrors ChempakFromP_Any with temperature known and pressure sought: soln() holds pressures,
    ''' and the saturation point is the saturation pressure at TKnown. The two-phase test uses
    ''' strict inequalities with no TestVer margin, so a value exactly equal to a saturated value
    ''' goes on to the search.
    ''' </summary>
    Friend Sub ChempakFromT_Any(ByVal KnownStateType As Integer, _
                                ByVal KnownValue As Double, _
                                ByVal TKnown As Double, _
                                ByRef ErrorFlag As Integer)

        '    TKnown = Known temperature
        '    KnownValue = some property
        '
        '    PRESS1 = Low Pressure
        '    PRESS3 = High Pressure
        '    PRESS2 = Mid  Pressure
        '    ANS2 = Mid  Property  ANS2 = (
        '
        '    SOLN1 = Low Property Value
        '    SOLN2 = Mid Property Value
        '    SOLN3 = High Property Value
        '    RESULT1 = Low PropTempResult
        '    RESULT2 = Mid PropTempResult
        '    RESULT3 = High PropTempResult
        '
        '    PDel = Amount to change for first try
        '    Eps = Tolerance (relative error allowed)
        '    N = index On state
        '    MaxCount = # Of times fluid property routing can be called

        Const PDel As Double = 10.0#
        Const Eps As Double = 0.00001
        Const MaxCount As Integer = 10000

        Dim downhill As Boolean
        Dim Count As Long
        Dim soln(3) As Double
        Dim result(3) As Double
        Dim minprop As Double
        Dim ans As Double
        Dim tempan As Double
        Dim rho As Double

        Dim Quality As Double

        ErrorFlag = 0

        Dim TempSatPres As Double
        Dim PropSat1 As Double
        Dim PropSat2 As Double

        If IsLDBFluid(WorkingFluidObj) Then

        Else

            Var1Calc(0.0F, CSng(TKnown), -1)
            TempSatPres = AFTGetPropertyResults(propertyEnum.propertyPressure, 0, False)

        End If

        PropSat1 = AFTGetPropertyResults(KnownStateType, 0, False)
        PropSat2 = AFTGetPropertyResults(KnownStateType, 1, False)

        If KnownValue < PropSat1 AndAlso KnownValue > PropSat2 Then
            Quality = (PropSat1 - KnownValue) / (PropSat1 - PropSat2)
            AFTSetQuality(CSng(Quality))
            Exit Sub
        ElseIf KnownValue > PropSat1 AndAlso KnownValue < PropSat2 Then
            Quality = (PropSat1 - KnownValue) / (PropSat1 - PropSat2)
            AFTSetQuality(CSng(Quality))
            Exit Sub
        End If

        ' The first trial pressure is PDel below saturation, or 90% of it when saturation is 20 or
        ' less, so 150 gives 140.
        If TempSatPres > 2.0 * PDel Then
            soln(1) = TempSatPres - PDel
        Else
            soln(1) = 0.9 * TempSatPres
        End If

        Var1Calc(CSng(soln(1)), CSng(TKnown), 0)
        Dim Quality1 As Integer = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))
        result(1) = AFTGetPropertyResults(KnownStateType, Quality1, False)

        ' As in ChempakFromP_Any, minprop takes the saturated value nearest KnownValue and stands
        ' in for the property at the saturation pressure when the bracket closes there.
        If KnownValue > PropSat2 AndAlso PropSat2 > PropSat1 Then
            minprop = PropSat2
        ElseIf KnownValue < PropSat1 AndAlso PropSat1 < PropSat2 Then
            minprop = PropSat1
        ElseIf KnownValue > PropSat2 AndAlso PropSat2 < PropSat1 Then
            minprop = PropSat1
        ElseIf KnownValue < PropSat1 AndAlso PropSat1 > PropSat2 Then
            minprop = PropSat2
        End If

        ' downhill is classified from the trial below the saturation pressure; a trial inside the
        ' band leaves it False.
        If result(1) > PropSat2 AndAlso result(1) > PropSat1 Then
            downhill = False
        ElseIf result(1) < PropSat2 AndAlso result(1) < PropSat1 Then
            downhill = True
        End If

        Count = 0

        If (KnownValue > PropSat2 AndAlso KnownValue > PropSat1 AndAlso downhill = True) OrElse _
            (KnownValue < PropSat2 AndAlso KnownValue < PropSat1 AndAlso downhill = False) Then
            'Already above superheat curve. Just need to walk upward waiting for temperature
            'to be inside the two curves.

            soln(1) = TempSatPres + 0.0001

            ' The upward walk starts just above the saturation pressure and raises the pressure
            ' window by PDel until result(3) passes KnownValue.
            soln(3) = soln(1) + PDel
            soln(2) = Avg_S(soln(1), soln(3))

            Var1Calc(CSng(soln(1)), CSng(TKnown), 0)
            Quality1 = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))
            result(1) = AFTGetPropertyResults(KnownStateType, Quality1, False)

            Var1Calc(CSng(soln(2)), CSng(TKnown), 0)
            Quality1 = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))
            result(2) = AFTGetPropertyResults(KnownStateType, Quality1, False)

            Var1Calc(CSng(soln(3)), CSng(TKnown), 0)
            Quality1 = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))
            result(3) = AFTGetPropertyResults(KnownStateType, Quality1, False)

            Do While Count <= MaxCount AndAlso Not (KnownValue < result(3) AndAlso downhill = True) AndAlso Not (KnownValue > result(3) AndAlso downhill = False)
                Count += 1
                result(1) = result(3)
                soln(1) = soln(3)
                soln(3) = soln(3) + PDel
                Var1Calc(CSng(soln(3)), CSng(TKnown), 0)
                Quality1 = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))
                result(3) = AFTGetPropertyResults(KnownStateType, Quality1, False)
                If ErrorFlag > 0 Then
                    If EXE_Mode Then
                        Exit Sub
                    Else
                        Exit Sub
                    End If
                End If
                If soln(3) = soln(1) Then

                    If EXE_Mode Then
                        ErrorFlag = -1
                        Exit Sub
                    Else
                        ErrorFlag = True
                        Exit Sub
                    End If

                End If
            Loop
        Else
            'Already below the vapor curve. Just walk down waiting for temperature
            'to be between the two curves.

            soln(3) = TempSatPres - 0.0001

            ' The downward walk in pressure uses the same PDel-or-90% rule and the same floor
            ' above 0 as the temperature search.
            If soln(3) > 2.0 * PDel Then
                soln(1) = soln(3) - PDel
            Else
                soln(1) = 0.9 * soln(3)
            End If
            If soln(1) <= 0.0# Then
                soln(1) = 0.01
            End If
            Var1Calc(CSng(soln(1)), CSng(TKnown), 0)
            Quality1 = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))
            result(1) = AFTGetPropertyResults(KnownStateType, Quality1, False)

            Var1Calc(CSng(soln(3)), CSng(TKnown), 0)
            Quality1 = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))
            result(3) = AFTGetPropertyResults(KnownStateType, Quality1, False)

            ' If the target already lies between the point just below the saturation pressure and
            ' saturation itself, the bracket closes there with minprop, and the walk is skipped.
            If (KnownValue > result(3) AndAlso downhill = True) OrElse (KnownValue < result(3) AndAlso downhill = False) Then
                result(1) = result(3)
                soln(1) = soln(3)
                result(3) = minprop
                soln(3) = TempSatPres
                GoTo SearchLevel
            End If

            Do While Count <= MaxCount AndAlso Not (KnownValue > result(1) AndAlso downhill = True) AndAlso Not (KnownValue < result(1) AndAlso downhill = False)
                Count += 1
                result(3) = result(1)
                soln(3) = soln(1)

                If soln(3) > 2.0 * PDel Then
                    soln(1) = soln(3) - PDel
                Else
                    soln(1) = 0.9 * soln(3)
                End If

                If soln(1) <= 0 Then
                    soln(1) = 0.0001
                End If
                Var1Calc(CSng(soln(1)), CSng(TKnown), 0)
                Quality1 = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))

                result(1) = AFTGetPropertyResults(KnownStateType, Quality1, False)
                If soln(3) = soln(1) Then
                    If EXE_Mode Then
                        ErrorFlag = -1
                        Exit Sub
                    Else
                        ErrorFlag = True
                        Exit Sub
                    End If
                End If

            Loop
        End If
SearchLevel:
        ' Count is at MaxCount only after an exhausted walk. Both branches store -1.
        If Count >= MaxCount Then
            If EXE_Mode Then
                ErrorFlag = -1
                Exit Sub
            Else
                ErrorFlag = True
                Exit Sub
            End If
        End If
        soln(2) = Avg_S(soln(1), soln(3))
        Var1Calc(CSng(soln(2)), CSng(TKnown), 0)
        Quality1 = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))
        result(2) = AFTGetPropertyResults(KnownStateType, Quality1, False)

        tempan = soln(2)
        ' Refinement works as in ChempakFromP_Any, but each trial varies the pressure at the fixed
        ' TKnown.
        If result(1) <> result(3) Then
            Count = 0
            Do
                Count += 1
                ans = tempan
                If (KnownValue > result(2) AndAlso downhill = True) OrElse (KnownValue < result(2) AndAlso downhill = False) Then
                    result(1) = result(2)
                    soln(1) = soln(2)
                Else
                    result(3) = result(2)
                    soln(3) = soln(2)
                End If
                soln(2) = Avg_S(soln(1), soln(3))
                tempan = soln(2)
                Var1Calc(CSng(soln(2)), CSng(TKnown), 0)
                Quality1 = CInt(AFTGetPropertyResults(propertyEnum.propertyQuality, 0, False))
                result(2) = AFTGetPropertyResults(KnownStateType, Quality1, False)
                rho = result(2)

            Loop While Count <= MaxCount AndAlso (Not (KnownValue = 0 OrElse Math.Abs((KnownValue - rho) / KnownValue) < Eps) OrElse Not (Math.Abs((tempan - ans) / tempan) < Eps))
            If Count >= MaxCount Then
                If EXE_Mode Then
                    ErrorFlag = -1
                    Exit Sub
                Else
                    ErrorFlag = True
                    Exit Sub
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Finds the saturation pressure at which the KnownStateType property on one saturated branch
    ''' equals KnownValue. It starts at the critical pressure, steps pressure down by rdangle = 10
    ''' until the target is bracketed, then refines with Avg_S trials. Density1 holds the value of
    ''' whichever property is being matched, not only density.
    ''' </summary>
    Friend Sub ChempakFromSAT_Any(ByVal KnownStateType As Integer, _
                                  ByVal KnownValue As Double, _
                                  ByRef ErrorFlag As Integer)

        ' CALC PROPERTIES OF
        'A FLUID AT THE SAT LIQ LINE
        'FOR PROPERTIES SUCH AS H,S,A,DENS,SPVOL,OR U
        'P = PRESSURE
        'H   = ENTHALPY;    S  = ENTROPY;      SPV = SPECIFIC VOLUME;
        'C   = SPEED OF SOUND;        DENS = DENSITY;         U = INTERNAL ENERGY.

        Const MaxCount As Integer = 10000

        Dim Eps As Double = 0.00001 'The termination tolerance for the relative change in the property and in the solution
        Dim P1 As Double
        Dim P2 As Double
        Dim PKnown As Double
        Dim soln(3) As Double
        Dim result(3) As Double
        Dim downhill As Boolean
        Dim Density1 As Double
        Dim Count As Long
        Dim rho As Double              'An abbreviation for the density
        Dim ans As Double


        Const rdangle As Double = 10

        'rdangle converts pressure into
        'SAT angle to speed calculations up.
        'calibrated from oil.  There probably
        'exists a theoretical justification
        'for a better conversion equation, but I
        'do not have it.


        ErrorFlag = 0

        If IsLDBFluid(WorkingFluidObj) Then

        Else

            ' The top of the search is the critical pressure, and Density1 takes the index-0
            ' saturated value there.
            PKnown = AFTGetPropertyResults(propertyEnum.propertyCriticalPressure, 0, False)

            Var1Calc(CSng(PKnown), 0.0F, -1)
            'Using temperature of saturation rather than pressure,
            'it is still good for all fluids, including supercrits.
            Density1 = AFTGetPropertyResults(KnownStateType, 0, False)

        End If
        'Set rho to desired property.  Now set temperature
        'guess two to 30 degrees above density one.  This
        'will lengthen running time, but is necessary due
        'to difficult supercrit liquid computation.

        Var1Calc(CSng(0.95 * PKnown), 0.0F, -1)
        ' At 95% of the critical pressure, both saturated values are read to see which branch is
        ' larger.
        P1 = AFTGetPropertyResults(KnownStateType, 0, False)
        P2 = AFTGetPropertyResults(KnownStateType, 1, False)

        Dim IndexState As Integer
        ' IndexState picks the branch the search reads. If branch 0 is larger at 95% and
        ' KnownValue is above the critical-point value, branch 0 is used, otherwise branch 1; the
        ' choice flips when branch 1 is larger.
        If P1 > P2 Then
            If KnownValue > Density1 Then
                IndexState = 0
            Else
                IndexState = 1
            End If
        Else
            If KnownValue > Density1 Then
                IndexState = 1
            Else
                IndexState = 0
            End If
        End If

        soln(3) = PKnown
        result(3) = Density1

        ' The first bracket runs from the critical pressure down to 10 below it. Each pass shifts
        ' it down by 10 with a floor of 0.0001, so a critical pressure of 600 gives 600/590, then
        ' 590/580.
        soln(1) = soln(3) - rdangle
        Var1Calc(CSng(soln(1)), 0.0F, -1)
        result(1) = AFTGetPropertyResults(KnownStateType, IndexState, False)


        If result(3) > result(1) Then
            downhill = True
        Else
            downhill = False
        End If

        Count = 0
        Do While Count <= MaxCount AndAlso Not (KnownValue > result(1) AndAlso downhill = True) AndAlso Not (KnownValue < result(1) AndAlso downhill = False)
            Count += 1
            result(3) = result(1)
            soln(3) = soln(1)
            soln(1) = soln(3) - rdangle
            If soln(1) <= 0.0# Then
                soln(1) = 0.0001
            End If
            Var1Calc(CSng(soln(1)), 0.0F, -1)
            result(1) = AFTGetPropertyResults(KnownStateType, IndexState, False)
        Loop
        ' This routine fails only when Count exceeds MaxCount, one pass later than the >= tests in
        ' the other two solvers.
        If Count > MaxCount Then
            If EXE_Mode Then
                ErrorFlag = -1
                Exit Sub
            Else
                ErrorFlag = True
                Exit Sub
            End If
        End If

        soln(2) = Avg_S(soln(1), soln(3))
        Var1Calc(CSng(soln(2)), 0.0F, -1)
        result(2) = AFTGetPropertyResults(KnownStateType, IndexState, False)

        Dim tempan As Double = soln(2)
        ' Refinement reads the chosen branch at each trial pressure and stops on the same two
        ' relative-Eps tests as the other solvers.
        If result(1) <> result(3) Then

            Count = 0
            Do

                Count += 1
                ans = tempan
                If (KnownValue > result(2) AndAlso downhill = True) OrElse (KnownValue < result(2) AndAlso downhill = False) Then
                    result(1) = result(2)
                    soln(1) = soln(2)
                Else
                    result(3) = result(2)
                    soln(3) = soln(2)
                End If
                soln(2) = Avg_S(soln(1), soln(3))
                tempan = soln(2)
                Var1Calc(CSng(soln(2)), 0.0F, -1)
                result(2) = AFTGetPropertyResults(KnownStateType, IndexState, False)
                rho = result(2)
            Loop While Count <= MaxCount AndAlso (Not (KnownValue = 0 OrElse Math.Abs((KnownValue - rho) / KnownValue) < Eps) OrElse Not (Math.Abs((tempan - ans) / tempan) < Eps))
            If Count > MaxCount Then
                If EXE_Mode Then
                    ErrorFlag = -1
                    Exit Sub
                Else
                    ErrorFlag = True
                    Exit Sub
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Converts an engine result to the user's preferred units, chosen through PropOutputParams for
    ''' the property; properties without units keep an empty unit string. Pressure-type and
    ''' temperature values go through the converters from an empty source unit, and other quantities
    ''' are multiplied by a factor. Types with no Case are returned unchanged apart from the demo
    ''' factor.
    ''' </summary>
    Friend Function GetResultsInUserUnits(ByVal PropertyValue As Double, ByVal PropertyType As propertyEnum) As Double

        Dim outUnits As String

        outUnits = ""

        ' UnitType 30 reads the temperature unit, the same one SetupWorkingFluid copies into
        ' TemperatureUnits. Properties without units convert with an empty unit string.
        If PropOutputParams(PropertyType).UsesUnits Then
            If PropOutputParams(PropertyType).UnitType = 30 Then
                outUnits = ParameterData.PreferredUnits(unitCategory.UTemperature)
            Else
                outUnits = ParameterData.PreferredUnits(PropOutputParams(PropertyType).UnitType)
            End If
        End If

        Select Case PropertyType

            Case propertyEnum.propertyPressure, _
                 propertyEnum.propertyBulkModulus, _
                 propertyEnum.propertyVaporPressure, _
                 propertyEnum.propertyCriticalPressure
                PropertyValue = ConvertPressure(PropertyValue, "", outUnits)

            Case propertyEnum.propertyTemperature, _
                 propertyEnum.propertyTempSat, _
                 propertyEnum.propertyCriticalTemperature
                PropertyValue = ConvertTemperature(PropertyValue, "", outUnits, False)

            Case propertyEnum.propertyDensity
                PropertyValue = PropertyValue * Convert_From_lbm_ft3(outUnits)

            Case propertyEnum.propertySpecificVolume
                PropertyValue = PropertyValue * Convert_From_ft3_lbm(outUnits)

            Case propertyEnum.propertyEnthalpy, _
                 propertyEnum.propertyInternalEnergy
                PropertyValue = PropertyValue * Convert_From_Btu_p_lbm(outUnits)

            Case propertyEnum.propertyEntropy, _
                 propertyEnum.propertyCp, _
                 propertyEnum.propertyCv
                PropertyValue = PropertyValue * Convert_From_Btu_p_lbm_R(outUnits)

            Case propertyEnum.propertyViscosity
                PropertyValue = PropertyValue * Convert_From_lbm_p_sec_ft(outUnits)

            Case propertyEnum.propertyThermalConductivity
                PropertyValue = PropertyValue * Convert_From_Btu_p_hr_ft_R(outUnits)

            Case propertyEnum.propertySonicVelocity
                PropertyValue = PropertyValue * Convert_From_FPS(outUnits)

            Case propertyEnum.propertyKinematicViscosity
                PropertyValue = PropertyValue * Convert_From_Centistoke(outUnits)

            Case propertyEnum.propertySurfaceTension
                PropertyValue = PropertyValue * Convert_From_Dynes_p_cm(outUnits)

            Case propertyEnum.propertyBeta
                ' Beta is divided by ConvertTemperature of 1.0 into the temperature unit that
                ' ChangeBetaUnitsToTemperature derives from outUnits.
                PropertyValue = PropertyValue / ConvertTemperature(1.0, "", ChangeBetaUnitsToTemperature(outUnits), False)

            Case propertyEnum.propertyTSuperSub
                ' Superheat or subcooling is scaled by ConvertTemperature of 1.0 with its last
                ' argument True, the only call in this routine that passes True.
                PropertyValue = PropertyValue * ConvertTemperature(1.0, "", outUnits, True)

        End Select

        ' On demo runs, every result is multiplied by a factor from GetRandomMultiplier(0.25,
        ' 4.0).
        If DemoType > 0 Then
            PropertyValue = PropertyValue * GetRandomMultiplier(0.25, 4.0)
        End If

        Return (PropertyValue)

    End Function

    ''' <summary>
    ''' Writes each fluid as "Fluid[i]" from BuildData, then the count and the mixture basis. An
    ''' empty or Nothing array writes count 0 and basis 1. Entries beyond a smaller new count stay
    ''' on the sheet but are never read, because LoadFluidsFromWorksheet reads only the stored
    ''' count.
    ''' </summary>
    Friend Sub SaveFluidsToWorksheet(ByVal sheet As Object, ByVal fluidArray() As CFluid)

        Dim i As Integer

        Try

            If sheet.Type <> Excel.XlSheetType.xlWorksheet Then
                Exit Sub
            End If

            If fluidArray IsNot Nothing AndAlso fluidArray.Length > 0 Then
                For i = 0 To fluidArray.Length - 1
                    SetCustomProperty(sheet, "Fluid[" & i.ToString & "]", fluidArray(i).BuildData())
                Next i
                SetCustomProperty(sheet, "Fluid Count", fluidArray.Length)
                SetCustomProperty(sheet, "Mixture Basis", MixtureBasis)
            Else
                SetCustomProperty(sheet, "Fluid Count", 0)
                SetCustomProperty(sheet, "Mixture Basis", 1)
            End If

        Catch ex As Exception
            ShowErrorMessage(ex, "AddInRoutines", "SaveFluidsToWorksheet")
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the fluid array from the sheet's properties. A missing or zero count gives Nothing,
    ''' and a missing "Fluid[i]" leaves a new, unparsed CFluid in that slot. NumFluids and
    ''' MixtureBasis are typed variables passed to an Object parameter, so the stored values are
    ''' converted on return. A chart sheet leaves the array untouched.
    ''' </summary>
    Friend Sub LoadFluidsFromWorksheet(ByVal sheet As Object, _
                                       ByRef fluidArray() As CFluid)

        Dim NumFluids As Integer
        Dim FluidString As String
        Dim i As Integer
        Dim status As Boolean

        Try

            If sheet.Type <> Excel.XlSheetType.xlWorksheet Then
                Exit Sub
            End If

            NumFluids = 0
            GetCustomProperty(sheet, "Fluid Count", NumFluids)

            If NumFluids = 0 Then
                fluidArray = Nothing
                Exit Sub
            End If

            ReDim fluidArray(NumFluids - 1)

            For i = 0 To NumFluids - 1

                fluidArray(i) = New CFluid()

                FluidString = ""
                If GetCustomProperty(sheet, "Fluid[" & i.ToString & "]", FluidString) Then
                    fluidArray(i).ParseData(FluidString)
                End If

            Next i

            ' When the basis property is absent, MixtureBasis keeps its old value until the
            ' fallback below sets mass fraction.
            status = GetCustomProperty(sheet, "Mixture Basis", MixtureBasis)
            If status = False Then
                'This is not a fatal error, but we will use a default in case of failure.
                MixtureBasis = mixtureBasisType.basisMassFraction
            End If

        Catch ex As Exception
            ShowErrorMessage(ex, "AddInRoutines", "LoadFluidsFromWorksheet")
        End Try

    End Sub

    ''' <summary>
    ''' Reads legacy fluids from the data sheet: F2 holds the mixture basis, F3 the fluid count, and
    ''' each row from F4 down holds one tab-separated fluid string, so fluid i is in row 4 + i. A
    ''' blank row stops the reading and leaves the remaining slots Nothing. The result is then
    ''' written to every other worksheet.
    ''' </summary>
    Friend Sub LoadFluidsFromOldVersion(ByVal Wb As Microsoft.Office.Interop.Excel.Workbook, _
                                        ByVal dataSheet As Object, _
                                        ByRef fluidArray() As CFluid)

        'For use with workbooks made with early versions of the add-in.
        'Formerly, the fluids were stored in DataSheet.
        'This was changed because it was better to store the fluids in each
        'worksheet.

        Dim i As Integer
        Dim lastFluid As Integer
        Dim xlrange As Excel.Range
        Dim xlrange2 As Excel.Range
        Dim rowCol As Integer
        Dim fluidString As String
        Dim dataSheet2 As Object

        Try

            xlrange = dataSheet.Range("F2")
            If xlrange.Value Is Nothing Then
                'Probably no fluids stored.
                fluidArray = Nothing
                Exit Sub
            End If
            ' MixtureBasis is set from F2 before the count is checked, so it changes even if F3
            ' turns out to be empty.
            MixtureBasis = CInt(xlrange.Value())

            xlrange2 = dataSheet.Range("F3")
            If xlrange2.Value Is Nothing Then
                'Probably no fluids stored.
                fluidArray = Nothing
                Exit Sub
            End If
            lastFluid = CInt(xlrange2.Value())

            Erase fluidArray
            ReDim fluidArray(lastFluid - 1)

            For i = 0 To lastFluid - 1
                rowCol = 4 + i
                xlrange = dataSheet.Range("F" & rowCol.ToString)
                If String.IsNullOrWhiteSpace(xlrange.Value) Then
                    Exit For
                End If
                fluidString = xlrange.Value
                fluidArray(i) = ParseOldFluidString(fluidString)

            Next i

            For Each dataSheet2 In Wb.Worksheets
                If dataSheet2.Name <> dataSheet.Name Then
                    SaveFluidsToWorksheet(dataSheet2, fluidArray)
                End If
            Next dataSheet2

        Catch ex As Exception
            ShowErrorMessage(ex, "AddInRoutines", "LoadFluidsFromOldVersion")
        End Try

    End Sub

    ''' <summary>
    ''' Parses a tab-separated legacy fluid: field 0 is the name, 1 the mixture number and 2 the
    ''' component count. A count of 1 means a pure fluid, with its alias in field 4 and its IR in
    ''' field 5. Otherwise component k takes four fields starting at 3 + 4k (name, alias, IR,
    ''' fraction), so two components use fields 3-6 and 7-10. Too few fields throws, and
    ''' Single.Parse uses the current culture.
    ''' </summary>
    Friend Function ParseOldFluidString(ByVal fluidString As String) As CFluid

        Dim output As CFluid
        Dim FluidStr() As String
        Dim NumCols As Integer
        Dim pureFluidIndex As Integer
        Dim startCol As Integer

        output = New CFluid

        FluidStr = fluidString.Split(Chr(9))

        output.FluidName = FluidStr(0)
        output.CPMixtureNumber = Integer.Parse(FluidStr(1))
        NumCols = Integer.Parse(FluidStr(2))
        If NumCols = 1 Then
            output.FluidType = fluidType.ftPureFluid
            output.FluidNameAlias = FluidStr(4)
            output.CPFluidIR = Integer.Parse(FluidStr(5))
        Else
            output.FluidType = fluidType.ftMixture

            For pureFluidIndex = 0 To NumCols - 1
                startCol = pureFluidIndex * 4
                output.AddMixtureItem()
                output.CPMixture(pureFluidIndex).FluidName = FluidStr(3 + startCol)
                output.CPMixture(pureFluidIndex).FluidNameAlias = FluidStr(4 + startCol)
                output.CPMixture(pureFluidIndex).FluidIR = Integer.Parse(FluidStr(5 + startCol))
                output.CPMixture(pureFluidIndex).MixtureFraction = Single.Parse(FluidStr(6 + startCol))
            Next

        End If

        Return (output)

    End Function

    ''' <summary>
    ''' Joins the 21 COutputParam fields with ";" in a fixed order, which ParseCOutputParamString
    ''' reads back by position. Boolean fields are written as "True" or "False", which Boolean.Parse
    ''' accepts, and Nothing text becomes an empty field. A ";" inside any text field would shift
    ''' every later position.
    ''' </summary>
    Friend Function GenerateCOutputParamString(ByVal param As COutputParam) As String

        Dim str As System.Text.StringBuilder
        Dim delim As String

        str = New System.Text.StringBuilder
        delim = ";"

        str.Append(param.ID)
        str.Append(delim)
        str.Append(param.ObjType)
        str.Append(delim)
        str.Append(param.AppDefault)
        str.Append(delim)
        str.Append(param.CanBeSorted)
        str.Append(delim)
        str.Append(param.InputType)
        str.Append(delim)
        str.Append(param.TextOnlyOutput)
        str.Append(delim)
        str.Append(param.OutputGroup)
        str.Append(delim)
        str.Append(param.OutputCtrlName)
        str.Append(delim)
        str.Append(param.VRText)
        str.Append(delim)
        str.Append(param.Description)
        str.Append(delim)
        str.Append(param.OutputCtrlNameENGLISH)
        str.Append(delim)
        str.Append(param.HeaderTextENGLISH)
        str.Append(delim)
        str.Append(param.VRTextENGLISH)
        str.Append(delim)
        str.Append(param.UsesUnits)
        str.Append(delim)
        str.Append(param.Units)
        str.Append(delim)
        str.Append(param.UnitType)
        str.Append(delim)
        str.Append(param.TempUnits)
        str.Append(delim)
        str.Append(param.GridColumn)
        str.Append(delim)
        str.Append(param.DisplayOrder)
        str.Append(delim)
        str.Append(param.TempDisplayOrder)
        str.Append(delim)
        str.Append(param.HeaderText)

        Return (str.ToString)

    End Function

    ''' <summary>
    ''' Reads the fields by position, in the order GenerateCOutputParamString writes them.
    ''' UsesUnits, UnitType and GridColumn accept an empty field as False or 0. Every other numeric
    ''' or Boolean field must parse, and fewer than 21 fields throws.
    ''' </summary>
    Friend Function ParseCOutputParamString(ByVal str As String) As COutputParam

        Dim Obj As COutputParam
        Dim value() As String

        Obj = New COutputParam

        value = str.Split(";"c)

        Obj.ID = Integer.Parse(value(0))
        Obj.ObjType = Integer.Parse(value(1))
        Obj.AppDefault = Integer.Parse(value(2))
        Obj.CanBeSorted = Boolean.Parse(value(3))
        Obj.InputType = Boolean.Parse(value(4))
        Obj.TextOnlyOutput = Boolean.Parse(value(5))
        Obj.OutputGroup = Long.Parse(value(6))
        Obj.OutputCtrlName = value(7)
        Obj.VRText = value(8)
        Obj.Description = value(9)
        Obj.OutputCtrlNameENGLISH = value(10)
        Obj.HeaderTextENGLISH = value(11)
        Obj.VRTextENGLISH = value(12)
        Obj.UsesUnits = If(String.IsNullOrEmpty(value(13)), False, Boolean.Parse(value(13)))
        Obj.Units = value(14)
        Obj.UnitType = If(String.IsNullOrEmpty(value(15)), 0, Integer.Parse(value(15)))
        Obj.TempUnits = value(16)
        Obj.GridColumn = If(String.IsNullOrEmpty(value(17)), 0, Integer.Parse(value(17)))
        Obj.DisplayOrder = Integer.Parse(value(18))
        Obj.TempDisplayOrder = Integer.Parse(value(19))
        Obj.HeaderText = value(20)

        Return (Obj)

    End Function

End Module
