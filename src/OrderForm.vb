''' <summary>
''' Shows ordering instructions on load: sets the message-box font, titles the window, and says the
''' License Manager installs the licence received.
''' </summary>
Public Class OrderForm

    Private Sub OrderForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFonts(Me)
        Me.Text = "Order " & AFTAppName
        LBL_Order.Text = "To order a licence for " & AFTAppNameVer & " and its fluid database, contact your distributor " &
                         "with the name of your company and the number of users. The License Manager installs the licence you receive."
    End Sub

End Class
