<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UnitPreferenceForm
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
        Me.TLP_Units = New System.Windows.Forms.TableLayoutPanel()
        Me.LBL_AtmPressure = New System.Windows.Forms.Label()
        Me.TXT_AtmPressure = New System.Windows.Forms.TextBox()
        Me.CBO_AtmPressureUnits = New System.Windows.Forms.ComboBox()
        Me.BTN_OK = New System.Windows.Forms.Button()
        Me.BTN_Cancel = New System.Windows.Forms.Button()
        Me.TLP_Units.SuspendLayout()
        Me.SuspendLayout()
        '
        'TLP_Units
        '
        Me.TLP_Units.AutoSize = True
        Me.TLP_Units.ColumnCount = 2
        Me.TLP_Units.Location = New System.Drawing.Point(12, 12)
        Me.TLP_Units.Size = New System.Drawing.Size(330, 330)
        Me.TLP_Units.Name = "TLP_Units"
        '
        'LBL_AtmPressure
        '
        Me.LBL_AtmPressure.AutoSize = True
        Me.LBL_AtmPressure.Location = New System.Drawing.Point(12, 355)
        Me.LBL_AtmPressure.Text = "&Atmospheric pressure:"
        Me.LBL_AtmPressure.Name = "LBL_AtmPressure"
        '
        'TXT_AtmPressure
        '
        Me.TXT_AtmPressure.Location = New System.Drawing.Point(184, 352)
        Me.TXT_AtmPressure.Size = New System.Drawing.Size(80, 20)
        Me.TXT_AtmPressure.Name = "TXT_AtmPressure"
        '
        'CBO_AtmPressureUnits
        '
        Me.CBO_AtmPressureUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBO_AtmPressureUnits.Location = New System.Drawing.Point(270, 352)
        Me.CBO_AtmPressureUnits.Size = New System.Drawing.Size(116, 21)
        Me.CBO_AtmPressureUnits.Name = "CBO_AtmPressureUnits"
        '
        'BTN_OK
        '
        Me.BTN_OK.Location = New System.Drawing.Point(230, 390)
        Me.BTN_OK.Size = New System.Drawing.Size(75, 23)
        Me.BTN_OK.Text = "&OK"
        Me.BTN_OK.Name = "BTN_OK"
        '
        'BTN_Cancel
        '
        Me.BTN_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BTN_Cancel.Location = New System.Drawing.Point(311, 390)
        Me.BTN_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.BTN_Cancel.Text = "&Cancel"
        Me.BTN_Cancel.Name = "BTN_Cancel"
        '
        'UnitPreferenceForm
        '
        Me.CancelButton = Me.BTN_Cancel
        Me.ClientSize = New System.Drawing.Size(400, 425)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Unit Preferences"
        Me.Controls.Add(Me.BTN_Cancel)
        Me.Controls.Add(Me.BTN_OK)
        Me.Controls.Add(Me.CBO_AtmPressureUnits)
        Me.Controls.Add(Me.TXT_AtmPressure)
        Me.Controls.Add(Me.LBL_AtmPressure)
        Me.Controls.Add(Me.TLP_Units)
        Me.Name = "UnitPreferenceForm"
        Me.TLP_Units.ResumeLayout(False)
        Me.TLP_Units.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TLP_Units As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LBL_AtmPressure As System.Windows.Forms.Label
    Friend WithEvents TXT_AtmPressure As System.Windows.Forms.TextBox
    Friend WithEvents CBO_AtmPressureUnits As System.Windows.Forms.ComboBox
    Friend WithEvents BTN_OK As System.Windows.Forms.Button
    Friend WithEvents BTN_Cancel As System.Windows.Forms.Button

End Class
