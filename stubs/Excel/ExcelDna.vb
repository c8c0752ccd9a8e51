' Stand-in for Excel-DNA (ExcelDna.Integration), which no registry serves here: the attributes that
' describe worksheet functions, and the Excel that loaded the .xll.
Namespace ExcelDna.Integration

    <AttributeUsage(AttributeTargets.Method)>
    Public Class ExcelFunctionAttribute
        Inherits Attribute
        Public Category As String
        Public Name As String
        Public Description As String
        Public HelpTopic As String
    End Class

    <AttributeUsage(AttributeTargets.Parameter)>
    Public Class ExcelArgumentAttribute
        Inherits Attribute
        Public Name As String
        Public Description As String
    End Class

    Public Class ExcelDnaUtil
        ''' <summary>
        ''' The Excel that installed the .xll (set when its AddIn is installed).
        ''' </summary>
        Public Shared Property Application As Object
    End Class

End Namespace
