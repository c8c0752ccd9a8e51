''' <summary>
''' Fills the About box on load with the message-box font, the product name, and the engine version
''' from CPVersion.
''' </summary>
Public Class AboutForm

    Private Sub AboutForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFonts(Me)
        Me.Text = "About " & AFTAppName
        LBL_Name.Text = AFTAppNameVer
        LBL_Version.Text = "Version " & CPExcelFunctions.CPVersion()
        LBL_Maker.Text = "Chempak fluid database from BrimeRia"
    End Sub

End Class
