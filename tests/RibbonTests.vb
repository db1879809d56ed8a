Imports System.Drawing
Imports System.Windows.Forms

' The main window's ribbon and administration panel and the forms window's ribbon on the 1280x900 screen, behind
' the licence checks (ExplorerTry): each tab and the backstage opened with the mouse, each button shown there
' checked where a user would click it.
Public Class RibbonTests

    <Fact>
    Public Sub EachTabsAndTheAdministrationPanelsShownButtons_LieUncoveredOnTheScreen()
        Dim port = ServerStandIn.FreePort()
        Dim server = ServerStandIn.Start(port, ServerStandIn.CopyData(), ServerStandIn.LogTo("RibbonTests.server.log"))
        Try
            Dim output = ExplorerTry.RunInOwnProcess(port, "Ribbon")
            Assert.Contains("walked: @General_Organization, @AddressBook, @Journal_Items, @General_Search, @Task_Tasks, @General_MailList, " &
                            "@ExternalPublish_ExternalPublishView, @Agenda_AgendaSystem, @General_Signing, @general_digitalmail, administration, " &
                            "forms window: @MetaForms_Forms, @MetaForms_Fields" & vbLf, output)
            Assert.DoesNotContain("not pressable: ", output)
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub DeleteKey_WithADocumentSelectedInTheGrid_DeletesIt()
        Dim port = ServerStandIn.FreePort()
        Dim data = ServerStandIn.CopyData()
        Dim server = ServerStandIn.Start(port, data, ServerStandIn.LogTo("RibbonTests.server.log"))
        Dim output As String
        Try
            output = ExplorerTry.RunInOwnProcess(port, "DeleteKey")
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
        Assert.Contains("deleted by the key: documents of 2026-0001 Office lease: Lease agreement, Draft lease amendment" & vbLf, output)
        Dim document = XDocument.Load(data).Root.Element("records").Elements("Document").Single(Function(d) CStr(d.Attribute("id")) = "1001")
        Assert.Equal("1", CStr(document.Attribute("deleted")))
    End Sub

    <Fact>
    Public Sub UserMenusChangePasswordItem_OpensThePasswordForm()
        Dim port = ServerStandIn.FreePort()
        Dim server = ServerStandIn.Start(port, ServerStandIn.CopyData(), ServerStandIn.LogTo("RibbonTests.server.log"))
        Try
            Assert.Contains("opened: EditCurrentUserPasswordForm, closed" & vbLf, ExplorerTry.RunInOwnProcess(port, "UserMenu"))
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub
End Class

''' <summary>Opens each shown tab of the main ribbon, the backstage and the forms window's tabs with the mouse and prints each shown button that a user could not press there.</summary>
Public Module RibbonTry
    Private ReadOnly Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic

    Public Sub Run(explorer As Form)
        Dim tabs = WalkTabs(explorer)
        Dim ribbon = CType(ExplorerTry.Member(explorer, "MainRibbon"), DevComponents.DotNetBar.RibbonControl)
        UserInput.Press(OnUi(explorer, Function() ribbon.QuickToolbarItems.OfType(Of DevComponents.DotNetBar.ApplicationButton)().First()))
        Threading.Thread.Sleep(1500)
        PrintProblems(explorer, CType(ExplorerTry.Member(explorer, "AdministrationPanel"), Control))
        ' The panel's forms button opens the forms window, whose tabs are walked the same way.
        ClickPanelButton(explorer, "FormDesignerButtonItem")
        Dim forms = ExplorerTry.WaitForForm("MetaFormsExplorerForm")
        Threading.Thread.Sleep(3000)
        Console.WriteLine("walked: " & String.Join(", ", tabs) & ", administration, forms window: " & String.Join(", ", WalkTabs(forms)))
    End Sub

    ''' <summary>Opens each shown tab of the window's ribbon (its MainRibbon) with the mouse and prints each shown button there that a user could not press; returns the tabs' texts.</summary>
    Public Function WalkTabs(window As Form) As List(Of String)
        Dim ribbon = CType(ExplorerTry.Member(window, "MainRibbon"), DevComponents.DotNetBar.RibbonControl)
        Dim tabs = OnUi(window, Function() ribbon.Items.OfType(Of DevComponents.DotNetBar.RibbonTabItem)().Where(Function(t) t.Visible).ToList())
        For Each ribbonTab In tabs
            UserInput.Press(ribbonTab)
            Threading.Thread.Sleep(1500)
            PrintProblems(window, ribbonTab.Panel)
        Next
        Return tabs.Select(Function(t) t.Text).ToList()
    End Function

    Public Sub PrintProblems(window As Form, shown As Control)
        For Each problem In OnUi(window, Function() Problems(shown))
            Console.WriteLine("not pressable: " & problem)
        Next
    End Sub

    ''' <summary>Why each shown item of the bars and item panels in control can't be pressed: its whole view unclipped by its parents; enabled, its middle on the screen and uncovered.</summary>
    Public Function Problems(control As Control) As List(Of String)
        Dim found As New List(Of String)
        For Each bar In Descendants(control).OfType(Of DevComponents.DotNetBar.ItemControl)().Where(Function(b) b.Visible)
            If Environment.GetEnvironmentVariable("RIBBON_VERBOSE") IsNot Nothing Then Console.WriteLine($" bar {bar.Name} {bar.Bounds}")
            For Each item In Leaves(bar.Items)
                Dim view = CType(GetType(DevComponents.DotNetBar.BaseItem).GetField("View", Flags).GetValue(item), Control)
                Dim name = $"{bar.Name}/{item.Name} ({item.Text})"
                If view Is Nothing OrElse Not view.Visible Then
                    found.Add(name & " has no shown view")
                    Continue For
                End If
                Dim whole = view.RectangleToScreen(view.ClientRectangle)
                Dim shown = whole
                Dim parent = view.Parent
                While parent IsNot Nothing
                    shown.Intersect(parent.RectangleToScreen(parent.ClientRectangle))
                    parent = parent.Parent
                End While
                If shown <> whole Then found.Add($"{name} cut off: {whole} shows {shown}")
                If view.Enabled Then
                    Try
                        UserInput.PointOf(view, Nothing)
                    Catch ex As Exception
                        found.Add(name & ": " & ex.GetBaseException().Message)
                    End Try
                End If
                If Environment.GetEnvironmentVariable("RIBBON_VERBOSE") IsNot Nothing Then Console.WriteLine($"  {name} {whole}")
            Next
        Next
        Return found
    End Function

    Private Function Descendants(control As Control) As IEnumerable(Of Control)
        Return control.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Descendants(c)))
    End Function

    ''' <summary>The shown items of a bar, those of its containers in their place.</summary>
    Private Function Leaves(items As DevComponents.DotNetBar.SubItemsCollection) As IEnumerable(Of DevComponents.DotNetBar.BaseItem)
        Return items.Where(Function(i) i IsNot Nothing AndAlso i.Visible).SelectMany(Function(i) If(TypeOf i Is DevComponents.DotNetBar.ItemContainer, Leaves(i.SubItems), {i}))
    End Function
