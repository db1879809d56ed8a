' The client's forms, behind the licence checks, signed in as demo: the jobs run in the
' client's own process (ExplorerTry.RunInOwnProcess), working the main window's own buttons; the test
' reads what they printed and what the stand-in saved in its data file.
Public Class FormsTests

    <Fact>
    Public Sub FormsExplorerListsFormFoldersAndForms_ANewFormFolderIsSavedInTheSelectedFile_AFormIsFilledInThere()
        Dim port = ServerStandIn.FreePort()
        Dim dataFile = ServerStandIn.CopyData()
        Dim server = ServerStandIn.Start(port, dataFile, ServerStandIn.LogTo("FormsTests.server.log"))
        Dim output As String
        Try
            output = ExplorerTry.RunInOwnProcess(port, "Forms")
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
        Assert.Contains("children of @Designer_Forms: Form data" & vbLf, output)
        Assert.Contains("forms of Form data: Complaint" & vbLf, output)
        Assert.Contains("confirm: @General_Delete: Complaint?" & vbLf, output)
        Assert.Matches("children of 2026-0001 Office lease: [^\n]*Applications", output)
        Dim data = XDocument.Load(dataFile)
        ' Drafts, made and deleted again, is gone; Applications, in use, stays.
        Dim folder = data.Root.Element("records").Elements("FormFolder").Single()
        Assert.Equal({"Applications", "100", "3"}, {CStr(folder.Attribute("name")), CStr(folder.Attribute("parentId")), CStr(folder.Attribute("parentType"))})
        Assert.Contains("saved empty: False, @Validation_RequiredFieldsAreNotFilledOut" & vbLf, output)
        Assert.Contains("children of 2026-0001 Office lease after the deletes: Applications" & vbLf, output)
        Assert.Contains("window open: False" & vbLf & "shown again: Details=Room 12, Subject=Broken window" & vbLf, output)
        Assert.Contains("delete Applications: @General_InUse" & vbLf, output)
        Assert.Contains("delete Drafts: (no message)" & vbLf, output)
        Assert.DoesNotContain(data.Root.Element("records").Elements("Form"), Function(f) CStr(f.Attribute("name")) = "Complaint")
        Dim formData = data.Root.Element("records").Elements("FormData").Single()
        Assert.Equal({"2", CStr(folder.Attribute("formFolderId")), "<customdata><subject>Broken window</subject><details>Room 12</details></customdata>"},
                     {CStr(formData.Attribute("formId")), CStr(formData.Attribute("parentId")), CStr(formData.Attribute("customData"))})
    End Sub
End Class

