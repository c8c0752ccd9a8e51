''' <summary>
''' State shared by the COM add-in side and the worksheet functions; the functions read it through
''' ISharedObject (CopyGlobals).
''' </summary>
Public Module GlobalMod

    Public Const AFTAppName As String = "Chempak AddIn"
    Public Const AFTAppNameVer As String = "Chempak AddIn 1"
    Public Const StandaloneNameVer As String = "Chempak 1"

    Public EXE_Mode As Boolean
    Public AppDir As String
    Public AppName As String
    ''' <summary>
    ''' Three letters, then the major, minor and build numbers, e.g. "CPA100" for 1.0.0.
    ''' </summary>
    Public AppVersion As String
    Public ExcelApp As Microsoft.Office.Interop.Excel.Application
    Public FoundLicFile As Boolean
    ''' <summary>
    ''' 0 is the full product; a demo scales every result by a random factor.
    ''' </summary>
    Public DemoType As Integer = 0
    Public HelpFilePath As String
    Public MainForm As SelectFluidsForm
    Public MixtureBasis As Integer = mixtureBasisType.basisMassFraction
    Public ExcelRibbon As Connect
    Public LoadingForm As CancelForm
    Public ProtectionMode As protectmodeEnum
    Public ChempakProtectionMode As protectmodeEnum
    Public ProtectionCheckFailed As Boolean
    Public ChempakStatus As Integer
    Public INI_FileName As String
    Public PathObj() As CPathObj
    Public ExcelFluids() As CFluid
    Public TempExcelFluids() As CFluid
    Public WorkingFluidObj As CFluid
    Public CalcASME As Boolean
    Public ParameterData As CParameterData
    Public PropOutputParams(31) As COutputParam
    Public InitializedAddIn As Boolean

    ''' <summary>
    ''' ExcelFluids under the name the shared object hands it on with.
    ''' </summary>
    Public Property ExcelFluidsObject As Object
        Get
            Return ExcelFluids
        End Get
        Set(ByVal Value As Object)
            ExcelFluids = Value
        End Set
    End Property

    Public Property PathObjObject As Object
        Get
            Return PathObj
        End Get
        Set(ByVal Value As Object)
            PathObj = Value
        End Set
    End Property

    ''' <summary>
    ''' Puts Dir first on the search path for the engine's native files.
    ''' </summary>
    Public Sub SetDllDirectory(ByVal Dir As String)
        Dim SearchPath As String = Environment.GetEnvironmentVariable("PATH")
        If Dir IsNot Nothing AndAlso Not (Path.PathSeparator & SearchPath & Path.PathSeparator).Contains(Path.PathSeparator & Dir & Path.PathSeparator) Then
            Environment.SetEnvironmentVariable("PATH", Dir & Path.PathSeparator & SearchPath)
        End If
    End Sub

End Module
