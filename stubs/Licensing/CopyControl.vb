' Stand-in for the copy protection and licence-file checks, which cannot be had here. Compiled into
' the add-in, it always refuses: no key, file, date or setting passes it.
Public Module CopyControl

    ''' <summary>
    ''' The application licence check: always fails.
    ''' </summary>
    Public Sub CheckAppProtection(ByVal CheckType As Integer, ByRef AppMsg As String, ByRef AppFlag As Boolean, ByRef ExpiredLic As Boolean)
        AppMsg = "No licence for " & AFTAppName & " is installed."
        AppFlag = False
        ProtectionCheckFailed = True
    End Sub

    ''' <summary>
    ''' The fluid database licence check: never grants one.
    ''' </summary>
    Public Sub CheckChempakProtection(ByRef ErrMsg As String, ByRef ExpiredLic As Boolean)
        ChempakStatus = 0
        ErrMsg = "No fluid database licence is installed."
    End Sub

    ''' <summary>
    ''' Finds no licence file: FoundLicFile stays False and the text says so.
    ''' </summary>
    Public Function GetUserInfoFromLicense(ByVal InfoType As Integer, ByRef UseStandalone As Boolean) As String
        UseStandalone = False
        Return "No licence file for " & AFTAppNameVer & " was found. " & AFTAppName & " cannot run without a licence."
    End Function

End Module
