' Reads the main ribbon of the explorer window into a tree of tabs, ribbon bars, buttons and one
' level of sub-buttons, keeping each item's text, name and key tip. SaveToExcel then writes that
' tree to a spreadsheet, one item per row, and opens it. Call LoadAll before SaveToExcel, under
' the same current-user language. Each KeyTips dictionary holds at most one entry, keyed by that
' language, and it is empty when the control has no key tip.
Imports GartaNia.Fundamentals.Enums

Namespace KeyTips
''' <summary>
''' Holds a ribbon button or a drop-down sub-button. Buttons holds the children, and sub-buttons
''' made by AddSubButtons leave Buttons as Nothing.
''' </summary>
Public Class Button

    Private _Text As String
    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
        End Set
    End Property

    Private _Name As String
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Private _Buttons As List(Of Button)
    Public Property Buttons As List(Of Button)
        Get
            Return _Buttons
        End Get
        Set(value As List(Of Button))
            _Buttons = value
        End Set
    End Property

    Private _KeyTips As Dictionary(Of Languages, String)
    Public Property KeyTips As Dictionary(Of Languages, String)
        Get
            Return _KeyTips
        End Get
        Set(value As Dictionary(Of Languages, String))
            _KeyTips = value
        End Set
    End Property

End Class

''' <summary>
''' Holds one ribbon bar control. Buttons from nested item containers are flattened into this one
''' list.
''' </summary>
Public Class RibbonBar

    Private _Text As String
    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
        End Set
    End Property

    Private _Name As String
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Private _Buttons As List(Of Button)
    Public Property Buttons As List(Of Button)
        Get
            Return _Buttons
        End Get
        Set(value As List(Of Button))
            _Buttons = value
        End Set
    End Property

End Class

