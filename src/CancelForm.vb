''' <summary>
''' The window shown while the add-in checks its licences at start.
''' </summary>
Public Class CancelForm

    Friend Sub ShowStartupMessage(ByVal Show As Boolean)
        If Show Then
            LBL_Message.Text = "Starting " & AFTAppNameVer & ", checking licences..."
            Me.Show()
            Me.Refresh()
        Else
            Me.Hide()
        End If
    End Sub

End Class
