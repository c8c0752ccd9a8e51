<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateMixtureForm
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
        Me.LBL_Fluids = New System.Windows.Forms.Label()
        Me.LST_Fluids = New System.Windows.Forms.ListBox()
        Me.GBX_Mixture = New System.Windows.Forms.GroupBox()
        Me.LBL_Percent = New System.Windows.Forms.Label()
        Me.TXT_Percent = New System.Windows.Forms.TextBox()
        Me.BTN_AddComponent = New System.Windows.Forms.Button()
        Me.LST_Components = New System.Windows.Forms.ListBox()
        Me.BTN_RemoveComponent = New System.Windows.Forms.Button()
        Me.LBL_MixtureName = New System.Windows.Forms.Label()
        Me.TXT_MixtureName = New System.Windows.Forms.TextBox()
        Me.OPT_Basis_Mass = New System.Windows.Forms.RadioButton()
        Me.OPT_Basis_Mole = New System.Windows.Forms.RadioButton()
        Me.BTN_OK = New System.Windows.Forms.Button()
        Me.BTN_Cancel = New System.Windows.Forms.Button()
        Me.GBX_Mixture.SuspendLayout()
        Me.SuspendLayout()
        '
        'LBL_Fluids
        '
        Me.LBL_Fluids.AutoSize = True
        Me.LBL_Fluids.Location = New System.Drawing.Point(12, 9)
        Me.LBL_Fluids.Text = "&Fluids:"
        Me.LBL_Fluids.Name = "LBL_Fluids"
        '
        'LST_Fluids
        '
        Me.LST_Fluids.Location = New System.Drawing.Point(12, 27)
        Me.LST_Fluids.Size = New System.Drawing.Size(200, 212)
        Me.LST_Fluids.Name = "LST_Fluids"
        '
        'GBX_Mixture
        '
        Me.GBX_Mixture.Controls.Add(Me.LBL_Percent)
        Me.GBX_Mixture.Controls.Add(Me.TXT_Percent)
        Me.GBX_Mixture.Controls.Add(Me.BTN_AddComponent)
        Me.GBX_Mixture.Controls.Add(Me.LST_Components)
        Me.GBX_Mixture.Controls.Add(Me.BTN_RemoveComponent)
        Me.GBX_Mixture.Controls.Add(Me.LBL_MixtureName)
        Me.GBX_Mixture.Controls.Add(Me.TXT_MixtureName)
        Me.GBX_Mixture.Controls.Add(Me.OPT_Basis_Mass)
        Me.GBX_Mixture.Controls.Add(Me.OPT_Basis_Mole)
        Me.GBX_Mixture.Location = New System.Drawing.Point(224, 9)
        Me.GBX_Mixture.Size = New System.Drawing.Size(290, 230)
        Me.GBX_Mixture.Text = "Mixture"
        Me.GBX_Mixture.Name = "GBX_Mixture"
        '
        'LBL_Percent
        '
        Me.LBL_Percent.AutoSize = True
        Me.LBL_Percent.Location = New System.Drawing.Point(10, 24)
        Me.LBL_Percent.Text = "&Percent:"
        Me.LBL_Percent.Name = "LBL_Percent"
        '
        'TXT_Percent
        '
        Me.TXT_Percent.Location = New System.Drawing.Point(70, 21)
        Me.TXT_Percent.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Percent.Name = "TXT_Percent"
        '
        'BTN_AddComponent
        '
        Me.BTN_AddComponent.Location = New System.Drawing.Point(150, 19)
        Me.BTN_AddComponent.Size = New System.Drawing.Size(130, 23)
        Me.BTN_AddComponent.Text = "&Add Component"
        Me.BTN_AddComponent.Name = "BTN_AddComponent"
        '
        'LST_Components
        '
        Me.LST_Components.Location = New System.Drawing.Point(10, 50)
        Me.LST_Components.Size = New System.Drawing.Size(270, 82)
        Me.LST_Components.Name = "LST_Components"
        '
        'BTN_RemoveComponent
        '
        Me.BTN_RemoveComponent.Location = New System.Drawing.Point(150, 138)
        Me.BTN_RemoveComponent.Size = New System.Drawing.Size(130, 23)
        Me.BTN_RemoveComponent.Text = "&Remove Component"
        Me.BTN_RemoveComponent.Name = "BTN_RemoveComponent"
        '
        'LBL_MixtureName
        '
        Me.LBL_MixtureName.AutoSize = True
        Me.LBL_MixtureName.Location = New System.Drawing.Point(10, 172)
        Me.LBL_MixtureName.Text = "Mixture &name:"
        Me.LBL_MixtureName.Name = "LBL_MixtureName"
        '
        'TXT_MixtureName
        '
        Me.TXT_MixtureName.Location = New System.Drawing.Point(124, 169)
        Me.TXT_MixtureName.Size = New System.Drawing.Size(156, 20)
        Me.TXT_MixtureName.Name = "TXT_MixtureName"
        '
        'OPT_Basis_Mass
        '
        Me.OPT_Basis_Mass.AutoSize = True
        Me.OPT_Basis_Mass.Checked = True
        Me.OPT_Basis_Mass.Location = New System.Drawing.Point(10, 200)
        Me.OPT_Basis_Mass.Text = "Mass fractions"
        Me.OPT_Basis_Mass.Name = "OPT_Basis_Mass"
        '
        'OPT_Basis_Mole
        '
        Me.OPT_Basis_Mole.AutoSize = True
        Me.OPT_Basis_Mole.Location = New System.Drawing.Point(140, 200)
        Me.OPT_Basis_Mole.Text = "Mole fractions"
        Me.OPT_Basis_Mole.Name = "OPT_Basis_Mole"
        '
        'BTN_OK
        '
        Me.BTN_OK.Location = New System.Drawing.Point(358, 250)
        Me.BTN_OK.Size = New System.Drawing.Size(75, 23)
        Me.BTN_OK.Text = "&OK"
        Me.BTN_OK.Name = "BTN_OK"
        '
        'BTN_Cancel
        '
        Me.BTN_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BTN_Cancel.Location = New System.Drawing.Point(439, 250)
        Me.BTN_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.BTN_Cancel.Text = "&Cancel"
        Me.BTN_Cancel.Name = "BTN_Cancel"
        '
        'CreateMixtureForm
        '
        Me.CancelButton = Me.BTN_Cancel
        Me.ClientSize = New System.Drawing.Size(526, 285)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Fluid"
        Me.Controls.Add(Me.BTN_Cancel)
        Me.Controls.Add(Me.BTN_OK)
        Me.Controls.Add(Me.GBX_Mixture)
        Me.Controls.Add(Me.LST_Fluids)
        Me.Controls.Add(Me.LBL_Fluids)
        Me.Name = "CreateMixtureForm"
        Me.GBX_Mixture.ResumeLayout(False)
        Me.GBX_Mixture.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LBL_Fluids As System.Windows.Forms.Label
    Friend WithEvents LST_Fluids As System.Windows.Forms.ListBox
    Friend WithEvents GBX_Mixture As System.Windows.Forms.GroupBox
    Friend WithEvents LBL_Percent As System.Windows.Forms.Label
    Friend WithEvents TXT_Percent As System.Windows.Forms.TextBox
    Friend WithEvents BTN_AddComponent As System.Windows.Forms.Button
    Friend WithEvents LST_Components As System.Windows.Forms.ListBox
    Friend WithEvents BTN_RemoveComponent As System.Windows.Forms.Button
    Friend WithEvents LBL_MixtureName As System.Windows.Forms.Label
    Friend WithEvents TXT_MixtureName As System.Windows.Forms.TextBox
    Friend WithEvents OPT_Basis_Mass As System.Windows.Forms.RadioButton
    Friend WithEvents OPT_Basis_Mole As System.Windows.Forms.RadioButton
    Friend WithEvents BTN_OK As System.Windows.Forms.Button
    Friend WithEvents BTN_Cancel As System.Windows.Forms.Button

End Class
