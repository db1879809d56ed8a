Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO

' Layer-2 libraries on the model: each job through the part's own code.
Public Class LibrariesTests

    Private Shared Function TempFile(extension As String) As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & extension)
    End Function

    <Fact>
    Public Sub TiffIsMadeFromAPictureAndUnknownFilesAreRefused()
        Dim png = TempFile(".png"), tiff = TempFile(".tiff")
        Using picture As New Bitmap(40, 20)
            picture.Save(png, ImageFormat.Png)
        End Using
        Dim converter As New TiffCreationFunctions.ToTiffConverter(Nothing)
        Assert.True(converter.ConvertToTiff(png, tiff))
        Using result = Image.FromFile(tiff)
            Assert.Equal(New Size(40, 20), result.Size)
        End Using
        Dim unknown = TempFile(".abc")
        File.WriteAllText(unknown, "x")
        Assert.False(converter.ConvertToTiff(unknown, TempFile(".tiff")))
    End Sub

End Class
