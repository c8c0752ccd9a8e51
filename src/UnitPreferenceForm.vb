''' <summary>
''' Picks the preferred unit of each unit category and the atmospheric pressure that gauge units
''' are relative to. OK stores them in ParameterData and on the active sheet; Cancel changes nothing.
''' </summary>
Public Class UnitPreferenceForm

    Private CBO_Units() As ComboBox

    Private Sub UnitPreferenceForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        SetFonts(Me)

        ReDim CBO_Units(UnitLists.Length - 1)
        For i As Integer = 0 To UnitLists.Length - 1
            CBO_Units(i) = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Name = "CBO_Units" & i, .Width = 150}
            CBO_Units(i).Items.AddRange(UnitLists(i))
            CBO_Units(i).SelectedItem = ParameterData.PreferredUnits(i)
            If CBO_Units(i).SelectedIndex < 0 Then CBO_Units(i).SelectedIndex = 0
            TLP_Units.Controls.Add(New Label With {.Text = UnitCategoryNames(i) & ":", .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, i)
            TLP_Units.Controls.Add(CBO_Units(i), 1, i)
        Next

        ' Atmospheric pressure is absolute, so gauge units are not offered for it.
        CBO_AtmPressureUnits.Items.AddRange(Array.FindAll(UnitLists(unitCategory.UPressure), Function(Units) Not IsGauge(Units)))
        CBO_AtmPressureUnits.SelectedItem = ParameterData.AtmosphericPressureUnits
        If CBO_AtmPressureUnits.SelectedIndex < 0 Then CBO_AtmPressureUnits.SelectedIndex = 0
        TXT_AtmPressure.Text = ParameterData.AtmosphericPressure.ToString

    End Sub

    Private Sub BTN_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_OK.Click

        Dim Pressure As Double
        If Not Double.TryParse(TXT_AtmPressure.Text, Pressure) Then
            MsgBox("Please enter the atmospheric pressure as a number.", vbInformation, AFTAppName)
            Exit Sub
        End If

        For i As Integer = 0 To CBO_Units.Length - 1
            ParameterData.PreferredUnits(i) = CStr(CBO_Units(i).SelectedItem)
        Next
        ParameterData.AtmosphericPressure = Pressure
        ParameterData.AtmosphericPressureUnits = CStr(CBO_AtmPressureUnits.SelectedItem)
        ParameterData.PAtmPSIA = ConvertPressure(Pressure, ParameterData.AtmosphericPressureUnits, "psia")

        SaveUnitPrefsToWorksheet(ExcelApp.ActiveWorkbook.ActiveSheet)

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

End Class