End Module

''' <summary>
''' The floor plan clicked in the explorer grid, then the ribbon's tab (the focus stays in the grid), then the
''' Delete key; the user confirms.
''' </summary>
Public Module DeleteKeyTry
    Public Sub Run(explorer As Form)
        DocumentJobsTry.SelectNode(explorer, "Example Ltd", "Legal", "Contracts", "2026-0001 Office lease")
        DocumentJobsTry.WaitForText(Function() DocumentJobsTry.GridItems(explorer), "Floor plan")
        Dim grid As Object = ExplorerTry.Member(explorer, "OUTreeExplorer")
        Dim rows = CType(grid.OUTreeExplorerDataGridView, DataGridView)
        Dim where = OnUi(explorer, Function()
                                       Dim row = Enumerable.Range(0, CInt(grid.RowsCount)).First(Function(i) CStr(grid.GetOuItemByRowIndex(i).ItemName) = "Floor plan")
                                       Dim shown = rows.GetRowDisplayRectangle(row, True)
                                       Return New Point(shown.X + shown.Width \ 4, shown.Y + shown.Height \ 2)
                                   End Function)
        UserInput.ClickAt(rows, where)
        UserInput.Press(CType(ExplorerTry.Member(explorer, "OrganisationTab"), DevComponents.DotNetBar.BaseItem))
        UserInput.Keys("Delete")
        Dim box = DocumentJobsTry.WaitFor("MessageBoxForm")
        UserInput.Press(OnUi(box, Function() box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Yes")))
        Console.WriteLine("deleted by the key: " & DocumentJobsTry.WaitForText(Function() DocumentJobsTry.GridItems(explorer), "Lease agreement, Draft lease amendment"))
    End Sub
End Module

''' <summary>The user's button on the ribbon opens its menu; its change-password item opens the password form, whose Cancel closes it.</summary>
Public Module UserMenuTry
    Public Sub Run(explorer As Form)
        UserInput.Press(CType(ExplorerTry.Member(explorer, "ButtonUserBasicSettings"), DevComponents.DotNetBar.BaseItem))
        UserInput.Press(CType(ExplorerTry.Member(explorer, "ChangePasswordLabelItem"), DevComponents.DotNetBar.BaseItem))
        Dim form = DocumentJobsTry.WaitFor("EditCurrentUserPasswordForm")
        UserInput.Press(CType(ExplorerTry.Member(form, "CancelButtonItem"), DevComponents.DotNetBar.BaseItem))
        DocumentJobsTry.WaitClosed(form)
        Console.WriteLine($"opened: {form.GetType().Name}, {If(form.Visible, "still open", "closed")}")
    End Sub
End Module
