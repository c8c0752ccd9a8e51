' The host's part of a start, played by the Excel stand-in: Excel with a workbook loads the add-in by its
' ProgId, as Excel does at start, and a cell calls a worksheet function. Message boxes the add-in shows
' are printed and closed after a moment, so that the run needs no one at the screen.
Module Example

    Sub Main()
        Dim Closer As New Timer With {.Interval = 1500}
        AddHandler Closer.Tick, AddressOf CloseMessageBoxes
        Closer.Start()

        Dim App As New Microsoft.Office.Interop.Excel.Application
        App.COMAddIns.Add("CodeBase.Connect")
        App.Workbooks.Add()
        Console.WriteLine("Select Fluids enabled: " & App.Ribbon.IsEnabled("SelectFluids"))
        Console.WriteLine("=CPDensity(14.7, 70, ""P"", ""T"") gives " & CodeBase.CPExcelFunctions.CPDensity(14.7, 70, "P", "T"))
    End Sub

    Private Sub CloseMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each Box As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Box.GetType().Name = "MessageBoxForm" Then
                Console.WriteLine("Message box: " & Box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Box))
                Box.Close()
            End If
        Next
    End Sub

End Module
