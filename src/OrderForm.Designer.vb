<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OrderForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LBL_Order = New System.Windows.Forms.Label()
        Me.BTN_OK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LBL_Order
        '
        Me.LBL_Order.Name = "LBL_Order"
        Me.LBL_Order.Location = New System.Drawing.Point(20, 20)
        Me.LBL_Order.Size = New System.Drawing.Size(330, 100)
        '
        'BTN_OK
        '
        Me.BTN_OK.Name = "BTN_OK"
        Me.BTN_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BTN_OK.Location = New System.Drawing.Point(275, 130)
        Me.BTN_OK.Size = New System.Drawing.Size(75, 23)
        Me.BTN_OK.Text = "&OK"
        '
        'OrderForm
        '
        Me.AcceptButton = Me.BTN_OK
        Me.CancelButton = Me.BTN_OK
        Me.ClientSize = New System.Drawing.Size(362, 165)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Order"
        Me.Controls.Add(Me.BTN_OK)
        Me.Controls.Add(Me.LBL_Order)
        Me.Name = "OrderForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LBL_Order As System.Windows.Forms.Label
    Friend WithEvents BTN_OK As System.Windows.Forms.Button

End Class
