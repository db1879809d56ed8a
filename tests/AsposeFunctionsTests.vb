' 002 Aspose functions: what the client keeps for the documents it opens.
Public Class AsposeFunctionsTests

    <Fact>
    Public Sub PdfPasswordsAreKeptPerAccount()
        Dim manager As New Gartania.AsposeFunctions.DecryptedPDFSavedPasswordManager()
        manager.SetSavedPasswordForPdfDecryption("anna", "first")
        manager.SetSavedPasswordForPdfDecryption("anna", "s3cret")
        Assert.Equal("s3cret", manager.GetSavedPasswordForPdfDecryption("anna"))
        Assert.Equal("", manager.GetSavedPasswordForPdfDecryption("bob"))
    End Sub

End Class
