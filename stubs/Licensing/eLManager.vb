' Stand-in for the licence manager window, which cannot be had here: it only shows that no licence is
' installed.
Public Class eLManager
    Inherits Form

    Public Enum FormUsageEnum
        Display
    End Enum

    Public FormUsage As FormUsageEnum

    Public Sub New()
        Text = "License Manager"
        ClientSize = New Size(360, 90)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        Dim Message As New Label With {.Text = "No licence is installed for " & AFTAppNameVer & ".",
                                       .Location = New Point(12, 15), .AutoSize = True}
        Dim BTN_Close As New Button With {.Text = "&Close", .Location = New Point(273, 55), .DialogResult = DialogResult.Cancel}
        Controls.AddRange({Message, BTN_Close})
        CancelButton = BTN_Close
    End Sub
End Class
