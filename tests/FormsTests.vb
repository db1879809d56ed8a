' The client's forms (issue 30), behind the licence checks, signed in as demo: the jobs run in the
' client's own process (ExplorerTry.RunInOwnProcess), working the main window's own buttons; the test
' reads what they printed and what the stand-in saved in its data file.
Public Class FormsTests

    <Fact>
    Public Sub FormsExplorerListsFormFoldersAndForms_ANewFormFolderIsSavedUnderTheSelectedUnit_AFormIsFilledInThere()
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
        Assert.Contains("default: True" & vbLf & "confirm: @General_Delete: Complaint?" & vbLf, output)
        Assert.Matches("children of Legal: [^\n]*Applications", output)
        Dim data = XDocument.Load(dataFile)
        ' Drafts, made and deleted again, is gone; Applications, in use, stays.
        Dim folder = data.Root.Element("records").Elements("FormFolder").Single()
        Assert.Equal({"Applications", "2", "1"}, {CStr(folder.Attribute("name")), CStr(folder.Attribute("parentId")), CStr(folder.Attribute("parentType"))})
        Assert.Contains("saved empty: False, @Validation_RequiredFieldsAreNotFilledOut" & vbLf, output)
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
''' of a folder in its grid when the folder is selected, one of them made the default and deleted there. Then a new form folder under the unit Legal
''' of the main window's tree (the new form folder button), named in the client's name box. Last, form
''' folders deleted from the tree.
''' </summary>
Public Module FormsTry
    Public Sub Run(explorer As Windows.Forms.Form)
        ClickPanelButton(explorer, "FormDesignerButtonItem")
        Dim form = ExplorerTry.WaitForForm("MetaFormsExplorerForm")
        Threading.Thread.Sleep(3000)
        Dim formsTree = CType(Member(form, "FormDesignerTree"), DevComponents.AdvTree.AdvTree)
        Dim folder = ExplorerTry.ShowChildren(form, OnUi(form, Function() formsTree.Nodes(0)), "Form data")
        OnUi(form, Sub() formsTree.SelectedNode = folder)
        Settle(form)
        Dim grid = CType(Member(Member(form, "MetaFormExplorer"), "MetaFormTreeExplorerDataGridView"), Windows.Forms.DataGridView)
        Console.WriteLine("forms of Form data: " & OnUi(form, Function() String.Join(", ", grid.Rows.Cast(Of Windows.Forms.DataGridViewRow)().Select(Function(r) Convert.ToString(r.Cells("ItemName").Value)))))

        ' The form made the default of its type, then deleted, with the forms explorer's buttons (its
        ' row selected in the focused grid), the user confirming.
        OnUi(form, Sub()
                       grid.Focus()
                       grid.ClearSelection()
                       grid.Rows(0).Selected = True
                   End Sub)
        Dim defaultButton = CType(Member(form, "SetAsDefaultButtonItem"), DevComponents.DotNetBar.ButtonItem)
        OnUi(form, Sub() defaultButton.RaiseClick())
        Console.WriteLine("default: " & Global.GartaNia.Fundamentals.Model.MetaForms.Form.LoadById(Global.GartaNia.Client.Common.MyApplication.Provider, 1).IsDefault)
        Dim deleteButton = CType(Member(form, "DeleteButtonItem"), DevComponents.DotNetBar.ButtonItem)
        form.BeginInvoke(New Windows.Forms.MethodInvoker(Sub() deleteButton.RaiseClick()))
        Dim confirm = ExplorerTry.WaitForForm("MessageBoxForm")
        Console.WriteLine("confirm: " & OnUi(confirm, Function() CStr(Member(confirm, "msgbox_text"))))
        OnUi(confirm, Sub() confirm.Controls.OfType(Of Windows.Forms.Button)().First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick())
        Threading.Thread.Sleep(3000)

        Dim tree = CType(Member(explorer, "OUTree"), DevComponents.AdvTree.AdvTree)
        Dim legal = ExplorerTry.ShowChildren(explorer, OnUi(explorer, Function() tree.Nodes(0)), "Legal")
        NewFormFolder(explorer, tree, legal, "Applications")
        Dim applications = ExplorerTry.ShowChildren(explorer, legal, "Applications")

        ' A form filled in there (the new workflow form button's form): saved first with its mandatory
        ' field empty, then filled in.
        OnUi(explorer, Sub() tree.SelectedNode = applications)
        Settle(explorer)
        Dim formButton = OnUi(explorer, Function() CType(Member(explorer, "NewWorkflowFormButtonItem"), DevComponents.DotNetBar.ButtonItem).SubItems.Cast(Of DevComponents.DotNetBar.ButtonItem)().Single(Function(b) b.Text = "Request"))
        explorer.BeginInvoke(New Windows.Forms.MethodInvoker(Sub() formButton.RaiseClick()))
        Dim host = ExplorerTry.WaitForForm("DocumentBaseHost")
        Dim design = CType(Member(host, "InnerControl"), Global.GartaNia.Client.UserInterface.BaseClasses.GartaNiaObjectDocumentBase)
        Dim boxes = OnUi(host, Function() AllControls(design).OfType(Of Windows.Forms.TextBox)().ToDictionary(Function(b) b.Name))
        OnUi(host, Sub() boxes("Details").Text = "Room 12")
        Console.WriteLine("saved empty: " & OnUi(host, Function() design.ValidateAndSave()) & ", " &
                          OnUi(host, Function() CType(Member(design, "DocumentBaseErrorProvider"), Windows.Forms.ErrorProvider).GetError(boxes("Subject"))))
        OnUi(host, Sub() boxes("Subject").Text = "Broken window")
        host.BeginInvoke(New Windows.Forms.MethodInvoker(Sub() AllControls(design).OfType(Of Windows.Forms.Button)().Single().PerformClick()))
        Threading.Thread.Sleep(3000)
        Console.WriteLine("window open: " & OnUi(explorer, Function() Windows.Forms.Application.OpenForms.OfType(Of Windows.Forms.Form)().Any(Function(f) f.GetType().Name = "DocumentBaseHost")))

        ' The saved form data opened again (the properties job of a form data item).
        Dim reopen As New Global.GartaNia.Client.ActionModel.FormDataAction() With {.Job = Global.GartaNia.Fundamentals.Enums.Job.FormDataAction,
            .Id = CType(Member(design, "FormData"), Global.GartaNia.Fundamentals.Model.WFForm.FormData).FormDataId}
        explorer.BeginInvoke(New Windows.Forms.MethodInvoker(Sub() Call New Global.GartaNia.Client.ActionModel.Action(reopen).Execute()))
        host = ExplorerTry.WaitForForm("DocumentBaseHost")
        Console.WriteLine("shown again: " & OnUi(host, Function() String.Join(", ", AllControls(host).OfType(Of Windows.Forms.TextBox)().Select(Function(b) b.Name & "=" & b.Text))))
        OnUi(host, Sub() host.Close())

        ' The form folders deleted from the tree (its delete key): Applications holds the form data,
        ' so the client refuses with its message; an empty new one, Drafts, is deleted.
        Console.WriteLine("delete Applications: " & DeleteFormFolder(explorer, tree, applications))
        NewFormFolder(explorer, tree, legal, "Drafts")
        Console.WriteLine("delete Drafts: " & DeleteFormFolder(explorer, tree, ExplorerTry.ShowChildren(explorer, legal, "Drafts")))
        ExplorerTry.ShowChildren(explorer, legal, "Applications")
    End Sub

    ''' <summary>A new form folder under the node, named in the client's name box (the new form folder button).</summary>
    Private Sub NewFormFolder(explorer As Windows.Forms.Form, tree As DevComponents.AdvTree.AdvTree, parent As DevComponents.AdvTree.Node, name As String)
        OnUi(explorer, Sub() tree.SelectedNode = parent)
        Dim button = CType(Member(explorer, "NewFormFolderButtonItem"), DevComponents.DotNetBar.ButtonItem)
        explorer.BeginInvoke(New Windows.Forms.MethodInvoker(Sub() button.RaiseClick()))
        Dim box = ExplorerTry.WaitForForm("Form")
        OnUi(box, Sub()
                      AllControls(box).OfType(Of Windows.Forms.TextBox)().First().Text = name
                      AllControls(box).OfType(Of Windows.Forms.Button)().First(Function(b) b.Text = "OK").PerformClick()
                  End Sub)
        Threading.Thread.Sleep(5000)
    End Sub

    ''' <summary>Deletes the form folder node as the tree's delete key does, confirming; the client's messages after the confirmation.</summary>
    Private Function DeleteFormFolder(explorer As Windows.Forms.Form, tree As DevComponents.AdvTree.AdvTree, node As DevComponents.AdvTree.Node) As String
        OnUi(explorer, Sub()
                           tree.SelectedNode = node
                           tree.Focus()
                       End Sub)
        explorer.BeginInvoke(New Windows.Forms.MethodInvoker(Sub() explorer.GetType().GetMethod("DeleteButtonPerformAction").Invoke(explorer, Nothing)))
        Dim confirm = ExplorerTry.WaitForForm("MessageBoxForm")
        OnUi(confirm, Sub() confirm.Controls.OfType(Of Windows.Forms.Button)().First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick())
        Threading.Thread.Sleep(3000)
        Dim message = OnUi(explorer, Function() Windows.Forms.Application.OpenForms.OfType(Of Windows.Forms.Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm"))
        If message Is Nothing Then Return "(no message)"
        Return OnUi(message, Function()
                                 Dim text = CStr(Member(message, "msgbox_text"))
                                 message.Close()
                                 Return text
                             End Function)
    End Function
End Module