''' <summary>
''' The forms explorer, opened from the administration panel: its tree's form folders, and the forms
''' of a folder in its grid when the folder is selected, one of them deleted there. Then a new form folder in the file 2026-0001 Office lease
''' (the New items menu), a form filled in there and opened again, and form folders deleted from the file's list.
''' </summary>
Public Module FormsTry
    Public Sub Run(explorer As Windows.Forms.Form)
        ClickPanelButton(explorer, "FormDesignerButtonItem")
        Dim form = ExplorerTry.WaitForForm("MetaFormsExplorerForm")
        Threading.Thread.Sleep(3000)
        Dim formsTree = CType(Member(form, "FormDesignerTree"), DevComponents.AdvTree.AdvTree)
        OpenChild(OnUi(form, Function() formsTree.Nodes(0)), "Form data")
        Settle(form)
        Dim grid = CType(Member(Member(form, "MetaFormExplorer"), "MetaFormTreeExplorerDataGridView"), Windows.Forms.DataGridView)
        Console.WriteLine("forms of Form data: " & OnUi(form, Function() String.Join(", ", grid.Rows.Cast(Of Windows.Forms.DataGridViewRow)().Select(Function(r) Convert.ToString(r.Cells("ItemName").Value)))))

        ' The form deleted with the forms explorer's Delete button (its row clicked in the grid), the user confirming.
        ClickRow(grid, 0)
        PressShown(form, CType(Member(form, "DeleteButtonItem"), DevComponents.DotNetBar.ButtonItem))
        Console.WriteLine("confirm: " & AnswerMessage("Yes").Split({": "}, 2, StringSplitOptions.None)(1))
        Threading.Thread.Sleep(2000)
        ' The forms explorer closed with its Exit button, the backstage with the GartaNia button.
        PressShown(form, CType(Member(form, "ExitButtonItem"), DevComponents.DotNetBar.BaseItem))
        PressItem(explorer, "StartButton")

        ' A form folder made in the office lease file (the New items menu's new form folder button), named in the client's name box.
        Dim tree = CType(Member(explorer, "OUTree"), DevComponents.AdvTree.AdvTree)
        Dim lease = OpenChild(OpenChild(OpenChild(OnUi(explorer, Function() tree.Nodes(0)), "Legal"), "Contracts"), "2026-0001 Office lease")
        NewFormFolder(explorer, "Applications")
        Dim applications = OpenChild(lease, "Applications")

        ' A form filled in there (the new workflow form button's form): saved first with its mandatory
        ' field empty, then filled in (the New document menu opened first).
        PressItem(explorer, "NewDocumentButton")
        PressSubItem(explorer, "NewWorkflowFormButtonItem", "Request")
        Dim host = ExplorerTry.WaitForForm("DocumentBaseHost")
        Threading.Thread.Sleep(1000)
        Dim design = CType(Member(host, "InnerControl"), Global.GartaNia.Client.UserInterface.BaseClasses.GartaNiaObjectDocumentBase)
        Dim boxes = OnUi(host, Function() AllControls(design).OfType(Of Windows.Forms.TextBox)().ToDictionary(Function(b) b.Name))
        Dim save = OnUi(host, Function() AllControls(design).OfType(Of Windows.Forms.Button)().Single())
        UserInput.TypeInto(boxes("Details"), "Room 12")
        UserInput.Press(save)
        Threading.Thread.Sleep(1500)
        Console.WriteLine("saved empty: " & (Not OnUi(host, Function() host.Visible)) & ", " &
                          OnUi(host, Function() CType(Member(design, "DocumentBaseErrorProvider"), Windows.Forms.ErrorProvider).GetError(boxes("Subject"))))
        UserInput.TypeInto(boxes("Subject"), "Broken window")
        UserInput.Press(save)
        Threading.Thread.Sleep(3000)
        Console.WriteLine("window open: " & OnUi(explorer, Function() Windows.Forms.Application.OpenForms.OfType(Of Windows.Forms.Form)().Any(Function(f) f.GetType().Name = "DocumentBaseHost" AndAlso f.Visible)))

        ' The saved form data opened again: a double-click on it in the folder's list.
        ClickNode(applications)
        Threading.Thread.Sleep(2000)
        ClickRow(CType(Member(Member(explorer, "OUTreeExplorer"), "OUTreeExplorerDataGridView"), Windows.Forms.DataGridView), 0, twice:=True)
        host = ExplorerTry.WaitForForm("DocumentBaseHost")
        Threading.Thread.Sleep(1000)
        Console.WriteLine("shown again: " & OnUi(host, Function() String.Join(", ", AllControls(host).OfType(Of Windows.Forms.TextBox)().Select(Function(b) b.Name & "=" & b.Text))))
        UserInput.Press(OnUi(host, Function() AllControls(host).OfType(Of Windows.Forms.Button)().First()))
        Threading.Thread.Sleep(2000)

        ' The form folders deleted from the file's list (the ribbon's Delete button): Applications holds the form data,
        ' so the client refuses with its message; an empty new one, Drafts, is deleted.
        Console.WriteLine("delete Applications: " & DeleteFormFolder(explorer, lease, "Applications"))
        NewFormFolder(explorer, "Drafts")
        Console.WriteLine("delete Drafts: " & DeleteFormFolder(explorer, lease, "Drafts"))
        ExpandNode(lease)
        Console.WriteLine("children of 2026-0001 Office lease after the deletes: " & AgendaMoreTry.NodeNames(explorer, lease))
    End Sub

    ''' <summary>A new form folder under the selected node, named in the client's name box (the New items menu's new form folder button).</summary>
    Private Sub NewFormFolder(explorer As Windows.Forms.Form, name As String)
        PressItem(explorer, "NewItemsButton")
        PressItem(explorer, "NewFormFolderButtonItem")
        Dim box = ExplorerTry.WaitForForm("Form")
        UserInput.TypeInto(OnUi(box, Function() AllControls(box).OfType(Of Windows.Forms.TextBox)().First()), name)
        PressButton(box, "OK")
        Threading.Thread.Sleep(4000)
    End Sub

    ''' <summary>
    ''' Deletes the form folder with the ribbon's Delete button, its row clicked in the list of its parent (the parent's
    ''' node clicked in the tree), confirming; the client's message after the confirmation.
    ''' </summary>
    Private Function DeleteFormFolder(explorer As Windows.Forms.Form, parent As DevComponents.AdvTree.Node, name As String) As String
        ClickNode(parent)
        Threading.Thread.Sleep(1500)
        Dim grid = CType(Member(Member(explorer, "OUTreeExplorer"), "OUTreeExplorerDataGridView"), Windows.Forms.DataGridView)
        ClickRow(grid, OnUi(grid, Function() grid.Rows.Cast(Of Windows.Forms.DataGridViewRow)().First(Function(r) r.Cells.Cast(Of Windows.Forms.DataGridViewCell)().Any(Function(c) Convert.ToString(c.Value) = name)).Index))
        PressItem(explorer, "DeleteButtonItem")
        AnswerMessage("Yes")
        Threading.Thread.Sleep(2000)
        If Not OnUi(explorer, Function() Windows.Forms.Application.OpenForms.OfType(Of Windows.Forms.Form)().Any(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible)) Then Return "(no message)"
        Return AnswerMessage().Split({": "}, 2, StringSplitOptions.None)(1)
    End Function
End Module
