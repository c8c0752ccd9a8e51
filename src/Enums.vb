''' <summary>
''' Property codes: worksheet names P, T, ... refer to these values, PropOutputParams has one slot
''' per value 0 to 31, and the engine reads the same codes.
''' </summary>
Public Enum propertyEnum
    propertyUndefined = -1
    propertyPressure = 1
    propertyTemperature = 2
    propertyDensity = 3
    propertySpecificVolume = 4
    propertyEnthalpy = 5
    propertyInternalEnergy = 6
    propertyEntropy = 7
    propertyPhase = 8
    propertyVaporPressure = 9
    propertyCompressibilityFactor = 10
    propertyQuality = 11
    propertyCp = 12
    propertyCv = 13
    propertyViscosity = 14
    propertyThermalConductivity = 15
    propertySonicVelocity = 16
    propertyGamma = 17
    propertyPrandtlNumber = 18
    propertyBulkModulus = 19
    propertyKinematicViscosity = 20
    propertyTempSat = 21
    propertyTSuperSub = 22
    propertyMolecularWeight = 23
    propertySurfaceTension = 24
    propertyBeta = 25
    propertySaturatedLiquid = 26
    propertySaturatedVapor = 27
    propertyCriticalPressure = 30
    propertyCriticalTemperature = 31
End Enum

Public Enum phaseEnum
    phaseSaturatedLiquid = 0
    phaseSaturatedVapor = 1
    phaseSaturated = 2
End Enum

Public Enum fluidType
    ftPureFluid = 2
    ftMixture = 3
End Enum

Public Enum mixtureBasisType
    basisMassFraction = 1
    basisMoleFraction = 2
End Enum

Public Enum WorkingForm
    PureData = 2
    Mixture = 3
End Enum

Public Enum PU
    INP_Mass = 1
    INP_Mole = 2
End Enum

''' <summary>
''' Indexes ParameterData.PreferredUnits; UnitLists holds the units of each category up to
''' UExpansivity. No property reports volumetric flow or rate units.
''' </summary>
Public Enum unitCategory
    UPressure = 0
    UDensity = 1
    USpecificVolume = 2
    USpecificEnergy = 3
    USpecificHeat = 4
    UViscosity = 5
    UThermalConductivity = 6
    UTemperature = 7
    UVelocity = 8
    UKinematicViscosity = 9
    USurfaceTension = 10
    UExpansivity = 11
    UVolumetricFlow = 12
    URateField = 13
End Enum

Public Enum protectmodeEnum
    protectmodeNoProtection = 0
End Enum

Public Enum OutputFlagCodeType
    notApplicable = 0
    blankOutput = 3
    allNegativeNumbers = 4
End Enum
