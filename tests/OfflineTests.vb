' Working offline, behind the licence checks, signed in as demo: the client's offline mode
' (what its offline start key runs) in the client's own process; the test reads what it printed.
Public Class OfflineTests

    <Fact>
    Public Sub WorkingOfflineKeepsTheUsersAndSettingsInTheOfflineFolder_AWindowsUserWhoIsNoGartaNiaUserIsTold()
        Dim port = ServerStandIn.FreePort()
        Dim server = ServerStandIn.Start(port, ServerStandIn.CopyData(), ServerStandIn.LogTo("OfflineTests.server.log"))
        Dim output As String
        Try
            output = ExplorerTry.RunInOwnProcess(port, "Offline")
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
        Assert.Contains("offline files: settings.xml, users.xml, usersettings.xml" & vbLf, output)
        Assert.Matches("offline users: demo, second(, \w+)*\n", output)
        Assert.Matches("message: User \S+ in domain \S+ is not registered as GartaNia user\.\n", output)
    End Sub
End Class

''' <summary>
''' The offline mode: the lists the offline provider works from are written to the local offline folder
''' and the offline provider is made anew on it; it looks for the Windows user among the users kept there
''' (the stand-in's users have no domain, so the client tells the user that he is not registered); the
''' users kept there are read back through the offline provider.
''' </summary>
Public Module OfflineTry
    Public Sub Run(explorer As Windows.Forms.Form)
        Dim folder = Global.GartaNia.Client.ActionModel.FileAction.OfflineFolderPath
        Dim names = {"settings.xml", "users.xml", "usersettings.xml"}
        For Each name In names
            IO.File.Delete(IO.Path.Combine(folder, name))
        Next
        explorer.BeginInvoke(New Windows.Forms.MethodInvoker(Sub() explorer.GetType().GetMethod("ShowOfflineMode", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(explorer, Nothing)))
        PrintMessage()
        Console.WriteLine("offline files: " & String.Join(", ", names.Where(Function(n) IO.File.Exists(IO.Path.Combine(folder, n)))))
        ' Read back through the offline provider (User.FromXml reads each user's addresses, e-mail
        ' addresses and phones through its parts).
        Dim users = Global.GartaNia.Client.Common.MyApplication.OfflineProvider.User.LoadAll()
        Console.WriteLine("offline users: " & String.Join(", ", users.Select(Function(u) u.Account)))
    End Sub
End Module
