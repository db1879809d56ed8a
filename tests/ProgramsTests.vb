Imports System.IO
Imports System.Windows.Forms

' 021 Setup: the install folder check and which registered product is GartaNia or its add-in; the
' install through the Windows Installer stand-in (stubs/WindowsInstaller).
Public Class SetupTests

    <Fact>
    Public Sub Install_PutsThePackagesFilesIntoTheTypedFolder()
        Dim here = Path.GetDirectoryName(GetType(InstallTry).Assembly.Location)
        Dim installer = Path.GetFullPath(Path.Combine(here, "..", "..", "..", "stubs", "WindowsInstaller"))
        Dim work = Path.Combine(Path.GetTempPath(), "setup-" & Guid.NewGuid().ToString("N"))
        For Each key In {"uninstall", "installer/userdata/s-1-5-18/products"}
            Directory.CreateDirectory(Path.Combine(work, "registry/LocalMachine/software/microsoft/windows/currentversion", key))
        Next
        Directory.CreateDirectory(Path.Combine(work, "files/lang"))
        File.WriteAllText(Path.Combine(work, "files/lang/da.txt"), "Dansk")
        ' Setup finds its package beside the program that runs it: here, this assembly.
        Dim package = Path.Combine(here, "GartaNiaSetup.msi")
        Process.Start("sh", $"""{installer}/package.sh"" ""{work}/files"" ""{package}"" GartaNia {{D1A7FD2D-F2D5-494F-968B-DA1BF38E86B4}}").WaitForExit()
        Try
            Dim info As New ProcessStartInfo("mono", $"""{GetType(InstallTry).Assembly.Location}"" setup ""{work}/target""") With {.UseShellExecute = False, .RedirectStandardOutput = True}
            info.EnvironmentVariables("PATH") = installer & ":" & Environment.GetEnvironmentVariable("PATH")
            info.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(work, "registry")
            Using child = Process.Start(info)
                Dim output = child.StandardOutput.ReadToEndAsync()
                If Not child.WaitForExit(60000) Then child.Kill()
                Assert.Contains("message: Installation complete!", output.Result)
            End Using
            Assert.Equal("Dansk", File.ReadAllText(Path.Combine(work, "target/lang/da.txt")))
        Finally
            File.Delete(package)
        End Try
    End Sub

    <Fact>
    Public Sub Install_OfAPackageTheInstallerCannotOpenIsNotToldComplete()
        Dim here = Path.GetDirectoryName(GetType(InstallTry).Assembly.Location)
        Dim installer = Path.GetFullPath(Path.Combine(here, "..", "..", "..", "stubs", "WindowsInstaller"))
        Dim work = Path.Combine(Path.GetTempPath(), "setup-" & Guid.NewGuid().ToString("N"))
        For Each key In {"uninstall", "installer/userdata/s-1-5-18/products"}
            Directory.CreateDirectory(Path.Combine(work, "registry/LocalMachine/software/microsoft/windows/currentversion", key))
        Next
        Directory.CreateDirectory(Path.Combine(work, "files"))
        Dim package = Path.Combine(here, "GartaNiaSetup.msi")
        Process.Start("sh", $"""{installer}/package.sh"" ""{work}/files"" ""{package}"" GartaNia {{D1A7FD2D-F2D5-494F-968B-DA1BF38E86B4}}").WaitForExit()
        ' Cut short after its first lines: the installer cannot open it and ends with 1619.
        File.WriteAllText(package, "#!/usr/bin/env msiexec" & vbLf & "ProductName=GartaNia" & vbLf)
        Try
            Dim info As New ProcessStartInfo("mono", $"""{GetType(InstallTry).Assembly.Location}"" setup ""{work}/target""") With {.UseShellExecute = False, .RedirectStandardOutput = True}
            info.EnvironmentVariables("PATH") = installer & ":" & Environment.GetEnvironmentVariable("PATH")
            info.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(work, "registry")
            Using child = Process.Start(info)
                Dim output = child.StandardOutput.ReadToEndAsync()
                If Not child.WaitForExit(60000) Then child.Kill()
                Assert.Contains("message: An error occured while installing GartaNia", output.Result)
                Assert.DoesNotContain("Installation complete!", output.Result)
            End Using
        Finally
            File.Delete(package)
        End Try
    End Sub

    <Fact>
    Public Sub InstallFolderNeedsADirectoryPartOrAnExistingFolder()
        Using form As New Global.Setup.InstallForm()
            Assert.False(form.ValidatePath("GartaNia"))
            Assert.False(form.ValidatePath(""))
            Assert.True(form.ValidatePath(IO.Path.GetTempPath()))
            Assert.True(form.ValidatePath("/opt/GartaNia"))
        End Using
    End Sub

    <Fact>
    Public Sub RegisteredProductsAreTold()
        Using form As New Global.Setup.InstallForm()
            form.ApplicationList = New List(Of Global.Setup.ApplicationInfo) From {
                New Global.Setup.ApplicationInfo With {.DisplayName = "GartaNia Outlook Add-in", .UninstallString = "x"},
                New Global.Setup.ApplicationInfo With {.DisplayName = "GartaNia", .UninstallString = "y"}}
            Assert.Equal("y", form.GartaNiaApplication.UninstallString)
            Assert.Equal("x", form.OutlookApplication.UninstallString)
            form.ApplicationList = New List(Of Global.Setup.ApplicationInfo)
            Assert.Throws(Of InvalidOperationException)(Function() form.GartaNiaApplication)
        End Using
    End Sub

End Class

''' <summary>
''' Setup's form in a process of its own (this assembly's Main with "setup"): the folder typed, Install
''' clicked; each message box is printed and answered Yes (OK where it has no Yes).
''' </summary>
Public Module InstallTry

    Public Function Install(target As String) As Integer
        Dim form As New Global.Setup.InstallForm()
        Dim answer As New Timer With {.Interval = 200}
        AddHandler answer.Tick, Sub()
                                    For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                        Console.WriteLine("message: " & CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(box)))
                                        box.DialogResult = DialogResult.Yes
                                    Next
                                End Sub
        AddHandler form.Shown, Sub()
                                   form.TargetDir = target
                                   answer.Start()
                                   CType(form.Controls.Find("InstallButton", True)(0), Button).PerformClick()
                                   If Not form.IsDisposed Then form.Close()
                               End Sub
        Application.Run(form)
        Return 0
    End Function

End Module
