''' <summary>
''' Routines both sides of the add-in call: error messages, the special output flags, the output
''' table and small helpers.
''' </summary>
Public Module Common

    Public Sub ShowErrorMessage(ByVal ex As Exception, ByVal ModuleName As String, ByVal ProcName As String)
        MsgBox(ex.Message & ControlChars.NewLine & ControlChars.NewLine & "(" & ModuleName & "." & ProcName & ")",
               MsgBoxStyle.Critical, AFTAppName)
    End Sub

    ''' <summary>
    ''' The negative values that stand for a property a state does not have: notApplicable reads
    ''' "N/A", blankOutput reads as a blank cell. With Limit False this gives the flag itself; with
    ''' Limit True the largest value that still reads as that flag after any unit conversion (for
    ''' allNegativeNumbers, as any flag).
    ''' </summary>
    Public Function GetSpecialOutputFlags(ByVal Code As OutputFlagCodeType, ByVal Limit As Boolean) As Double
        Select Case Code
            Case OutputFlagCodeType.blankOutput
                Return If(Limit, -1.0E+45, -1.0E+50)
            Case OutputFlagCodeType.notApplicable
                Return If(Limit, -1.0E+20, -1.0E+25)
            Case Else
                Return -1.0E+20
        End Select
    End Function

    ''' <summary>
    ''' Fills the output table, one entry per propertyEnum value in order; slots 0, 28 and 29 are
    ''' empty entries.
    ''' </summary>
    Friend Sub LoadPropOutputParams()
        For i As Integer = 0 To PropOutputParams.Length - 1
            PropOutputParams(i) = New COutputParam With {.ID = i, .DisplayOrder = i, .TempDisplayOrder = i}
        Next
        SetOutputParam(propertyEnum.propertyPressure, "Pressure", unitCategory.UPressure)
        SetOutputParam(propertyEnum.propertyTemperature, "Temperature", unitCategory.UTemperature)
        SetOutputParam(propertyEnum.propertyDensity, "Density", unitCategory.UDensity)
        SetOutputParam(propertyEnum.propertySpecificVolume, "Specific Volume", unitCategory.USpecificVolume)
        SetOutputParam(propertyEnum.propertyEnthalpy, "Enthalpy", unitCategory.USpecificEnergy)
        SetOutputParam(propertyEnum.propertyInternalEnergy, "Internal Energy", unitCategory.USpecificEnergy)
        SetOutputParam(propertyEnum.propertyEntropy, "Entropy", unitCategory.USpecificHeat)
        SetOutputParam(propertyEnum.propertyPhase, "Phase")
        PropOutputParams(propertyEnum.propertyPhase).TextOnlyOutput = True
        SetOutputParam(propertyEnum.propertyVaporPressure, "Saturation Pressure", unitCategory.UPressure)
        SetOutputParam(propertyEnum.propertyCompressibilityFactor, "Compressibility Factor")
        SetOutputParam(propertyEnum.propertyQuality, "Quality")
        SetOutputParam(propertyEnum.propertyCp, "Specific Heat, cp", unitCategory.USpecificHeat)
        SetOutputParam(propertyEnum.propertyCv, "Specific Heat, cv", unitCategory.USpecificHeat)
        SetOutputParam(propertyEnum.propertyViscosity, "Viscosity", unitCategory.UViscosity)
        SetOutputParam(propertyEnum.propertyThermalConductivity, "Thermal Conductivity", unitCategory.UThermalConductivity)
        SetOutputParam(propertyEnum.propertySonicVelocity, "Sonic Velocity", unitCategory.UVelocity)
        SetOutputParam(propertyEnum.propertyGamma, "Gamma")
        SetOutputParam(propertyEnum.propertyPrandtlNumber, "Prandtl Number")
        SetOutputParam(propertyEnum.propertyBulkModulus, "Bulk Modulus of Elasticity", unitCategory.UPressure)
        SetOutputParam(propertyEnum.propertyKinematicViscosity, "Kinematic Viscosity", unitCategory.UKinematicViscosity)
        SetOutputParam(propertyEnum.propertyTempSat, "Saturation Temperature", unitCategory.UTemperature)
        SetOutputParam(propertyEnum.propertyTSuperSub, "Temperature Superheat/Subcooled", unitCategory.UTemperature)
        SetOutputParam(propertyEnum.propertyMolecularWeight, "Molecular Weight")
        SetOutputParam(propertyEnum.propertySurfaceTension, "Surface Tension", unitCategory.USurfaceTension)
        SetOutputParam(propertyEnum.propertyBeta, "Volume Expansivity", unitCategory.UExpansivity)
        SetOutputParam(propertyEnum.propertySaturatedLiquid, "Saturated Liquid")
        SetOutputParam(propertyEnum.propertySaturatedVapor, "Saturated Vapor")
        SetOutputParam(propertyEnum.propertyCriticalPressure, "Critical Pressure", unitCategory.UPressure)
        SetOutputParam(propertyEnum.propertyCriticalTemperature, "Critical Temperature", unitCategory.UTemperature)
    End Sub

    Private Sub SetOutputParam(ByVal Slot As propertyEnum, ByVal Name As String, Optional ByVal UnitType As Integer = -1)
        With PropOutputParams(Slot)
            .OutputCtrlName = Name
            .OutputCtrlNameENGLISH = Name
            .HeaderText = Name
            .HeaderTextENGLISH = Name
            .Description = Name
            .UsesUnits = (UnitType >= 0)
            .UnitType = Math.Max(UnitType, 0)
        End With
    End Sub

    Friend Sub Swap(Of T)(ByRef A As T, ByRef B As T)
        Dim Temp As T = A
        A = B
        B = Temp
    End Sub

    Friend Function Avg_S(ByVal A As Double, ByVal B As Double) As Double
        Return (A + B) / 2
    End Function

    ''' <summary>
    ''' The Y at X on the line through (X1, Y1) and (X2, Y2).
    ''' </summary>
    Friend Function Interpolate_Y(ByVal X As Double, ByVal X1 As Double, ByVal X2 As Double, ByVal Y1 As Double, ByVal Y2 As Double) As Double
        Return Y1 + (X - X1) * (Y2 - Y1) / (X2 - X1)
    End Function

    ''' <summary>
    ''' "Water (25%)" gives "Water"; text without a trailing parenthetical is returned trimmed.
    ''' </summary>
    Friend Function RemoveEndParentheticalString(ByVal Text As String) As String
        Text = Text.Trim()
        If Text.EndsWith(")") AndAlso Text.LastIndexOf("("c) > 0 Then
            Return Text.Substring(0, Text.LastIndexOf("("c)).Trim()
        End If
        Return Text
    End Function

    ''' <summary>
    ''' Reads a number, in the current culture or the invariant one; text that is no number gives 0,
    ''' with a message when ShowError is set.
    ''' </summary>
    Friend Function CSingle(ByVal Text As String, ByVal CurrentCulture As Boolean, ByVal ShowError As Boolean) As Single
        Dim Value As Single
        Dim Culture As Globalization.CultureInfo = If(CurrentCulture, Globalization.CultureInfo.CurrentCulture, Globalization.CultureInfo.InvariantCulture)
        If Not Single.TryParse(Text, Globalization.NumberStyles.Float, Culture, Value) AndAlso ShowError Then
            MsgBox(Chr(34) & Text & Chr(34) & " is not a number.", MsgBoxStyle.Exclamation, AFTAppName)
        End If
        Return Value
    End Function

    Private ReadOnly Randomizer As New Random

    Friend Function GetRandomMultiplier(ByVal Low As Double, ByVal High As Double) As Double
        Return Low + Randomizer.NextDouble() * (High - Low)
    End Function

    Friend Function FileExists(ByVal FileName As String) As Boolean
        Return File.Exists(FileName)
    End Function

    ''' <summary>
    ''' FileName in a known folder; Location 1 is the install folder. Option is not used by that
    ''' location.
    ''' </summary>
    Friend Function BuildFilePath(ByVal FileName As String, ByVal Location As Integer, ByVal [Option] As Integer) As String
        Dim Folder As String = If(AppDir, FindAppDir(AFTAppNameVer))
        Return Folder & "\" & FileName
    End Function

    ''' <summary>
    ''' The folder the installed add-in runs from; Nothing when it cannot be found.
    ''' </summary>
    Friend Function FindAppDir(ByVal AppNameVer As String) As String
        Dim Location As String = GetType(Common).Assembly.Location
        If String.IsNullOrEmpty(Location) Then Return Nothing
        Return Path.GetDirectoryName(Location)
    End Function

    Friend Sub SetFonts(ByVal Form As Form)
        Form.Font = SystemFonts.MessageBoxFont
    End Sub

    ''' <summary>
    ''' The index of the checked button, or -1 when none is checked.
    ''' </summary>
    Friend Function GetOption(ByVal Buttons() As RadioButton) As Integer
        Return Array.FindIndex(Buttons, Function(Button) Button.Checked)
    End Function

    ''' <summary>
    ''' A tree node's key: a pure fluid's is its IR, a mixture's is empty (type 1).
    ''' </summary>
    Friend Function SysPropFluidType(ByVal Key As String) As Integer
        Return If(String.IsNullOrEmpty(Key), 1, 0)
    End Function

    Friend Function SysPropGetIR(ByVal Key As String) As Integer
        Return Integer.Parse(Key)
    End Function

End Module
