<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectFluidsForm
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
        Me.TVW_ProjectFluids = New System.Windows.Forms.TreeView()
        Me.GBX_MixtureBasis = New System.Windows.Forms.GroupBox()
        Me.OPT_MixtureBasis_Mole = New System.Windows.Forms.RadioButton()
        Me.OPT_MixtureBasis_Mass = New System.Windows.Forms.RadioButton()
        Me.LBL_Alias = New System.Windows.Forms.Label()
        Me.TXT_Alias = New System.Windows.Forms.TextBox()
        Me.BTN_SetAlias = New System.Windows.Forms.Button()
        Me.BTN_ResetAlias = New System.Windows.Forms.Button()
        Me.BTN_RemoveFluid = New System.Windows.Forms.Button()
        Me.BTN_OK = New System.Windows.Forms.Button()
        Me.BTN_Cancel = New System.Windows.Forms.Button()
        Me.BTN_SelectSingleFluid = New System.Windows.Forms.Button()
        Me.BTN_SelectMixture = New System.Windows.Forms.Button()
        Me.GBX_MixtureBasis.SuspendLayout()
        Me.SuspendLayout()
        '
        'TVW_ProjectFluids
        '
        Me.TVW_ProjectFluids.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TVW_ProjectFluids.Location = New System.Drawing.Point(14, 12)
        Me.TVW_ProjectFluids.Name = "TVW_ProjectFluids"
        Me.TVW_ProjectFluids.ShowPlusMinus = False
        Me.TVW_ProjectFluids.ShowRootLines = False
        Me.TVW_ProjectFluids.Size = New System.Drawing.Size(442, 139)
        Me.TVW_ProjectFluids.TabIndex = 1
        Me.TVW_ProjectFluids.TabStop = False
        '
        'GBX_MixtureBasis
        '
        Me.GBX_MixtureBasis.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GBX_MixtureBasis.Controls.Add(Me.OPT_MixtureBasis_Mole)
        Me.GBX_MixtureBasis.Controls.Add(Me.OPT_MixtureBasis_Mass)
        Me.GBX_MixtureBasis.Location = New System.Drawing.Point(465, 101)
        Me.GBX_MixtureBasis.Name = "GBX_MixtureBasis"
        Me.GBX_MixtureBasis.Size = New System.Drawing.Size(154, 50)
        Me.GBX_MixtureBasis.TabIndex = 0
        Me.GBX_MixtureBasis.TabStop = False
        Me.GBX_MixtureBasis.Text = "Fraction Basis for Mixtures"
        '
        'OPT_MixtureBasis_Mole
        '
        Me.OPT_MixtureBasis_Mole.AutoSize = True
        Me.OPT_MixtureBasis_Mole.Location = New System.Drawing.Point(85, 22)
        Me.OPT_MixtureBasis_Mole.Name = "OPT_MixtureBasis_Mole"
        Me.OPT_MixtureBasis_Mole.Size = New System.Drawing.Size(48, 17)
        Me.OPT_MixtureBasis_Mole.TabIndex = 0
        Me.OPT_MixtureBasis_Mole.Text = "Mo&le"
        Me.OPT_MixtureBasis_Mole.UseVisualStyleBackColor = True
        '
        'OPT_MixtureBasis_Mass
        '
        Me.OPT_MixtureBasis_Mass.AutoSize = True
        Me.OPT_MixtureBasis_Mass.Checked = True
        Me.OPT_MixtureBasis_Mass.Location = New System.Drawing.Point(19, 22)
        Me.OPT_MixtureBasis_Mass.Name = "OPT_MixtureBasis_Mass"
        Me.OPT_MixtureBasis_Mass.Size = New System.Drawing.Size(50, 17)
        Me.OPT_MixtureBasis_Mass.TabIndex = 0
        Me.OPT_MixtureBasis_Mass.TabStop = True
        Me.OPT_MixtureBasis_Mass.Text = "M&ass"
        Me.OPT_MixtureBasis_Mass.UseVisualStyleBackColor = True
        '
        'LBL_Alias
        '
        Me.LBL_Alias.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LBL_Alias.AutoSize = True
        Me.LBL_Alias.Location = New System.Drawing.Point(17, 161)
        Me.LBL_Alias.Name = "LBL_Alias"
        Me.LBL_Alias.Size = New System.Drawing.Size(32, 13)
        Me.LBL_Alias.TabIndex = 0
        Me.LBL_Alias.Text = "Alias:"
        '
        'TXT_Alias
        '
        Me.TXT_Alias.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TXT_Alias.Enabled = False
        Me.TXT_Alias.Location = New System.Drawing.Point(51, 158)
        Me.TXT_Alias.Name = "TXT_Alias"
        Me.TXT_Alias.Size = New System.Drawing.Size(297, 20)
        Me.TXT_Alias.TabIndex = 0
        Me.TXT_Alias.TabStop = False
        '
        'BTN_SetAlias
        '
        Me.BTN_SetAlias.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BTN_SetAlias.Enabled = False
        Me.BTN_SetAlias.Location = New System.Drawing.Point(354, 157)
        Me.BTN_SetAlias.Name = "BTN_SetAlias"
        Me.BTN_SetAlias.Size = New System.Drawing.Size(50, 22)
        Me.BTN_SetAlias.TabIndex = 0
        Me.BTN_SetAlias.TabStop = False
        Me.BTN_SetAlias.Text = "Set"
        Me.BTN_SetAlias.UseVisualStyleBackColor = True
        '
        'BTN_ResetAlias
        '
        Me.BTN_ResetAlias.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BTN_ResetAlias.Enabled = False
        Me.BTN_ResetAlias.Location = New System.Drawing.Point(406, 157)
        Me.BTN_ResetAlias.Name = "BTN_ResetAlias"
        Me.BTN_ResetAlias.Size = New System.Drawing.Size(50, 22)
        Me.BTN_ResetAlias.TabIndex = 0
        Me.BTN_ResetAlias.TabStop = False
        Me.BTN_ResetAlias.Text = "Reset"
        Me.BTN_ResetAlias.UseVisualStyleBackColor = True
        '
        'BTN_RemoveFluid
        '
        Me.BTN_RemoveFluid.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BTN_RemoveFluid.Location = New System.Drawing.Point(465, 66)
        Me.BTN_RemoveFluid.Name = "BTN_RemoveFluid"
        Me.BTN_RemoveFluid.Size = New System.Drawing.Size(154, 23)
        Me.BTN_RemoveFluid.TabIndex = 0
        Me.BTN_RemoveFluid.TabStop = False
        Me.BTN_RemoveFluid.Text = "&Remove Fluid"
        Me.BTN_RemoveFluid.UseVisualStyleBackColor = True
        '
        'BTN_OK
        '
        Me.BTN_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BTN_OK.Location = New System.Drawing.Point(465, 201)
        Me.BTN_OK.Name = "BTN_OK"
        Me.BTN_OK.Size = New System.Drawing.Size(75, 23)
        Me.BTN_OK.TabIndex = 0
        Me.BTN_OK.TabStop = False
        Me.BTN_OK.Text = "&OK"
        Me.BTN_OK.UseVisualStyleBackColor = True
        '
        'BTN_Cancel
        '
        Me.BTN_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BTN_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BTN_Cancel.Location = New System.Drawing.Point(542, 201)
        Me.BTN_Cancel.Name = "BTN_Cancel"
        Me.BTN_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.BTN_Cancel.TabIndex = 0
        Me.BTN_Cancel.TabStop = False
        Me.BTN_Cancel.Text = "&Cancel"
        Me.BTN_Cancel.UseVisualStyleBackColor = True
        '
        'BTN_SelectSingleFluid
        '
        Me.BTN_SelectSingleFluid.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BTN_SelectSingleFluid.Location = New System.Drawing.Point(465, 12)
        Me.BTN_SelectSingleFluid.Name = "BTN_SelectSingleFluid"
        Me.BTN_SelectSingleFluid.Size = New System.Drawing.Size(154, 23)
        Me.BTN_SelectSingleFluid.TabIndex = 0
        Me.BTN_SelectSingleFluid.TabStop = False
        Me.BTN_SelectSingleFluid.Text = "Select &Single Fluid"
        Me.BTN_SelectSingleFluid.UseVisualStyleBackColor = True
        '
        'BTN_SelectMixture
        '
        Me.BTN_SelectMixture.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BTN_SelectMixture.Location = New System.Drawing.Point(465, 39)
        Me.BTN_SelectMixture.Name = "BTN_SelectMixture"
        Me.BTN_SelectMixture.Size = New System.Drawing.Size(154, 23)
        Me.BTN_SelectMixture.TabIndex = 0
        Me.BTN_SelectMixture.TabStop = False
        Me.BTN_SelectMixture.Text = "Select &Mixture"
        Me.BTN_SelectMixture.UseVisualStyleBackColor = True
        '
        'SelectFluidsForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.BTN_Cancel
        Me.ClientSize = New System.Drawing.Size(629, 231)
        Me.ControlBox = False
        Me.Controls.Add(Me.BTN_SelectMixture)
        Me.Controls.Add(Me.BTN_SelectSingleFluid)
        Me.Controls.Add(Me.BTN_Cancel)
        Me.Controls.Add(Me.BTN_OK)
        Me.Controls.Add(Me.BTN_RemoveFluid)
        Me.Controls.Add(Me.BTN_ResetAlias)
        Me.Controls.Add(Me.BTN_SetAlias)
        Me.Controls.Add(Me.TXT_Alias)
        Me.Controls.Add(Me.LBL_Alias)
        Me.Controls.Add(Me.GBX_MixtureBasis)
        Me.Controls.Add(Me.TVW_ProjectFluids)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectFluidsForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Fluids"
        Me.GBX_MixtureBasis.ResumeLayout(False)
        Me.GBX_MixtureBasis.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TVW_ProjectFluids As System.Windows.Forms.TreeView
    Friend WithEvents GBX_MixtureBasis As System.Windows.Forms.GroupBox
    Friend WithEvents OPT_MixtureBasis_Mole As System.Windows.Forms.RadioButton
    Friend WithEvents OPT_MixtureBasis_Mass As System.Windows.Forms.RadioButton
    Friend WithEvents LBL_Alias As System.Windows.Forms.Label
    Friend WithEvents TXT_Alias As System.Windows.Forms.TextBox
    Friend WithEvents BTN_SetAlias As System.Windows.Forms.Button
    Friend WithEvents BTN_ResetAlias As System.Windows.Forms.Button
    Friend WithEvents BTN_RemoveFluid As System.Windows.Forms.Button
    Friend WithEvents BTN_OK As System.Windows.Forms.Button
    Friend WithEvents BTN_Cancel As System.Windows.Forms.Button
    Friend WithEvents BTN_SelectSingleFluid As System.Windows.Forms.Button
    Friend WithEvents BTN_SelectMixture As System.Windows.Forms.Button

End Class
