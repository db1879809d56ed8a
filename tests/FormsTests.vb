' The client's forms (issue 30), behind the licence checks, signed in as demo: the jobs run in the
' client's own process (ExplorerTry.RunInOwnProcess), working the main window's own buttons; the test
' reads what they printed and what the stand-in saved in its data file.
Public Class FormsTests

    <Fact>
    Public Sub FormsExplorerListsFormFoldersAndForms_ANewFormFolderIsSavedUnderTheSelectedUnit()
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
        Assert.Matches("children of Legal: [^\n]*Applications", output)
        Dim data = XDocument.Load(dataFile)
        Dim folder = data.Root.Element("records").Elements("FormFolder").Single()
        Assert.Equal({"Applications", "2", "1"}, {CStr(folder.Attribute("name")), CStr(folder.Attribute("parentId")), CStr(folder.Attribute("parentType"))})
    End Sub
End Class

''' <summary>
''' The forms explorer, opened from the administration panel: its tree's form folders, and the forms
''' of a folder in its grid when the folder is selected. Then a new form folder under the unit Legal
''' of the main window's tree (the new form folder button), named in the client's name box.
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

        Dim tree = CType(Member(explorer, "OUTree"), DevComponents.AdvTree.AdvTree)
        Dim legal = ExplorerTry.ShowChildren(explorer, OnUi(explorer, Function() tree.Nodes(0)), "Legal")
        OnUi(explorer, Sub() tree.SelectedNode = legal)
        Dim button = CType(Member(explorer, "NewFormFolderButtonItem"), DevComponents.DotNetBar.ButtonItem)
        explorer.BeginInvoke(New Windows.Forms.MethodInvoker(Sub() button.RaiseClick()))
        Dim box = ExplorerTry.WaitForForm("Form")
        OnUi(box, Sub()
                      AllControls(box).OfType(Of Windows.Forms.TextBox)().First().Text = "Applications"
                      AllControls(box).OfType(Of Windows.Forms.Button)().First(Function(b) b.Text = "OK").PerformClick()
                  End Sub)
        Threading.Thread.Sleep(5000)
        ExplorerTry.ShowChildren(explorer, legal, "Contracts")
    End Sub
End Module
