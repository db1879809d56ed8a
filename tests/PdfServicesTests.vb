Imports System.IO
Imports Adobe.PDFServicesSDK.core
Imports Adobe.PDFServicesSDK.core.auth
Imports Adobe.PDFServicesSDK.pdfops

' 001 PDF Services client: the PDF properties operation against the service's stand-in (stubs/PDFServices).
Public Class PdfServicesTests

    Private Class Token
        Implements IAuthenticator

        Public Function GetApiKey() As String Implements IAuthenticator.GetApiKey
            Return "gartania"
        End Function

        Public Function GetSessionToken() As SessionToken Implements IAuthenticator.GetSessionToken
            Return New SessionToken("pdf-token")
        End Function

        Public Function RefreshSessionToken() As SessionToken Implements IAuthenticator.RefreshSessionToken
            Return GetSessionToken()
        End Function
    End Class

    <Fact>
    Public Sub PropertiesOperationReadsThePagesOfTheUploadedPdf()
        Dim pdf = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".pdf")
        Using document As New PdfSharp.Pdf.PdfDocument()
            document.Info.Title = "Offer"
            document.AddPage() : document.AddPage() : document.AddPage()
            document.Save(pdf)
        End Using
        Dim port = ServerStandIn.FreePort()
        Dim exe = Path.Combine(ServerStandIn.Folder, "..", "PDFServices", "bin", "Debug", "PDFServices.exe")
        Using service = Process.Start(New ProcessStartInfo("mono", $"""{exe}"" {port}") With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
            Try
                service.StandardOutput.ReadLine()
                Dim context As New InternalExecutionContext(New Token(), $"http://127.0.0.1:{port}", New Adobe.PDFServicesSDK.core.http.HttpConfigParams.Builder().WithTimeout(10000).Build())
                Dim operation = PDFPropertiesOperation.CreateNew()
                operation.SetInput(Adobe.PDFServicesSDK.io.FileRef.CreateFromLocalFile(pdf))
                Dim properties = Newtonsoft.Json.Linq.JObject.Parse(operation.Execute(context).Json)
                Assert.Equal(3, CInt(properties("document")("page_count")))
                Assert.Equal("Offer", CStr(properties("document")("info_dict")("Title")))
            Finally
                service.Kill()
            End Try
        End Using
    End Sub

End Class
