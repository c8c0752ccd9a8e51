''' <summary>
''' What the COM add-in hands the worksheet functions through COMAddIn.Object (CopyGlobals).
''' </summary>
Public Interface ISharedObject
    Function GetAppName() As String
    Function GetEXEMode() As Boolean
    Function GetInitializationState() As Boolean
    Function GetAppDir() As String
    Function GetAppVersion() As String
    Function GetPathObjObject() As Object
    Function GetParameterData() As CParameterData
    Function GetMixtureBasis() As Integer
    Function GetPropOutputParamsStr() As String
    Function GetExcelFluidsObject() As Object
    Function GetDemoType() As Integer
End Interface
