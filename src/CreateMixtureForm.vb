''' <summary>
''' Picks a fluid from the engine's list, or makes a mixture of several with their percentages, a
''' name and a fraction basis. OK adds the new fluid as the last node of MainForm's tree, where
''' SetupWorkingFluid reads it.
''' </summary>
Public Class CreateMixtureForm

    ''' <summary>
    ''' Parallel to LST_Fluids: item i of the list has the IR FluidIRs(i). AFTGetFluidList fills
    ''' both at load.
    ''' </summary>
    Private FluidIRs() As Integer
    Private MixtureMode As Boolean
    ''' <summary>
    ''' These three lists and LST_Components hold one entry per component in the same order, so a
    ''' single index adds or removes a component in all of them.
    ''' </summary>
    Private ReadOnly ComponentIRs As New List(Of Integer)
    Private ReadOnly ComponentNames As New List(Of String)
    Private ReadOnly ComponentPercents As New List(Of Single)

    Private Sub CreateMixtureForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        SetFonts(Me)

        Dim Names() As String = Nothing
        CPWCOMP.AFTGetFluidList(Names, FluidIRs)
        LST_Fluids.Items.AddRange(Names)

    End Sub

    Friend Sub ShowPureData()
        MixtureMode = False
        Me.Text = "Select Single Fluid"
        GBX_Mixture.Visible = False
    End Sub

    Friend Sub ShowMixtureData()
        MixtureMode = True
        Me.Text = "Select Mixture"
        GBX_Mixture.Visible = True
        ' Mole is checked only when the shared MixtureBasis is mole; any other value checks mass.
        OPT_Basis_Mole.Checked = (MixtureBasis = PU.INP_Mole)
        OPT_Basis_Mass.Checked = Not OPT_Basis_Mole.Checked
    End Sub

    Private Sub BTN_AddComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_AddComponent.Click

        If LST_Fluids.SelectedIndex < 0 Then
            MsgBox("Please select a fluid to add.", vbInformation, AFTAppName)
            Exit Sub
        End If

        ' Read in the current culture with no message; unreadable text gives 0, which the next
        ' check refuses.
        Dim Percent As Single = CSingle(TXT_Percent.Text, True, False)
        If Percent <= 0 Then
            MsgBox("Please enter the component's percentage.", vbInformation, AFTAppName)
            Exit Sub
        End If

        ComponentIRs.Add(FluidIRs(LST_Fluids.SelectedIndex))
        ComponentNames.Add(CStr(LST_Fluids.SelectedItem))
        ComponentPercents.Add(Percent)
        ' The shown text has the form "Water (25%)", the trailing parenthetical that
        ' RemoveEndParentheticalString strips.
        LST_Components.Items.Add(LST_Fluids.SelectedItem & " (" & Percent.ToString & "%)")

    End Sub

    Private Sub BTN_RemoveComponent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_RemoveComponent.Click

        Dim Index As Integer = LST_Components.SelectedIndex
        If Index < 0 Then
            Beep()
            Exit Sub
        End If

        ComponentIRs.RemoveAt(Index)
        ComponentNames.RemoveAt(Index)
        ComponentPercents.RemoveAt(Index)
        LST_Components.Items.RemoveAt(Index)

    End Sub

    Private Sub BTN_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_OK.Click

        If MixtureMode Then

            Dim Total As Single = ComponentPercents.Sum()
            Dim MessageText As String = Nothing
            If ComponentIRs.Count < 2 Then
                MessageText = "Please add at least two components."
            ElseIf Math.Abs(Total - 100) > 0.001 Then
                MessageText = "The percentages add up to " & Total.ToString & ". They must add up to 100."
            ElseIf String.IsNullOrWhiteSpace(TXT_MixtureName.Text) Then
                MessageText = "Please enter a name for the mixture."
            End If
            If MessageText IsNot Nothing Then
                MsgBox(MessageText, vbInformation, AFTAppName)
                Exit Sub
            End If

            ' Sets the shared basis, which GetMixtureBasis then reports to the worksheet
            ' functions.
            MixtureBasis = If(OPT_Basis_Mole.Checked, PU.INP_Mole, PU.INP_Mass)

            ' A mixture node has no key; its children are the components, keyed by IR, with the
            ' fraction (0 to 1) in their Tag.
            Dim MixtureNode As TreeNode = MainForm.TVW_ProjectFluids.Nodes.Add(TXT_MixtureName.Text.Trim())
            For i As Integer = 0 To ComponentIRs.Count - 1
                ' Each component is keyed by its IR as text, which SysPropGetIR parses. For
                ' example, 25% is stored as Tag "0.25" in the invariant culture.
                MixtureNode.Nodes.Add(CStr(ComponentIRs(i)), ComponentNames(i) & " (" & ComponentPercents(i).ToString & "%)").Tag =
                    (ComponentPercents(i) / 100).ToString(Globalization.CultureInfo.InvariantCulture)
            Next

        Else

            If LST_Fluids.SelectedIndex < 0 Then
                MsgBox("Please select a fluid.", vbInformation, AFTAppName)
                Exit Sub
            End If

            ' A pure fluid is a single node keyed by its IR, so SysPropFluidType gives 0 for it.
            MainForm.TVW_ProjectFluids.Nodes.Add(CStr(FluidIRs(LST_Fluids.SelectedIndex)), CStr(LST_Fluids.SelectedItem))

        End If

        ' Only reached once a node has been added; each earlier Exit Sub leaves the form open for
        ' correction.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

End Class
