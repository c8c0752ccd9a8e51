<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs each test on one UI thread, where a timer closes every message box (keeping its text in
''' Messages) and plays the steps queued for the dialogs that open, one step a tick.
''' </summary>
Friend Module Harness

    Friend ReadOnly Messages As New List(Of String)
    Private ReadOnly Work As New Concurrent.BlockingCollection(Of Action)
    Private ReadOnly Steps As New Queue(Of Action(Of Form))
    Private UiThread As Thread
    Private StepRunning As Boolean

    Friend Sub RunOnUi(ByVal Body As Action)
        If UiThread Is Nothing Then
            UiThread = New Thread(Sub()
                                      For Each Item As Action In Work.GetConsumingEnumerable()
                                          Item()
                                      Next
                                  End Sub) With {.IsBackground = True}
            UiThread.SetApartmentState(ApartmentState.STA)
            UiThread.Start()
        End If
        Dim Failure As Exception = Nothing
        Dim Done As New ManualResetEventSlim
        Work.Add(Sub()
                     Messages.Clear()
                     Steps.Clear()
                     Dim Clock As New Windows.Forms.Timer With {.Interval = 30}
                     AddHandler Clock.Tick, AddressOf Tick
                     Clock.Start()
                     Try
                         Body()
                     Catch ex As Exception
                         Failure = ex
                     Finally
                         Clock.Dispose()
                         Done.Set()
                     End Try
                 End Sub)
        If Not Done.Wait(TimeSpan.FromSeconds(120)) Then Throw New TimeoutException("A dialog was left open")
        If Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
    End Sub

    ''' <summary>
    ''' Queues what to do in the dialog open at the time: clicks, or closing it.
    ''' </summary>
    Friend Sub OnDialog(Of T As Form)(ByVal DoStep As Action(Of T))
        Steps.Enqueue(Sub(Dialog) DoStep(DirectCast(Dialog, T)))
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        If StepRunning Then Exit Sub
        Dim Dialog As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(F) F.Visible AndAlso F.Modal)
        If Dialog Is Nothing Then Exit Sub
        If Dialog.GetType().Name = "MessageBoxForm" Then
            Messages.Add(CStr(Dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Dialog)))
            Dialog.Close()
        ElseIf Steps.Count > 0 Then
            ' Run outside the timer's tick, so that a dialog the step opens gets ticks of its own.
            Dim DoStep As Action(Of Form) = Steps.Dequeue()
            StepRunning = True
            Dialog.BeginInvoke(Sub()
                                   StepRunning = False
                                   DoStep(Dialog)
                               End Sub)
        End If
    End Sub

    ''' <summary>
    ''' Excel with a workbook, and the add-in loaded as Excel loads it (its licence check refuses).
    ''' </summary>
    Friend Function StartExcel() As Excel.Application
        MainForm = Nothing
        ExcelFluids = Nothing
        Dim App As New Excel.Application
        App.COMAddIns.Add("CodeBase.Connect")
        App.Workbooks.Add()
        Return App
    End Function

    ''' <summary>
    ''' The state InitializeAddIn leaves once its licence checks pass, which the stand-ins never let
    ''' happen: set here by the test itself.
    ''' </summary>
    Friend Function StartLicensed() As Excel.Application
        Dim App As Excel.Application = StartExcel()
        HelpFilePath = BuildFilePath("CPView.chm", 1, 0)
        MainForm = New SelectFluidsForm()
        MixtureBasis = 1
        ExcelRibbon.EnableMenuItems(True)
        InitializedAddIn = True
        Messages.Clear()
        Return App
    End Function

    Friend Function SheetProperty(ByVal Sheet As Excel.Worksheet, ByVal Name As String) As Object
        Return Sheet.CustomProperties.Cast(Of Excel.CustomProperty).Single(Function(P) P.Name = Name).Value
    End Function

    Friend Function PureFluid(ByVal Name As String, ByVal IR As Integer) As CFluid
        Return New CFluid With {.FluidType = fluidType.ftPureFluid, .FluidName = Name, .FluidNameAlias = Name, .CPFluidIR = IR}
    End Function

    ''' <summary>
    ''' Nitrogen and methane, in the given fractions on the given basis.
    ''' </summary>
    Friend Function Mixture(ByVal Name As String, ByVal Basis As Integer, ByVal Nitrogen As Single) As CFluid
        Dim Fluid As New CFluid With {.FluidType = fluidType.ftMixture, .FluidName = Name, .FluidNameAlias = Name, .MixtureFractionType = Basis}
        Fluid.AddMixtureItem()
        Fluid.CPMixture(0) = New CCPMixture With {.FluidName = "Nitrogen", .FluidNameAlias = "Nitrogen", .FluidIR = 2, .MixtureFraction = Nitrogen}
        Fluid.AddMixtureItem()
        Fluid.CPMixture(1) = New CCPMixture With {.FluidName = "Methane", .FluidNameAlias = "Methane", .FluidIR = 3, .MixtureFraction = 1 - Nitrogen}
        Return Fluid
    End Function

End Module
