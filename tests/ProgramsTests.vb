' 021 Setup: the install folder check and which registered product is GartaNia or its add-in.
Public Class SetupTests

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
