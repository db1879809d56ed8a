Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports Microsoft.Graph.Models
Imports MicrosoftGraphFunctions

' 017 MicrosoftGraphFunctions: a OneDrive item's name parts and its thumbnail download.
Public Class GraphTests

    <Fact>
    Public Sub OneDriveItemSplitsNameAndLoadsItsThumbnail()
        Dim png As Byte()
        Using picture As New Bitmap(32, 24), stream As New MemoryStream()
            picture.Save(stream, ImageFormat.Png)
            png = stream.ToArray()
        End Using
        Dim url = Loopback.Serve(1, Function(request) New Loopback.Reply With {.Body = If(request.Line.Contains("/thumbnails/0/c32x24/content"), png, New Byte() {})})
        Dim item As New OneDriveItem(Nothing, New DriveItem With {.Id = "01ABC", .Name = "Report.final.docx", .File = New FileObject()})
        Assert.Equal("Report.final", item.Name)
        Assert.Equal(".docx", item.Extension)
        Dim thumbnail = item.GetImageFromURL(url & "/v1.0/drives/d1/items/01ABC/thumbnails/0/c32x24/content")
        Assert.Equal(New Size(32, 24), thumbnail.Size)
        Assert.Null(item.GetImageFromURL(""))
    End Sub

End Class
