' Stand-in for Excel, the host program, and its object model (Microsoft.Office.Interop.Excel), which no
' registry serves here. It keeps workbooks, worksheets, custom properties, names and cell values for
' real, raises the events the add-in hooks, installs add-ins and loads COM add-ins (Office.vb). It draws
' nothing and evaluates no formulas; Help only records and prints what it was asked to open.

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlSheetType
        xlWorksheet = -4167
    End Enum

    ''' <summary>
    ''' What Excel's collections share: For Each and Count.
    ''' </summary>
    Public MustInherit Class ItemList(Of T)
        Implements IEnumerable

        Protected ReadOnly Items As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class Application
        Public ReadOnly Workbooks As Workbooks
        Public ReadOnly AddIns As AddIns
        Public ReadOnly COMAddIns As COMAddIns
        ''' <summary>
        ''' The ribbon of the COM add-in that has one; Nothing before it loads.
        ''' </summary>
        Public Ribbon As RibbonHost
        Public StatusBar As Object
        ''' <summary>
        ''' How many full recalculations were asked for, and the last help file and topic opened.
        ''' </summary>
        Public FullCalculations As Integer
        Public LastHelp As String

        Public Event WorkbookOpen(ByVal Wb As Workbook)
        Public Event SheetActivate(ByVal Sh As Object)

        Public Sub New()
            Workbooks = New Workbooks(Me)
            AddIns = New AddIns(Me)
            COMAddIns = New COMAddIns(Me)
        End Sub

        Public Property ActiveWorkbook As Workbook

        Public Sub CalculateFull()
            FullCalculations += 1
        End Sub

        Public Sub Help(Optional ByVal HelpFile As Object = Nothing, Optional ByVal HelpContextID As Object = Nothing)
            LastHelp = HelpFile & If(HelpContextID Is Nothing, "", "#" & HelpContextID)
            Console.WriteLine("Excel Help: " & LastHelp)
        End Sub

        Friend Sub Activated(ByVal Sheet As Worksheet)
            ActiveWorkbook = Sheet.Parent
            RaiseEvent SheetActivate(Sheet)
        End Sub

        Friend Sub Opened(ByVal Wb As Workbook)
            RaiseEvent WorkbookOpen(Wb)
        End Sub
    End Class

    Public Class Workbooks
        Inherits ItemList(Of Workbook)

        Private ReadOnly App As Application

        Friend Sub New(ByVal App As Application)
            Me.App = App
        End Sub

        ''' <summary>
        ''' A new workbook with one sheet, which becomes the active sheet.
        ''' </summary>
        Public Function Add() As Workbook
            Dim Wb As New Workbook("Book" & (Items.Count + 1))
            Wb.Worksheets.Add("Sheet1")
            Items.Add(Wb)
            Wb.Application = App
            Wb.ActiveSheet.Activate()
            Return Wb
        End Function

        ''' <summary>
        ''' Opens a workbook built beforehand (there are no files): WorkbookOpen, then its active sheet
        ''' is activated.
        ''' </summary>
        Public Function Open(ByVal Wb As Workbook) As Workbook
            Items.Add(Wb)
            Wb.Application = App
            App.Opened(Wb)
            Wb.ActiveSheet.Activate()
            Return Wb
        End Function
    End Class

    Public Class Workbook
        Public Name As String
        Public ReadOnly Worksheets As Sheets
        Public Property ActiveSheet As Object
        Friend Application As Application

        Public Sub New(ByVal Name As String)
            Me.Name = Name
            Worksheets = New Sheets(Me)
        End Sub
    End Class

    Public Class Sheets
        Inherits ItemList(Of Worksheet)

        Private ReadOnly Wb As Workbook

        Friend Sub New(ByVal Wb As Workbook)
            Me.Wb = Wb
        End Sub

        Public Function Add(ByVal Name As String) As Worksheet
            Dim Sheet As New Worksheet(Wb, Name)
            Items.Add(Sheet)
            If Wb.ActiveSheet Is Nothing Then Wb.ActiveSheet = Sheet
            Return Sheet
        End Function

    End Class

    Public Class Worksheet
        Public Name As String
        Public ReadOnly Type As XlSheetType = XlSheetType.xlWorksheet
        Public ReadOnly Parent As Workbook
        Public ReadOnly CustomProperties As New CustomProperties
        Public ReadOnly Names As Names
        Private ReadOnly Cells As New Dictionary(Of String, Range)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal Parent As Workbook, ByVal Name As String)
            Me.Parent = Parent
            Me.Name = Name
            Names = New Names(Me)
        End Sub

        Public Function Range(ByVal Cell As String) As Range
            If Not Cells.ContainsKey(Cell) Then Cells(Cell) = New Range
            Return Cells(Cell)
        End Function

        Public Sub Activate()
            Parent.ActiveSheet = Me
            Parent.Application.Activated(Me)
        End Sub
    End Class

    Public Class Range
        Public Property Value As Object
    End Class

    Public Class CustomProperty
        Public Name As String
        Public Value As Object
    End Class

    Public Class CustomProperties
        Inherits ItemList(Of CustomProperty)


        Public Function Add(ByVal Name As String, ByVal Value As Object) As CustomProperty
            Dim Prop As New CustomProperty With {.Name = Name, .Value = Value}
            Items.Add(Prop)
            Return Prop
        End Function
    End Class

    ''' <summary>
    ''' A sheet-level name: Name reads "Sheet!Name", as Excel gives it.
    ''' </summary>
    Public Class Name
        Public Name As String
        Public RefersTo As Object
        Public Visible As Object
    End Class

    Public Class Names
        Inherits ItemList(Of Name)

        Private ReadOnly Sheet As Worksheet

        Friend Sub New(ByVal Sheet As Worksheet)
            Me.Sheet = Sheet
        End Sub

        Public Function Add(ByVal Name As String, ByVal RefersTo As Object, Optional ByVal Visible As Object = True) As Name
            Dim Item As New Name With {.Name = Sheet.Name & "!" & Name, .RefersTo = RefersTo, .Visible = Visible}
            Items.Add(Item)
            Return Item
        End Function
    End Class

    Public Class AddIn
        Public ReadOnly Name As String
        Private ReadOnly App As Application
        Private IsInstalled As Boolean

        Friend Sub New(ByVal App As Application, ByVal FullName As String)
            Me.App = App
            Name = FullName.Substring(FullName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
        End Sub

        ''' <summary>
        ''' Installing an .xll loads its worksheet functions into this Excel.
        ''' </summary>
        Public Property Installed As Boolean
            Get
                Return IsInstalled
            End Get
            Set(ByVal Value As Boolean)
                IsInstalled = Value
                If Value AndAlso Name.EndsWith(".xll", StringComparison.OrdinalIgnoreCase) Then
                    ExcelDna.Integration.ExcelDnaUtil.Application = App
                End If
            End Set
        End Property
    End Class

    Public Class AddIns
        Inherits ItemList(Of AddIn)

        Private ReadOnly App As Application

        Friend Sub New(ByVal App As Application)
            Me.App = App
        End Sub

        Public Function Add(ByVal Filename As String, Optional ByVal CopyFile As Object = Nothing) As AddIn
            Dim Item As New AddIn(App, Filename)
            Items.Add(Item)
            Return Item
        End Function
    End Class

End Namespace
