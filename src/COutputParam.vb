''' <summary>
''' One entry of the output table PropOutputParams: how a property is described, whether it has
''' units (UnitType indexes PreferredUnits) and whether it reads as text.
''' </summary>
Public Class COutputParam
    Public ID As Integer
    Public ObjType As Integer
    Public AppDefault As Integer
    Public CanBeSorted As Boolean
    Public InputType As Boolean
    Public TextOnlyOutput As Boolean
    Public OutputGroup As Long
    Public OutputCtrlName As String
    Public VRText As String
    Public Description As String
    Public OutputCtrlNameENGLISH As String
    Public HeaderTextENGLISH As String
    Public VRTextENGLISH As String
    Public UsesUnits As Boolean
    Public Units As String
    Public UnitType As Integer
    Public TempUnits As String
    Public GridColumn As Integer
    Public DisplayOrder As Integer
    Public TempDisplayOrder As Integer
    Public HeaderText As String
End Class

''' <summary>
''' The unit preferences of a worksheet.
''' </summary>
Public Class CParameterData
    Public UnitSystem As Integer
    Public PreferredUnits() As String
    Public AtmosphericPressure As Double
    Public AtmosphericPressureUnits As String
    Public PAtmPSIA As Double
End Class

''' <summary>
''' A file the add-in uses; PathObj(1) is the INI file.
''' </summary>
Public Class CPathObj
    Public FileNameAndPath As String
End Class
