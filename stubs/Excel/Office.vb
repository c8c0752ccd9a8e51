' Stand-in for Office's shared types (Microsoft.Office.Core), which no registry serves here: the COM
' add-ins Excel has loaded, and the ribbon interfaces. RibbonHost plays Excel's part of the ribbon: it
' reads the add-in's XML, asks its getEnabled callbacks and calls its onAction callbacks by name.

Namespace Microsoft.Office.Core

    Public Interface IRibbonExtensibility
        Function GetCustomUI(ByVal RibbonID As String) As String
    End Interface

    Public Interface IRibbonControl
        ReadOnly Property Id As String
    End Interface

    Public Interface IRibbonUI
        Sub Invalidate()
    End Interface

    Public Class COMAddIn
        Public Description As String
        Public ProgId As String
        Public [Object] As Object
    End Class

    Public Class COMAddIns
        Inherits Microsoft.Office.Interop.Excel.ItemList(Of COMAddIn)

        Private ReadOnly Host As Object

        Public Sub New(ByVal Application As Object)
            Host = Application
        End Sub

        ''' <summary>
        ''' Loads a COM add-in as Excel does at start: creates its class by ProgId, connects it and,
        ''' when it has one, loads its ribbon.
        ''' </summary>
        Public Function Add(ByVal ProgId As String) As COMAddIn
            Dim Instance As Object = CreateObject(ProgId)
            Dim AddIn As New COMAddIn With {.ProgId = ProgId, .Description = ProgId}
            For Each Attr As ComponentModel.DescriptionAttribute In Instance.GetType().GetCustomAttributes(GetType(ComponentModel.DescriptionAttribute), True)
                AddIn.Description = Attr.Description
            Next
            Items.Add(AddIn)
            Instance.OnConnection(Host, AddIn)
            If TypeOf Instance Is IRibbonExtensibility Then
                Host.Ribbon = New RibbonHost(Instance)
            End If
            Return AddIn
        End Function
    End Class

    Public Class RibbonHost
        Implements IRibbonUI

        Private Class Control
            Implements IRibbonControl
            Public Property Id As String Implements IRibbonControl.Id
            Public OnAction As String
            Public GetEnabled As String
            Public Enabled As Boolean
        End Class

        Private ReadOnly Owner As Object
        Private ReadOnly Buttons As New Dictionary(Of String, Control)

        Public Sub New(ByVal Owner As IRibbonExtensibility)
            Me.Owner = Owner
            Dim Doc As New XmlDocument
            Doc.LoadXml(Owner.GetCustomUI("Microsoft.Excel.Workbook"))
            For Each Node As XmlElement In Doc.GetElementsByTagName("button", Doc.DocumentElement.NamespaceURI)
                Buttons(Node.GetAttribute("id")) = New Control With {.Id = Node.GetAttribute("id"),
                    .OnAction = Node.GetAttribute("onAction"), .GetEnabled = Node.GetAttribute("getEnabled")}
            Next
            Dim OnLoad As String = Doc.DocumentElement.GetAttribute("onLoad")
            If OnLoad <> "" Then CallByName(Owner, OnLoad, CallType.Method, Me)
            Invalidate()
        End Sub

        ''' <summary>
        ''' Asks every getEnabled callback again, as Excel does after the add-in invalidates its ribbon.
        ''' </summary>
        Public Sub Invalidate() Implements IRibbonUI.Invalidate
            For Each Button As Control In Buttons.Values
                Button.Enabled = Button.GetEnabled = "" OrElse CallByName(Owner, Button.GetEnabled, CallType.Method, Button)
            Next
        End Sub

        Public Function IsEnabled(ByVal Id As String) As Boolean
            Return Buttons(Id).Enabled
        End Function

        ''' <summary>
        ''' Clicks a button; a disabled button does nothing and gives False.
        ''' </summary>
        Public Function Press(ByVal Id As String) As Boolean
            Dim Button As Control = Buttons(Id)
            If Not Button.Enabled Then Return False
            CallByName(Owner, Button.OnAction, CallType.Method, Button)
            Return True
        End Function
    End Class

End Namespace