Public Class Tab

    ''' <summary>
    ''' These are zero-based Aspose column indexes. Column 0 holds no data and is narrowed to a
    ''' margin after filling.
    ''' </summary>
    Private Const TabColumn As Integer = 1
    Private Const RibbonBarColumn As Integer = 2
    Private Const ButtonColumn As Integer = 3
    Private Const SubButtonColumn As Integer = 4
    Private Const KeyTipColumn As Integer = 5

    Private _Text As String
    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
        End Set
    End Property

    Private _Name As String
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Private _RibbonBars As List(Of RibbonBar)
    Public Property RibbonBars As List(Of RibbonBar)
        Get
            Return _RibbonBars
        End Get
        Set(value As List(Of RibbonBar))
            _RibbonBars = value
        End Set
    End Property

    Private _KeyTips As Dictionary(Of Languages, String)
    Public Property KeyTips As Dictionary(Of Languages, String)
        Get
            Return _KeyTips
        End Get
        Set(value As Dictionary(Of Languages, String))
            _KeyTips = value
        End Set
    End Property

    ''' <summary>
    ''' Each entry in MainRibbon.Items must be a RibbonTabItem, because the typed For Each casts
    ''' every item and a different type would throw.
    ''' </summary>
    Public Shared Function LoadAll() As List(Of Tab)
        Dim Result As New List(Of Tab)
        Dim ribbonTabItems = My.Application.GartaNiaExplorer.MainRibbon.Items

        For Each Item As DevComponents.DotNetBar.RibbonTabItem In ribbonTabItems
            Dim Tab As New Tab
            Tab.Name = Item.Name
            Tab.Text = Item.Text
            Tab.KeyTips = New Dictionary(Of Languages, String)
            ' A key tip is stored only when it is non-empty, so an empty dictionary means "no key
            ' tip", and SaveToExcel checks Count before reading it.
            If Not String.IsNullOrEmpty(Item.KeyTips) Then
                Tab.KeyTips.Add(CType(CType(My.MyApplication.Provider, GartaNia.Fundamentals.Model.Provider).CurrentUser.Language, Languages), Item.KeyTips)
            End If

            Dim panel = Item.Panel
            Tab.RibbonBars = New List(Of RibbonBar)
            ' Every control on the tab's panel is cast to RibbonBar in the same way.
            For Each ribbonBarControl As DevComponents.DotNetBar.RibbonBar In panel.Controls
                Dim Bar As New RibbonBar
                Bar.Text = ribbonBarControl.Text
                Bar.Name = ribbonBarControl.Name
                Bar.Buttons = New List(Of Button)

                AddButtons(ribbonBarControl, Bar)

                Tab.RibbonBars.Add(Bar)
            Next
            Result.Add(Tab)
        Next

        Return Result
    End Function

    ''' <summary>
    ''' Turns the bar's ButtonItems into Buttons in item order. ItemContainers are descended into,
    ''' so layout grouping is lost, and other item types are skipped.
    ''' </summary>
    Private Shared Sub AddButtons(ribbonBar As DevComponents.DotNetBar.RibbonBar, ByRef Bar As RibbonBar)
        For Each baseItem As DevComponents.DotNetBar.BaseItem In ribbonBar.Items
            If TypeOf baseItem Is DevComponents.DotNetBar.ButtonItem Then
                Dim B As New Button
                B.Text = baseItem.Text
                B.Name = baseItem.Name

                B.KeyTips = New Dictionary(Of Languages, String)
                If Not String.IsNullOrEmpty(baseItem.KeyTips) Then
                    B.KeyTips.Add(CType(CType(My.MyApplication.Provider, GartaNia.Fundamentals.Model.Provider).CurrentUser.Language, Languages), baseItem.KeyTips)
                End If

                B.Buttons = New List(Of Button)
                ' Only the direct ButtonItem children become sub-buttons. Deeper menu levels are
                ' not read.
                AddSubButtons(baseItem, B)
                Bar.Buttons.Add(B)
            ElseIf TypeOf baseItem Is DevComponents.DotNetBar.ItemContainer Then
                ' Passes the container to the ItemContainer overload, which recurses the same way
                ' through its SubItems.
                AddButtons(baseItem, Bar)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors the RibbonBar overload but walks SubItems, which lets containers nested at any depth
    ''' add their buttons to the same bar.
    ''' </summary>
    Private Shared Sub AddButtons(itemContainer As DevComponents.DotNetBar.ItemContainer, ByRef Bar As RibbonBar)
        For Each baseItem As DevComponents.DotNetBar.BaseItem In itemContainer.SubItems
            If TypeOf baseItem Is DevComponents.DotNetBar.ButtonItem Then
                Dim B As New Button
                B.Text = baseItem.Text
                B.Name = baseItem.Name

                B.KeyTips = New Dictionary(Of Languages, String)
                If Not String.IsNullOrEmpty(baseItem.KeyTips) Then
                    B.KeyTips.Add(CType(CType(My.MyApplication.Provider, GartaNia.Fundamentals.Model.Provider).CurrentUser.Language, Languages), baseItem.KeyTips)
                End If

                B.Buttons = New List(Of Button)
                AddSubButtons(baseItem, B)

                Bar.Buttons.Add(B)
            ElseIf TypeOf baseItem Is DevComponents.DotNetBar.ItemContainer Then
                AddButtons(baseItem, Bar)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds one level of child ButtonItems to the button. Their Buttons list is never created.
    ''' </summary>
    Private Shared Sub AddSubButtons(buttonItem As DevComponents.DotNetBar.ButtonItem, ByRef button As Button)
        For Each subItem As DevComponents.DotNetBar.BaseItem In buttonItem.SubItems
            If TypeOf subItem Is DevComponents.DotNetBar.ButtonItem Then
                Dim B As New Button
                B.Text = subItem.Text
                B.Name = subItem.Name

                B.KeyTips = New Dictionary(Of Languages, String)
                If Not String.IsNullOrEmpty(subItem.KeyTips) Then
                    B.KeyTips.Add(CType(CType(My.MyApplication.Provider, GartaNia.Fundamentals.Model.Provider).CurrentUser.Language, Languages), subItem.KeyTips)
                End If

                button.Buttons.Add(B)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Writes one row per item, with row 0 as the header. For a tab holding one bar with one button
    ''' and two sub-buttons, the tab goes in row 1, the bar in row 2, the button in row 3, the
    ''' sub-buttons in rows 4 and 5, and row 6 stays blank, so the next tab starts at row 7.
    ''' </summary>
    Public Shared Sub SaveToExcel(tabs As List(Of Tab))
        Dim License As New Aspose.Cells.License
        ' The license file is looked up by a relative name, so it resolves against the process's
        ' current directory.
        License.SetLicense("Aspose.Total.lic")

        Dim Workbook As New Aspose.Cells.Workbook
        Dim Cells As Aspose.Cells.Cells = Workbook.Worksheets(0).Cells

        Workbook.Worksheets(0).Cells(0, TabColumn).PutValue("Tab")
        Workbook.Worksheets(0).Cells(0, RibbonBarColumn).PutValue("Ribbon")
        Workbook.Worksheets(0).Cells(0, ButtonColumn).PutValue("Button")
        Workbook.Worksheets(0).Cells(0, SubButtonColumn).PutValue("SubButton")
        ' The header names the language whose key tips fill the column.
        Workbook.Worksheets(0).Cells(0, KeyTipColumn).PutValue("KeyTip+" + CType(CType(My.MyApplication.Provider, GartaNia.Fundamentals.Model.Provider).CurrentUser.Language, Languages).ToString())

        Dim Counter As Integer = 1
        For Each tab In tabs
            Workbook.Worksheets(0).Cells(Counter, 1).PutValue(tab.Text + "(" + tab.Name + ")")
            If tab.KeyTips.Count > 0 Then
                ' Reads the entry for the current language. If the language changed since LoadAll,
                ' the key is missing and the lookup throws.
                Workbook.Worksheets(0).Cells(Counter, KeyTipColumn).PutValue(tab.KeyTips(CType(CType(My.MyApplication.Provider, GartaNia.Fundamentals.Model.Provider).CurrentUser.Language, Languages)))
            End If

            Counter += 1
            For Each bar In tab.RibbonBars
                Workbook.Worksheets(0).Cells(Counter, 2).PutValue(bar.Text + "(" + bar.Name + ")")

                Counter += 1
                For Each button In bar.Buttons
                    Workbook.Worksheets(0).Cells(Counter, 3).PutValue(button.Text + "(" + button.Name + ")")
                    If button.KeyTips.Count > 0 Then
                        Workbook.Worksheets(0).Cells(Counter, KeyTipColumn).PutValue(button.KeyTips(CType(CType(My.MyApplication.Provider, GartaNia.Fundamentals.Model.Provider).CurrentUser.Language, Languages)))
                    End If

                    Counter += 1
                    For Each subButton In button.Buttons
                        Workbook.Worksheets(0).Cells(Counter, SubButtonColumn).PutValue(subButton.Text + "(" + subButton.Name + ")")
                        If subButton.KeyTips.Count > 0 Then
                            Workbook.Worksheets(0).Cells(Counter, KeyTipColumn).PutValue(subButton.KeyTips(CType(CType(My.MyApplication.Provider, GartaNia.Fundamentals.Model.Provider).CurrentUser.Language, Languages)))
                        End If

                        Counter += 1
                    Next
                Next
            Next
            ' This extra increment leaves a blank row between tabs.
            Counter += 1
        Next

        ' Columns 0, 3 and 4 are autofitted, and then column 0 is forced to width 1, so only
        ' columns 3 and 4 keep their fitted width.
        Workbook.Worksheets(0).AutoFitColumn(0)
        Workbook.Worksheets(0).AutoFitColumn(3)
        Workbook.Worksheets(0).AutoFitColumn(4)
        Workbook.Worksheets(0).Cells.SetColumnWidth(0, 1)

        ' Tab names in column 1 are bolded and bar names in column 2 are italicized. Counter ends
        ' one past the last row written, so the loop also checks that empty row.
        For count = 1 To Counter
            If Not String.IsNullOrEmpty(Workbook.Worksheets(0).Cells(count, 1).StringValue) Then
                Dim style = Workbook.Worksheets(0).Cells(count, 1).GetStyle
                style.Font.IsBold = True
                Workbook.Worksheets(0).Cells(count, 1).SetStyle(style)
            End If

            If Not String.IsNullOrEmpty(Workbook.Worksheets(0).Cells(count, 2).StringValue) Then
                Dim style = Workbook.Worksheets(0).Cells(count, 2).GetStyle
                style.Font.IsItalic = True
                Workbook.Worksheets(0).Cells(count, 2).SetStyle(style)
            End If
        Next

        ' A random name in the temp folder avoids clashes between exports, and the shell file
        ' association opens the saved workbook.
        Dim exportPath As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName() + ".xls")
        Workbook.Save(exportPath)
        Try
            System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo With {.FileName = exportPath, .WindowStyle = ProcessWindowStyle.Normal, .CreateNoWindow = False, .UseShellExecute = True})
        Catch ex As Exception
            ' Any failure to launch the viewer is shown to the user instead of being thrown. The
            ' workbook is already saved at that point.
            Common.MyApplication.MsgBox(ex.ToString, MsgBoxStyle.OkOnly, Nothing, Nothing, "")
        End Try
    End Sub

End Class
End Namespace
