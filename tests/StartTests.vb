Imports Microsoft.Office.Core

Public Class StartTests

    <Fact>
    Public Sub StartRefusesTheLicenceAndLeavesTheCalculationItemsOff()
        RunOnUi(Sub()
                    Dim App = StartExcel()
                    Assert.Contains(Messages, Function(M) M.Contains("No licence file"))
                    Assert.False(InitializedAddIn)
                    Assert.True(EXE_Mode)
                    Assert.False(App.Ribbon.IsEnabled("SelectFluids"))
                    Assert.False(App.Ribbon.IsEnabled("UnitPreferences"))
                    Assert.True(App.Ribbon.IsEnabled("About"))
                    Assert.IsAssignableFrom(Of ISharedObject)(App.COMAddIns.Cast(Of COMAddIn).Single().Object)
                    Assert.True(IO.File.Exists(INI_FileName))
                    Assert.Equal("*** Error - Chempak not initialized", CPExcelFunctions.CPDensity(14.7, 70, "P", "T"))
                End Sub)
    End Sub

End Class
