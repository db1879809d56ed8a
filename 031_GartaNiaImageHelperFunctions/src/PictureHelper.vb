Imports System.Drawing

Public Class PictureHelper

    Public Shared Function GetSizeFilledInDesiredSize(ByVal currentWidth As Integer, ByVal currentHeight As Integer, ByVal desiredWidth As Integer, ByVal desiredHeight As Integer, isLandscape As Boolean) As Size
        'chanche given widht & height of canvas if painting is in landscape
        If isLandscape = True Then
            ' For landscape, the box's width and height are swapped before scaling.
            Dim fakeTempInt As Integer = desiredWidth
            desiredWidth = desiredHeight
            desiredHeight = fakeTempInt
        End If

        'scale width and height in both direction
        Dim scaleY As Double = CDbl(desiredHeight) / currentHeight
        Dim scaleX As Double = CDbl(desiredWidth) / currentWidth

        ' The larger scale fills the box first. If that overflows, the smaller scale is used,
        ' so the result fits. For example, 1000x500 in a 400x400 box tries 800x400, then
        ' settles on 400x200.
        Dim newWidth As Integer = CInt(currentWidth * Math.Max(scaleY, scaleX))
        Dim newHeight As Integer = CInt(currentHeight * Math.Max(scaleY, scaleX))

        If newWidth > desiredWidth OrElse newHeight > desiredHeight Then
            newWidth = CInt(currentWidth * Math.Min(scaleY, scaleX))
            newHeight = CInt(currentHeight * Math.Min(scaleY, scaleX))
        End If

        ' Images that already fit keep their own size and are never upscaled.
        If currentHeight <= desiredHeight And currentWidth <= desiredWidth Then
            newHeight = currentHeight
            newWidth = currentWidth
        End If

        Dim result = New Size()
        result.Width = Math.Max(newWidth, 1)
        result.Height = Math.Max(newHeight, 1)

        Return result
    End Function

    Private Shared Function GetFileSize(ByVal MyFilePath As String) As Long
        ' Create a new instance of the FileInfo object.
        Dim MyFileInfo As New System.IO.FileInfo(MyFilePath)
        ' Return the size of the file
        Return MyFileInfo.Length
    End Function

End Class
