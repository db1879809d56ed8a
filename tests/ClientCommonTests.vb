Imports GartaNia.Client.Common.Archiving
Imports GartaNia.Fundamentals.Model

' 003 GartaNiaClientCommon: the archiving report that follows an e-mail import.
Public Class ClientCommonTests

    <Fact>
    Public Sub ArchivingReportNeedsItemsAndStopsAtThePdfLicence()
        Dim folder = IO.Path.GetTempPath()
        Assert.Equal("", New EmailArchivingReport(New GartaNiaObjectList(Of EmailArchivingItemProxy)).Generate(folder, Nothing, True))
        Dim items As New GartaNiaObjectList(Of EmailArchivingItemProxy) From {New EmailArchivingItemProxy With {.MailDisplayText = "Offer", .ErrorText = ""}}
        Assert.Throws(Of IO.FileNotFoundException)(Function() New EmailArchivingReport(items).Generate(folder, Nothing, True))
    End Sub

End Class
