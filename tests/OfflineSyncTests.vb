' Offline work on a file, behind the licence checks, signed in as demo: the file is taken
' offline with the main window's take-offline button, one of its documents is changed through the
' offline provider without an online one (as the client works offline), its content edited there, and
' the synchronise button sends both back; the test reads what the child printed and the stand-in's data.
Public Class OfflineSyncTests

    <Fact>
    Public Sub AFileTakenOfflineIsKeptLocally_ADocumentChangedOfflineIsSynchronisedToTheServer()
        Dim port = ServerStandIn.FreePort()
        ' The lease agreement's active version holds a content in this copy (the shared data keeps none).
        Dim dataFile = ServerStandIn.CopyData()
        Dim data = XDocument.Load(dataFile)
        Dim records = data.Root.Element("records")
        records.Elements("DocumentVersion").Single(Function(v) CStr(v.Attribute("id")) = "5001").SetAttributeValue("contentPath", "lease-5001.docx")
        records.Add(New XElement("DocumentContent", New XAttribute("path", "lease-5001.docx"), New XAttribute("extension", ".docx"),
                                 New XAttribute("content", Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("Lease of the office premises")))))
        data.Save(dataFile)
        Dim server = ServerStandIn.Start(port, dataFile, ServerStandIn.LogTo("OfflineSyncTests.server.log"))
        Dim output As String
        Try
            output = ExplorerTry.RunInOwnProcess(port, "OfflineSync")
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
        Assert.Contains("kept offline: Lease agreement, Floor plan, Draft lease amendment" & vbLf, output)
        Assert.Contains("content offline: Lease agreement.docx: Lease of the office premises" & vbLf, output)
        Assert.Contains("changed offline: Lease agreement (signed), OfflineUnuploadedUnsynced" & vbLf, output)
        Assert.Contains("kept after synchronising: Lease agreement (signed), FullOffline" & vbLf, output)
        records = XDocument.Load(dataFile).Root.Element("records")
        Dim documents = records.Elements("Document").Where(Function(r) CStr(r.Attribute("fileId")) = "100").ToList()
        Assert.Equal("Lease agreement (signed)", CStr(documents.Single(Function(r) CStr(r.Attribute("id")) = "1000").Attribute("title")))
        Assert.All(documents, Sub(r) Assert.Contains(CStr(r.Attribute("isOffline")), {"1", "true"}))
        Dim newest = records.Elements("DocumentVersion").Where(Function(v) CStr(v.Attribute("documentId")) = "1000").Last()
        Assert.Equal("2.1", CStr(newest.Attribute("majorVersion")) & "." & CStr(newest.Attribute("minorVersion")))
        Dim content = records.Elements("DocumentContent").Single(Function(c) CStr(c.Attribute("path")) = CStr(newest.Attribute("contentPath")))
        Assert.Equal("Lease of the office premises, signed", Text.Encoding.UTF8.GetString(Convert.FromBase64String(CStr(content.Attribute("content")))))
    End Sub
End Class

''' <summary>
''' The file "2026-0001 Office lease" selected in the tree and taken offline; its documents read from
''' the offline folder through 009's offline provider while there is no online provider, the lease
''' agreement's title changed and saved there and its content edited; then the file's synchronise
''' button.
''' </summary>
Public Module OfflineSyncTry
    Public Sub Run(explorer As Windows.Forms.Form)
        IO.File.Delete(IO.Path.Combine(Global.GartaNia.Client.ActionModel.FileAction.OfflineFolderPath, "documents.xml"))
        Dim tree = CType(ExplorerTry.Member(explorer, "OUTree"), DevComponents.AdvTree.AdvTree)
        Dim legal = ExplorerTry.ShowChildren(explorer, OnUi(explorer, Function() tree.Nodes(0)), "Legal")
        Dim file = ExplorerTry.ShowChildren(explorer, ExplorerTry.ShowChildren(explorer, legal, "Contracts"), "2026-0001 Office lease")
        OnUi(explorer, Sub() tree.SelectedNode = file)
        ClickRibbonButton(explorer, "TakeOfflineButtonItem")

        Dim offline = Global.GartaNia.Client.Common.MyApplication.OfflineProvider
        WithoutOnlineProvider(Sub()
                                  Dim kept = Global.GartaNia.Fundamentals.Model.Document.LoadAllMarkedOfflineInFile(offline, 100)
                                  Console.WriteLine("kept offline: " & String.Join(", ", kept.Select(Function(d) d.Title)))
                                  Dim lease = Global.GartaNia.Fundamentals.Model.Document.LoadById(offline, 1000)
                                  Console.WriteLine("content offline: " & IO.Path.GetFileName(lease.CheckOutPath) & ": " & Text.Encoding.UTF8.GetString(offline.Document.GetDocumentContent(1000)))
                                  lease.Title = "Lease agreement (signed)"
                                  lease.Save(False, False, False)
                                  IO.File.WriteAllText(lease.CheckOutPath, "Lease of the office premises, signed")
                                  lease = Global.GartaNia.Fundamentals.Model.Document.LoadById(offline, 1000)
                                  Console.WriteLine("changed offline: " & lease.Title & ", " & lease.OfflineState.ToString())
                              End Sub)

        ClickRibbonButton(explorer, "SynchronizeButtonItem")
        WithoutOnlineProvider(Sub()
                                  Dim lease = Global.GartaNia.Fundamentals.Model.Document.LoadById(offline, 1000)
                                  Console.WriteLine("kept after synchronising: " & lease.Title & ", " & lease.OfflineState.ToString())
                              End Sub)
    End Sub

    ''' <summary>Runs work as the client works offline: without the shared online provider.</summary>
    Private Sub WithoutOnlineProvider(work As Action)
        Dim online = Global.GartaNia.Fundamentals.Model.Provider.SharedOnlineProvider
        Global.GartaNia.Fundamentals.Model.Provider.SharedOnlineProvider = Nothing
        Try
            work()
        Finally
            Global.GartaNia.Fundamentals.Model.Provider.SharedOnlineProvider = online
        End Try
    End Sub

    ''' <summary>
    ''' Clicks the main window's ribbon button and waits for its job. Not a user's press: the buttons lie in
    ''' OrganizationOfflineItemContainer, which the designer hides (GartaNiaExplorer.InitializeComponentPart9.Designer.vb 309) and adds to
    ''' no ribbon bar, and which nothing of the client shows.
    ''' </summary>
    Private Sub ClickRibbonButton(explorer As Windows.Forms.Form, name As String)
        Dim button = CType(ExplorerTry.Member(explorer, name), DevComponents.DotNetBar.ButtonItem)
        OnUi(explorer, Sub() button.RaiseClick())
    End Sub
End Module
