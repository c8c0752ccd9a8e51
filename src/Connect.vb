''' <summary>
''' The COM add-in Excel loads at start, and its ribbon. It hands Excel the shared object the
''' worksheet functions read (COMAddIn.Object), and loads each activated sheet's fluids and unit
''' preferences.
''' </summary>
<Runtime.InteropServices.ComVisible(True), Runtime.InteropServices.ProgId("CodeBase.Connect"),
 ComponentModel.Description("Chempak AddIn for Excel: fluid properties in worksheet functions")>
Public Class Connect
    Implements ISharedObject, IRibbonExtensibility

    ''' <summary>
    ''' WithEvents lets the WorkbookOpen and SheetActivate handlers below fire; no events arrive
    ''' until OnConnection assigns it.
    ''' </summary>
    Private WithEvents App As Microsoft.Office.Interop.Excel.Application
    ''' <summary>
    ''' Kept from Ribbon_Load so EnableMenuItems can invalidate the ribbon; it stays Nothing until
    ''' Office loads the ribbon.
    ''' </summary>
    Private RibbonUI As IRibbonUI
    Private MenuItemsEnabled As Boolean

    ''' <summary>
    ''' Excel calls this when it connects. It fills the shared globals and hands this object to
    ''' Excel through AddInInst.Object, which lets worksheet functions read them. The output table
    ''' and unit defaults are loaded before InitializeAddIn runs.
    ''' </summary>
    Public Sub OnConnection(ByVal Application As Object, ByVal AddInInst As Object)
        ExcelApp = Application
        App = ExcelApp
        EXE_Mode = True
        AppName = GetType(Connect).Assembly.GetName().Name
        With GetType(Connect).Assembly.GetName().Version
            ' Version 1.0.0 gives "CPA100"; the parts are joined with no separator, so 1.12.3
            ' gives "CPA1123".
            AppVersion = "CPA" & .Major & .Minor & .Build
        End With
        ExcelRibbon = Me
        AddInInst.Object = Me

        ' Two slots are made and only slot 1 is filled: the INI file named after the assembly, in
        ' the install folder (location 1).
        ReDim PathObj(1)
        PathObj(1) = New CPathObj With {.FileNameAndPath = BuildFilePath(AppName & ".ini", 1, 0)}
        SetInitialFileNames()
        LoadPropOutputParams()
        LoadUnitPrefDefaults()

        ' The result is what GetInitializationState reports to the worksheet functions.
        InitializedAddIn = InitializeAddIn()
    End Sub

    Private Sub App_WorkbookOpen(ByVal Wb As Microsoft.Office.Interop.Excel.Workbook) Handles App.WorkbookOpen
        LoadDataFromOldVersion(Wb)
    End Sub

    ''' <summary>
    ''' The Select Fluids dialog is made anew, since it takes the sheet's name and fluids when it
    ''' first loads.
    ''' </summary>
    Private Sub App_SheetActivate(ByVal Sh As Object) Handles App.SheetActivate
        ' Each activation reloads ExcelFluids and the unit preferences from the activated sheet,
        ' so the shared state follows whichever sheet is active.
        LoadFluidsFromWorksheet(Sh, ExcelFluids)
        LoadUnitPrefsFromWorksheet(Sh)
        AddNamesToWorksheet(Sh)
        ' The dialog is replaced only if one already exists; while it is Nothing it stays Nothing
        ' here.
        If MainForm IsNot Nothing Then MainForm = New SelectFluidsForm()
    End Sub

#Region "Ribbon"
    Public Function GetCustomUI(ByVal RibbonID As String) As String Implements IRibbonExtensibility.GetCustomUI
        ' The ribbon XML is an embedded resource of this assembly, read whole and returned as
        ' text.
        Using Reader As New StreamReader(GetType(Connect).Assembly.GetManifestResourceStream("CodeBase.Ribbon.xml"))
            Return Reader.ReadToEnd()
        End Using
    End Function

    Public Sub Ribbon_Load(ByVal Ribbon As IRibbonUI)
        RibbonUI = Ribbon
    End Sub

    ''' <summary>
    ''' Control Ids come from the ribbon XML; an Id matching no case does nothing.
    ''' </summary>
    Public Sub Ribbon_Click(ByVal Control As IRibbonControl)
        Select Case Control.Id
            Case "SelectFluids"
                OpenSelectFluids()
            Case "UnitPreferences"
                ShowUnitPrefs()
            Case "Help"
                ShowHelp()
            Case "About"
                ShowAboutForm()
            Case "Order"
                ShowOrderForm()
            Case "LicenseManager"
                ShowLicenseManager()
        End Select
    End Sub

    ''' <summary>
    ''' Only Select Fluids and Unit Preferences ask; they stay off until the add-in is initialized.
    ''' </summary>
    Public Function Ribbon_GetEnabled(ByVal Control As IRibbonControl) As Boolean
        Return MenuItemsEnabled
    End Function

    Friend Sub EnableMenuItems(ByVal Enable As Boolean)
        ' Invalidate makes Office call Ribbon_GetEnabled again, so the ribbon shows the new state.
        MenuItemsEnabled = Enable
        If RibbonUI IsNot Nothing Then RibbonUI.Invalidate()
    End Sub
#End Region

#Region "ISharedObject"
    Public Function GetAppName() As String Implements ISharedObject.GetAppName
        Return AppName
    End Function

    Public Function GetEXEMode() As Boolean Implements ISharedObject.GetEXEMode
        Return EXE_Mode
    End Function

    Public Function GetInitializationState() As Boolean Implements ISharedObject.GetInitializationState
        Return InitializedAddIn
    End Function

    Public Function GetAppDir() As String Implements ISharedObject.GetAppDir
        Return AppDir
    End Function

    Public Function GetAppVersion() As String Implements ISharedObject.GetAppVersion
        Return AppVersion
    End Function

    Public Function GetPathObjObject() As Object Implements ISharedObject.GetPathObjObject
        ' Returned as Object so the array crosses to the worksheet functions as a single value.
        Return PathObjObject
    End Function

    Public Function GetParameterData() As CParameterData Implements ISharedObject.GetParameterData
        Return ParameterData
    End Function

    Public Function GetMixtureBasis() As Integer Implements ISharedObject.GetMixtureBasis
        Return MixtureBasis
    End Function

    Public Function GetPropOutputParamsStr() As String Implements ISharedObject.GetPropOutputParamsStr
        ' Each of the 32 output-table entries is turned into text by GenerateCOutputParamString,
        ' and the entries are joined with "|" into one string.
        Return String.Join("|", Array.ConvertAll(PropOutputParams, AddressOf GenerateCOutputParamString))
    End Function

    Public Function GetExcelFluidsObject() As Object Implements ISharedObject.GetExcelFluidsObject
        Return ExcelFluidsObject
    End Function

    Public Function GetDemoType() As Integer Implements ISharedObject.GetDemoType
        Return DemoType
    End Function
#End Region

End Class
