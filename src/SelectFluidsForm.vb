Option Explicit On

Public Class SelectFluidsForm

    ' Project fluids array and array of radio buttons
    Friend CPFluidName() As String, CPFluidNameAlias() As String, NumFluidAlias As Integer
    ''' <summary>
    ''' Order must stay Mass then Mole, because the index into this array plus one is the value
    ''' stored in MixtureBasis.
    ''' </summary>
    Private OPT_MixtureBasis() As RadioButton

    Private Sub SelectFluidsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Set radio button array in order
        OPT_MixtureBasis = New RadioButton() {OPT_MixtureBasis_Mass, OPT_MixtureBasis_Mole}

        ' Set fonts on form
        SetFonts(Me)

        ' Set title of input form
        Me.Text = "Fluids in worksheet " + Chr(34) + ExcelApp.ActiveWorkbook.ActiveSheet.Name + Chr(34)

        ' Set Minimum and Maximum sizes
        Me.MinimumSize = Me.Size
        ' The width stays fixed while the height may grow up to the screen height.
        Me.MaximumSize = New Size(Me.Size.Width, My.Computer.Screen.Bounds.Height)

        ' Show which option is selected for component basis
        OPT_MixtureBasis(MixtureBasis - 1).Checked = True

        ' Load tree view with fluids
        LoadTree()

    End Sub

    Private Sub SelectFluidsForm_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated

        ' Expand all the nodes in the treeview after the user returns to this form
        TVW_ProjectFluids.ExpandAll()

    End Sub

    ''' <summary>
    ''' Load runs only on first show, so the tree is rebuilt from ExcelFluids here and a reshown
    ''' form does not keep the cancelled edits.
    ''' </summary>
    Private Sub BTN_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Cancel.Click

        ' Load tree view with fluids
        LoadTree()

        ' Hide form
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub BTN_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_OK.Click

        ' Check if a component basis has been selected
        Dim SelectedIndex As Integer = GetOption(OPT_MixtureBasis)
        ' GetOption gives -1 when no button is checked; otherwise the index plus one becomes
        ' MixtureBasis, e.g. Mole at index 1 gives 2.
        If SelectedIndex = -1 Then
            MsgBox("Please select a fraction basis.", vbInformation, AFTAppName)
            Exit Sub
        End If

        ' Set the mixture basis
        MixtureBasis = SelectedIndex + 1

        ' Set the excel fluids array to projectfluids
        ExcelFluids = TempExcelFluids

        ' Load tree view with fluids
        LoadTree()

        ' Hide form
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub BTN_SelectSingleFluid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_SelectSingleFluid.Click

        ' In EXE_Mode errors are skipped, so the cursor reset below is still reached.
        If EXE_Mode Then On Error Resume Next
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Bring up the create mixture dialog to select a pure component
        Dim CMF As New CreateMixtureForm
        CMF.ShowPureData()
        If CMF.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            SetupWorkingFluid(WorkingForm.PureData)
            TreeNodeClicked(Nothing)
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub BTN_SelectMixture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_SelectMixture.Click

        ' In EXE_Mode errors are skipped, so the cursor reset below is still reached.
        If EXE_Mode Then On Error Resume Next
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Bring up the create mixture dialog to select a mixture
        Dim CMF As New CreateMixtureForm
        CMF.ShowMixtureData()
        If CMF.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            SetupWorkingFluid(WorkingForm.Mixture)
            TreeNodeClicked(Nothing)

            ' Synchronize the mixture basis with the selection in Create Mixture Form
            Select Case MixtureBasis
                ' Other MixtureBasis values leave the radio buttons unchanged.
                Case PU.INP_Mass
                    OPT_MixtureBasis_Mass.Checked = True
                Case PU.INP_Mole
                    OPT_MixtureBasis_Mole.Checked = True
            End Select
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub BTN_RemoveFluid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_RemoveFluid.Click

        ' Return if there are no fluids
        If TVW_ProjectFluids.Nodes.Count = 0 OrElse TVW_ProjectFluids.SelectedNode Is Nothing Then
            Beep()
            Exit Sub
        End If

        ' Remove from array and tree view
        Dim CurrentNode As TreeNode = TVW_ProjectFluids.SelectedNode
        ' Child nodes are parts of a mixture, so removal always acts on the top-level fluid node.
        If Not CurrentNode.Parent Is Nothing Then
            CurrentNode = CurrentNode.Parent
        End If
        ' Index is read before the node is removed, since a removed node no longer holds its
        ' position.
        RemoveFluidFromArray(TempExcelFluids, CurrentNode.Index)
        TVW_ProjectFluids.Nodes.Remove(CurrentNode)

        ' Select a node on the tree and load alias edit fields
        TreeNodeClicked(Nothing)

    End Sub

    ''' <summary>
    ''' Nodes are kept expanded so mixture components always stay visible.
    ''' </summary>
    Private Sub TVW_ProjectFluids_AfterCollapse(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TVW_ProjectFluids.AfterCollapse

        ' Don't allow a node to collapse
        e.Node.Expand()

    End Sub

    Private Sub TVW_ProjectFluids_NodeMouseClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TVW_ProjectFluids.NodeMouseClick

        ' Select a node on the tree and load alias edit fields
        TreeNodeClicked(e.Node)

    End Sub

    Private Sub TXT_Alias_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TXT_Alias.KeyDown

        ' Check for return key pressed
        If e.KeyCode = Keys.Return Then
            BTN_SetAlias.PerformClick()
        End If

    End Sub

    Private Sub BTN_SetAlias_Click(sender As Object, e As System.EventArgs) Handles BTN_SetAlias.Click

        ' Return if no fluids or selected node is a mixture
        If TVW_ProjectFluids.Nodes.Count = 0 OrElse NodeIsMixture(TVW_ProjectFluids.SelectedNode) Then
            Beep()
            Exit Sub
        End If

        ' Set internal name and alias name
        Dim FluidName As Object = TXT_Alias.Tag
        Dim AliasName As String = TXT_Alias.Text

        ' Set the alias name in the TempExcelFluids array
        SetAliasName(TempExcelFluids, FluidName, AliasName)

        ' Change text in project fluids treeview
        If TVW_ProjectFluids.SelectedNode.Parent Is Nothing Then
            If FluidName = AliasName Then
                TVW_ProjectFluids.SelectedNode.Text = FluidName
            Else
                TVW_ProjectFluids.SelectedNode.Text = AliasName + " (" + FluidName + ")"
            End If
        End If

    End Sub

    Private Sub BTN_ResetAlias_Click(sender As Object, e As System.EventArgs) Handles BTN_ResetAlias.Click

        ' Return if no fluids or selected node is a mixture
        If TVW_ProjectFluids.Nodes.Count = 0 OrElse NodeIsMixture(TVW_ProjectFluids.SelectedNode) Then
            Beep()
            Exit Sub
        End If

        ' Set internal name
        Dim FluidName As Object = TXT_Alias.Tag

        ' Set textbox to internal name
        TXT_Alias.Text = FluidName

        ' Reset the alias name in the TempExcelFluids array
        SetAliasName(TempExcelFluids, FluidName, FluidName)

        ' Change text back to internal name
        TVW_ProjectFluids.SelectedNode.Text = FluidName

    End Sub

    ''' <summary>
    ''' Rebuilds the tree from ExcelFluids in array order, so each top-level node's Index matches
    ''' its position in TempExcelFluids. Nothing or an empty list leaves the tree empty.
    ''' </summary>
    Private Sub LoadTree()

        ' Remove any fluid nodes in tree
        If TVW_ProjectFluids.Nodes.Count > 0 Then
            TVW_ProjectFluids.Nodes.Clear()
        End If

        ' Make a copy of incoming 'Project Fluids' array
        TempExcelFluids = If(ExcelFluids Is Nothing, Nothing, Array.ConvertAll(ExcelFluids, Function(Fluid) Fluid.Clone()))

        ' Check to see if any project fluids exist 
        If Not ExcelFluids Is Nothing Then
            ' Load fluids in tree
            For i% = 0 To ExcelFluids.Count - 1
                LoadFluidIntoTree(ExcelFluids(i))
            Next i%

            ' Expand all nodes in tree
            TVW_ProjectFluids.ExpandAll()
        End If

        TreeNodeClicked(Nothing)

    End Sub

End Class
