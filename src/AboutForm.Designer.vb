<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutForm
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
        Me.LBL_Name = New System.Windows.Forms.Label()
        Me.LBL_Version = New System.Windows.Forms.Label()
        Me.LBL_Maker = New System.Windows.Forms.Label()
        Me.BTN_OK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LBL_Name
        '
        Me.LBL_Name.Name = "LBL_Name"
        Me.LBL_Name.AutoSize = True
        Me.LBL_Name.Location = New System.Drawing.Point(20, 20)
        '
        'LBL_Version
        '
        Me.LBL_Version.Name = "LBL_Version"
        Me.LBL_Version.AutoSize = True
        Me.LBL_Version.Location = New System.Drawing.Point(20, 45)
        '
        'LBL_Maker
        '
        Me.LBL_Maker.Name = "LBL_Maker"
        Me.LBL_Maker.AutoSize = True
        Me.LBL_Maker.Location = New System.Drawing.Point(20, 70)
        '
        'BTN_OK
        '
        Me.BTN_OK.Name = "BTN_OK"
        Me.BTN_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BTN_OK.Location = New System.Drawing.Point(237, 100)
        Me.BTN_OK.Size = New System.Drawing.Size(75, 23)
        Me.BTN_OK.Text = "&OK"
        '
        'AboutForm
        '
        Me.AcceptButton = Me.BTN_OK
        Me.CancelButton = Me.BTN_OK
        Me.ClientSize = New System.Drawing.Size(324, 135)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About"
        Me.Controls.Add(Me.BTN_OK)
        Me.Controls.Add(Me.LBL_Maker)
        Me.Controls.Add(Me.LBL_Version)
        Me.Controls.Add(Me.LBL_Name)
        Me.Name = "AboutForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LBL_Name As System.Windows.Forms.Label
    Friend WithEvents LBL_Version As System.Windows.Forms.Label
    Friend WithEvents LBL_Maker As System.Windows.Forms.Label
    Friend WithEvents BTN_OK As System.Windows.Forms.Button

End Class
