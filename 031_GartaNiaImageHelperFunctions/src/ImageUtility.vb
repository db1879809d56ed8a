' Computes image dimensions and scaled sizes, and builds resized GDI+ bitmaps from streams, files
' or existing bitmaps. The size readers open a file or inspect a bitmap, and fall back to zero
' sizes or "0x0" when anything fails. The dimension calculators are pure arithmetic on current and
' target sizes and return the nested Size structure. The thumbnail and resize methods call
' GetResizeDimensionsForPdfComposer to choose a target size, then redraw with high-quality bicubic
' interpolation. Exceptions are caught inside each method and become a default return value,
' logged through the shared exception logger when a provider is passed.
Imports System.Drawing

Public Class ImageUtility


    ''' <summary>
    ''' Get the size of an image at a file path as a string in the “Width x Height” format
    ''' </summary>
    ''' <returns>“640 x 480”</returns>
    Public Shared Function GetImageSize(ByVal imagePath As String) As String
        ' Kept outside the Try so the Finally block can dispose it. A missing file, unreadable
        ' image or any other exception leaves the method at the "0x0" fallback.
        Dim bmp As Bitmap = Nothing

        Try
            If (GartaNia.Fundamentals.Functions.File.FileExists(imagePath)) Then
                bmp = New Bitmap(imagePath)

                If Not bmp Is Nothing Then
                    ' The text has no spaces around the separator, so a 640 by 480 image yields
                    ' "640x480". The Finally block still disposes the bitmap after this value is
                    ' computed, which releases the lock GDI+ holds on the source file.
                    Return CStr(bmp.Width) + "x" + CStr(bmp.Height)
                End If
            End If

        Catch ex As Exception

        Finally
            If Not bmp Is Nothing Then
                bmp.Dispose()
            End If
        End Try

        Return "0x0"
    End Function

    ''' <summary>
    ''' Inside this class, every "Size" refers to this structure rather than System.Drawing.Size.
    ''' Its fields default to zero.
    ''' </summary>
    Public Structure Size
        Public Height As Integer
        Public Width As Integer
    End Structure

    ''' <summary>
    ''' Get the size of an image at a file path as a Size (Width, Height)
    ''' </summary>
    ''' <returns>Size (x=640, y=480)</returns>
    Public Shared Function GetImageSizeAsSize(ByVal imagePath As String) As Size
        Dim bmp As Bitmap = Nothing
        ' Starts at 0 by 0, and that value is returned unchanged when the file is missing or
        ' loading throws.
        Dim result As Size

        result.Width = 0
        result.Height = 0

        Try
            If GartaNia.Fundamentals.Functions.File.FileExists(imagePath) Then
                bmp = New Bitmap(imagePath)

                If Not bmp Is Nothing Then
                    result.Width = bmp.Width
                    result.Height = bmp.Height
                    Return result
                End If
            End If

        Catch ex As Exception

        Finally
            If Not bmp Is Nothing Then
                bmp.Dispose()
            End If
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Get the size of an image as a Size (Width, Height)
    ''' </summary>
    ''' <returns>Size (x=640, y=480)</returns>
    Public Shared Function GetImageSizeAsSize(ByVal image As Bitmap) As Size
        ' Returns 0 by 0 for a Nothing bitmap. Otherwise it copies the bitmap's dimensions without
        ' disposing the bitmap.
        Dim result As Size

        result.Width = 0
        result.Height = 0

        Try
            If Not image Is Nothing Then
                result.Width = image.Width
                result.Height = image.Height
                Return result
            End If

        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns the width and height of the images based on desired Height and Width. Does not guarantee that the
    ''' output Width and/or Height will be smaller or equal to the desired height and/or width. For the output to ALWAYS
    ''' be smaller or equal to the desired width and/or height use GetFitToWindowDimensions(). Note that for upscaling
    ''' protection is built in. (E.g. an 10x10 image will not be upscaled to 400x100 just to meet desired dimensions).
    ''' </summary>
    ''' <returns>Size (Width, Height)</returns>
    Public Shared Function GetResizeDimensions(ByVal currentWidth As Integer, ByVal currentHeight As Integer, ByVal desiredWidth As Integer, ByVal desiredHeight As Integer) As Size
        Dim temp As Double
        Dim newHeight As Integer
        Dim newWidth As Integer
        Dim result As Size

        ' The orientation picks the scale factor. Square images scale by desiredHeight alone,
        ' wider ones by desiredWidth, and taller ones by desiredHeight. For example, 800x400 into
        ' 200x200 gives temp = 0.25 and a 200x100 result.
        If (currentHeight = currentWidth) Then
            temp = desiredHeight / currentHeight
            ' CType rounds the Double to the nearest integer, with halves going to the even
            ' neighbour.
            newHeight = CType(currentHeight * temp, Integer)
            newWidth = CType(currentWidth * temp, Integer)
        Else
            If (currentHeight < currentWidth) Then
                temp = desiredWidth / currentWidth
                newWidth = CType(currentWidth * temp, Integer)
                newHeight = CType(currentHeight * temp, Integer)
            Else
                temp = desiredHeight / currentHeight
                ' In the portrait case the height is set to the target exactly instead of being
                ' recomputed. For example, 400x800 into 300x200 gives 100x200.
                newHeight = desiredHeight
                newWidth = CType(currentWidth * temp, Integer)
            End If
        End If

        ' This guard prevents upscaling. When the image already fits inside both limits, the
        ' original size wins, so 100x50 against 200x200 stays 100x50.
        If currentHeight <= desiredHeight And currentWidth <= desiredWidth Then
            newHeight = currentHeight
            newWidth = currentWidth
        End If

        ' The result is clamped to at least 1 pixel, so a very thin image never produces a zero
        ' dimension.
        result.Width = Math.Max(newWidth, 1)
        result.Height = Math.Max(newHeight, 1)

        Return result
    End Function

    Public Shared Function GetResizeDimensionsForPdfComposer(ByVal currentWidth As Integer, ByVal currentHeight As Integer, ByVal desiredWidth As Integer, ByVal desiredHeight As Integer) As Size
        Dim temp As Double
        Dim newHeight As Integer
        Dim newWidth As Integer
        Dim result As Size

        ' The fit check comes first. It sets temp = 1 so the shared rounding below keeps the
        ' original size. Only oversized images reach the orientation branches. For example,
        ' 3000x2000 into 600x600 takes the landscape branch with temp = 0.2 and gives 600x400.
        If currentHeight <= desiredHeight AndAlso currentWidth <= desiredWidth Then
            newHeight = currentHeight
            newWidth = currentWidth
            temp = 1
        ElseIf currentHeight = currentWidth Then
            temp = desiredHeight / currentHeight
        ElseIf currentHeight < currentWidth Then
            temp = desiredWidth / currentWidth
        Else
            temp = desiredHeight / currentHeight
        End If

        ' Both dimensions go through the same multiply-and-round in every branch, so the aspect
        ' ratio is kept up to rounding.
        newHeight = CType(currentHeight * temp, Integer)
        newWidth = CType(currentWidth * temp, Integer)

        ' The minimum of 1 keeps the value usable as a Bitmap size by the thumbnail methods that
        ' call this.
        result.Width = Math.Max(newWidth, 1)
        result.Height = Math.Max(newHeight, 1)

        Return result
    End Function


    ''' <summary>
    ''' This function will only return sizes smaller or equal to the provided format.
    ''' E.g. if the given size is 900 x 800 and the desired size is 1200 x 1200
    ''' this function will return 900 x 800.
    ''' </summary>
    Public Shared Function GetFitToWindowDimensions(ByVal currentWidth As Integer, ByVal currentHeight As Integer, ByVal windowWidth As Integer, ByVal windowHeight As Integer) As Size
        Dim temp As Double
        Dim newHeight As Integer
        Dim newWidth As Integer
        Dim result As Size

        ' Zero dimensions skip the ratio math, which would divide by zero. They are simply capped
        ' to the window.
        If currentWidth = 0 OrElse currentHeight = 0 Then
            newHeight = Math.Min(currentHeight, windowHeight)
            newWidth = Math.Min(currentWidth, windowWidth)
        Else
            If (currentHeight = currentWidth) Then
                ' For a square image the smaller of the two window ratios is used, so the result
                ' fits both limits.
                temp = Math.Min(windowHeight / currentHeight, windowWidth / currentWidth)
                newHeight = CType(currentHeight * temp, Integer)
                newWidth = CType(currentWidth * temp, Integer)
            Else
                'divging window height by current height is bigger than dividing window width by current width
                'Then we want to shrink in height. Else we want to shrink in width:
                If (windowHeight / currentHeight) > (windowWidth / currentWidth) Then
                    ' The window is relatively taller than the image, so width is the binding
                    ' limit. For example, 1600x900 in 800x600: 600/900 ≈ 0.67 > 800/1600 = 0.5, so
                    ' the result is 800x450.
                    temp = windowWidth / currentWidth
                    newHeight = CType(currentHeight * temp, Integer)
                    newWidth = windowWidth
                Else
                    temp = windowHeight / currentHeight
                    newHeight = windowHeight
                    newWidth = CType(currentWidth * temp, Integer)
                End If
            End If
        End If

        ' Images that already fit keep their size, so 900x800 in 1200x1200 stays 900x800.
        If currentHeight <= windowHeight And currentWidth <= windowWidth Then
            newHeight = currentHeight
            newWidth = currentWidth
        End If

        ' Unlike the other calculators, this one has no minimum of 1, so a zero input dimension
        ' stays zero.
        result.Width = newWidth
        result.Height = newHeight

        Return result
    End Function


    Public Shared Function CreateThumbnailFromMemoryStream(ByVal memoryStream As IO.MemoryStream, thumb_max_width As Integer, thumb_max_height As Integer) As Bitmap
        ' Passes no provider, so failures in the main overload are not logged and only Nothing is
        ' returned.
        Return CreateThumbnailFromMemoryStream(memoryStream, Nothing, Nothing, thumb_max_width, thumb_max_height)
    End Function

    Public Shared Function CreateThumbnailFromMemoryStream(ByVal memoryStream As IO.MemoryStream, provider As Fundamentals.Model.Provider, ByVal potentialExceptionType As Fundamentals.Model.Log.ExceptionType, thumb_max_width As Integer, thumb_max_height As Integer) As Bitmap
        Try

            ' Disposing the source bitmap at End Using is safe in the resize branch because the
            ' thumbnail is an independent bitmap. The caller owns and must dispose whatever is
            ' returned.
            Using originalImage = New Bitmap(memoryStream)
                ' The >= comparison sends images exactly at the limit through the redraw path as
                ' well.
                If originalImage.Width >= thumb_max_width OrElse originalImage.Height >= thumb_max_height Then
                    Dim tempSize = GetResizeDimensionsForPdfComposer(originalImage.Width, originalImage.Height, thumb_max_width, thumb_max_height)
                    ' The target size comes from GetResizeDimensionsForPdfComposer, so it is at
                    ' least 1 by 1 and keeps the aspect ratio.
                    Dim thumb_bitmap = New Bitmap(tempSize.Width, tempSize.Height)

                    Using graphic = Graphics.FromImage(thumb_bitmap)
                        graphic.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

                        ' Draws the whole source rectangle into the whole target rectangle,
                        ' scaling the image in one step.
                        graphic.DrawImage(originalImage,
                                             New Rectangle(0, 0, tempSize.Width, tempSize.Height),
                                             New Rectangle(0, 0, originalImage.Width, originalImage.Height),
                                             GraphicsUnit.Pixel)

                        Return thumb_bitmap
                    End Using
                Else
                    ' The first Bitmap constructor has already read the stream, so the position
                    ' must be rewound before a second bitmap can decode it. A GDI+ bitmap built
                    ' from a stream needs that stream kept open for as long as the bitmap is used.
                    memoryStream.Position = 0
                    Return New Bitmap(memoryStream)
                End If
            End Using

        Catch ex As Exception
            ' Any decode or drawing failure ends in the Nothing return below. It is logged only
            ' when a provider was supplied.
            If Not provider Is Nothing Then Fundamentals.Model.Log.LogException.Log(provider, ex.ToString, potentialExceptionType, True)
        End Try

        Return Nothing
    End Function

    Public Shared Function CreateThumbnailFromFile(ByVal fileFullPath As String, provider As Fundamentals.Model.Provider, ByVal potentialExceptionType As Fundamentals.Model.Log.ExceptionType, thumb_max_width As Integer, thumb_max_height As Integer) As Bitmap
        Try

            ' A bitmap loaded from a path keeps the file locked until it is disposed, so both
            ' branches copy pixels into a new bitmap before this one is disposed at End Using.
            Using originalImage = New Bitmap(fileFullPath)
                If originalImage.Width >= thumb_max_width OrElse originalImage.Height >= thumb_max_height Then
                    Dim tempSize = GetResizeDimensionsForPdfComposer(originalImage.Width, originalImage.Height, thumb_max_width, thumb_max_height)
                    Dim thumb_bitmap = New Bitmap(tempSize.Width, tempSize.Height)

                    Using graphic = Graphics.FromImage(thumb_bitmap)
                        graphic.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

                        graphic.DrawImage(originalImage,
                                             New Rectangle(0, 0, tempSize.Width, tempSize.Height),
                                             New Rectangle(0, 0, originalImage.Width, originalImage.Height),
                                             GraphicsUnit.Pixel)

                        Return thumb_bitmap
                    End Using
                Else
                    ' Small images are still copied at their original size, so the returned bitmap
                    ' does not depend on the file.
                    Dim thumb_bitmap = New Bitmap(originalImage.Width, originalImage.Height)

                    Using graphic = Graphics.FromImage(thumb_bitmap)
                        graphic.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                        graphic.DrawImage(originalImage,
                                  New Rectangle(0, 0, originalImage.Width, originalImage.Height),
                                  New Rectangle(0, 0, originalImage.Width, originalImage.Height),
                                  GraphicsUnit.Pixel)
                        Return thumb_bitmap
                    End Using
                End If
            End Using

        Catch ex As Exception
            ' Logs every failure with the given exception type, then falls through to return
            ' Nothing.
            Fundamentals.Model.Log.LogException.Log(provider, ex.ToString, potentialExceptionType, True)
        End Try

        Return Nothing
    End Function

    Public Shared Function ResizePictureToFit(ByVal bitmap As Bitmap, provider As Fundamentals.Model.Provider, ByVal potentialExceptionType As Fundamentals.Model.Log.ExceptionType, thumb_max_width As Integer, thumb_max_height As Integer) As Bitmap
        Try

            ' Only images at or over a limit are redrawn. Smaller ones come back as the same
            ' instance that was passed in.
            If bitmap.Width >= thumb_max_width OrElse bitmap.Height >= thumb_max_height Then
                Dim tempSize = GetResizeDimensionsForPdfComposer(bitmap.Width, bitmap.Height, thumb_max_width, thumb_max_height)
                Dim thumb_bitmap = New Bitmap(tempSize.Width, tempSize.Height)

                Using graphic = Graphics.FromImage(thumb_bitmap)
                    graphic.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

                    graphic.DrawImage(bitmap,
                                         New Rectangle(0, 0, tempSize.Width, tempSize.Height),
                                         New Rectangle(0, 0, bitmap.Width, bitmap.Height),
                                         GraphicsUnit.Pixel)
                End Using

                ' When a replacement is produced, the input bitmap is disposed here, so callers
                ' must use only the returned bitmap afterwards. Setting the parameter to Nothing
                ' affects only this local copy.
                bitmap.Dispose()
                bitmap = Nothing
                Return thumb_bitmap
            End If

        Catch ex As Exception
            If Not provider Is Nothing Then Fundamentals.Model.Log.LogException.Log(provider, ex.ToString, potentialExceptionType, True)
        End Try

        ' Reached when no resize was needed or an exception occurred. Either way the original
        ' bitmap is returned, or Nothing if Nothing was passed.
        Return bitmap
    End Function

End Class
