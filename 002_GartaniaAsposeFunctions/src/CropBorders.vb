' Finds the bounding box of non-white content in a bitmap and crops the bitmap to it, keeping a
' small margin. CropWhiteBorders first calls GetNonWhitePixels, which reads pixel bytes directly
' from locked bitmap memory. If that throws or finds nothing, it retries with
' GetNonWhitePixels_Maintenance, which uses GetPixel and works for any pixel format. Both scanners
' fill four ByRef nullable bounds and return False when every pixel is white. If the retry also
' fails, CropWhiteBorders returns the original bitmap object unchanged.
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Runtime.InteropServices

Public Class CropBorders

    ''' <summary>
    ''' Margin in pixels kept around the detected content on each side; CropWhiteBorders clamps it
    ''' to the bitmap edges.
    ''' </summary>
    Private Const PaddingTop As Integer = 5
    Private Const PaddingLeft As Integer = 5
    Private Const PaddingBottom As Integer = 5
    Private Const PaddingRight As Integer = 5


    ''' <summary>
    ''' Returns false if the provided bitmap is totally white.
    ''' </summary>
    Public Shared Function GetNonWhitePixels(objBmp As Bitmap, ByRef topMostPixel As Integer?, ByRef leftMostPixel As Integer?, ByRef rightMostPixel As Integer?, ByRef bottomMostPixel As Integer?) As Boolean
        Dim lBmpWidth As Integer = objBmp.Width
        Dim lBmpHeight As Integer = objBmp.Height
        Dim rect As New Rectangle(0, 0, lBmpWidth, lBmpHeight)
        ' Locks the whole bitmap read-only in its own pixel format; the Finally block unlocks it
        ' on every exit path, including the throw below.
        Dim data As BitmapData = objBmp.LockBits(rect, ImageLockMode.[ReadOnly], objBmp.PixelFormat)

        Try
            ' Bounds start as Nothing so that each scan can use HasValue to tell whether it has
            ' found its edge.
            topMostPixel = Nothing
            leftMostPixel = Nothing
            bottomMostPixel = Nothing
            rightMostPixel = Nothing

            ' Stride is the byte length of one row including padding, so row y starts at Stride *
            ' y bytes from Scan0.
            Dim pixelSize As Integer = data.Stride
            Dim scan0 As IntPtr = data.Scan0

            ' Takes bytes per pixel from the pixel format. Formats of fewer than 3 bytes per pixel
            ' are left to the GetPixel scan in the caller's fallback.
            Dim nOffset As Integer = Image.GetPixelFormatSize(objBmp.PixelFormat) \ 8
            ' Throwing here sends CropWhiteBorders into its GetPixel fallback.
            If nOffset < 3 Then Throw New Exception()
            ' Width * Height * bytes per pixel; a 100 x 50 bitmap at 3 bytes per pixel gives
            ' 15000.
            Dim iReadyBytes As Integer = objBmp.Width * objBmp.Height * nOffset

            Dim p(iReadyBytes - 1) As [Byte]

            Marshal.Copy(scan0, p, 0, iReadyBytes)
            ' Copy data (all data) from this bitmap, throw an exception if not possible

            Dim x, y As Integer

            ' Top edge: rows are scanned from the top, and the first row holding any non-white
            ' pixel is recorded.
            For y = 0 To lBmpHeight - 1
                ' The inner Exit For only leaves the pixel loop, so this check stops the row loop
                ' once the edge has been set.
                If (topMostPixel.HasValue = True) Then Exit For

                For x = 0 To lBmpWidth - 1
                    ' Pixel (x, y) starts at Stride * y + bytesPerPixel * x; with stride 300 and 3
                    ' bytes per pixel, pixel (10, 2) occupies bytes 630 to 632. Only the first
                    ' three bytes are tested, so a fourth (alpha) byte never affects the result,
                    ' and a pixel is white only when all three bytes are 255.
                    If Marshal.ReadByte(scan0, pixelSize * y + nOffset * x) = 255 Then
                        If Marshal.ReadByte(scan0, pixelSize * y + (nOffset * x + 1)) = 255 Then
                            If Marshal.ReadByte(scan0, pixelSize * y + (nOffset * x + 2)) = 255 Then
                                Continue For
                            Else
                                topMostPixel = y
                                Exit For
                            End If
                        Else
                            topMostPixel = y
                            Exit For
                        End If
                    Else
                        topMostPixel = y
                        Exit For
                    End If

                Next
            Next

            ' If no row holds a non-white pixel, the image is all white and the other three bounds
            ' stay Nothing.
            If topMostPixel.HasValue = False Then
                Return False
            End If

            ' Left edge: columns are scanned from the left, each one from top to bottom.
            For x = 0 To objBmp.Width - 1
                If (leftMostPixel.HasValue = True) Then Exit For
                For y = 0 To objBmp.Height - 1
                    If Marshal.ReadByte(scan0, pixelSize * y + nOffset * x) = 255 Then
                        If Marshal.ReadByte(scan0, pixelSize * y + (nOffset * x + 1)) = 255 Then
                            If Marshal.ReadByte(scan0, pixelSize * y + (nOffset * x + 2)) = 255 Then
                                Continue For
                            Else
                                leftMostPixel = x
                                Exit For
                            End If
                        Else
                            leftMostPixel = x
                            Exit For
                        End If
                    Else
                        leftMostPixel = x
                        Exit For
                    End If
                Next
            Next

            ' The bottom and right edges repeat the scan backwards from the last row and the last
            ' column. A non-white pixel is known to exist at this point, so all four bounds are
            ' set by the time True is returned.
            For y = objBmp.Height - 1 To 0 Step -1
                If (bottomMostPixel.HasValue = True) Then Exit For
                For x = objBmp.Width - 1 To 0 Step -1
                    If Marshal.ReadByte(scan0, pixelSize * y + nOffset * x) = 255 Then
                        If Marshal.ReadByte(scan0, pixelSize * y + (nOffset * x + 1)) = 255 Then
                            If Marshal.ReadByte(scan0, pixelSize * y + (nOffset * x + 2)) = 255 Then
                                Continue For
                            Else
                                bottomMostPixel = y
                                Exit For
                            End If
                        Else
                            bottomMostPixel = y
                            Exit For
                        End If
                    Else
                        bottomMostPixel = y
                        Exit For
                    End If
                Next
            Next

            For x = objBmp.Width - 1 To 0 Step -1
                If (rightMostPixel.HasValue = True) Then Exit For
                For y = objBmp.Height - 1 To 0 Step -1
                    If Marshal.ReadByte(scan0, pixelSize * y + nOffset * x) = 255 Then
                        If Marshal.ReadByte(scan0, pixelSize * y + (nOffset * x + 1)) = 255 Then
                            If Marshal.ReadByte(scan0, pixelSize * y + (nOffset * x + 2)) = 255 Then
                                Continue For
                            Else
                                rightMostPixel = x
                                Exit For
                            End If
                        Else
                            rightMostPixel = x
                            Exit For
                        End If
                    Else
                        rightMostPixel = x
                        Exit For
                    End If
                Next
            Next

            Return True

        Finally
            objBmp.UnlockBits(data)
        End Try
    End Function

    ''' <summary>
    ''' DO NOT USE IT!!!! SLOW
    ''' </summary>
    Public Shared Function GetNonWhitePixels_Maintenance(objBmp As Bitmap, ByRef topMostPixel As Integer?, ByRef leftMostPixel As Integer?, ByRef rightMostPixel As Integer?, ByRef bottomMostPixel As Integer?) As Boolean
        ' Gives the same four scans and result as GetNonWhitePixels, but reads each pixel through
        ' GetPixel. That works for every pixel format, including those under 3 bytes per pixel, at
        ' a much higher cost per pixel.
        Dim objColor As Color
        Dim x, y As Integer

        topMostPixel = Nothing
        leftMostPixel = Nothing
        bottomMostPixel = Nothing
        rightMostPixel = Nothing

        For y = 0 To objBmp.Height - 1
            If (topMostPixel.HasValue = True) Then Exit For
            For x = 0 To objBmp.Width - 1
                objColor = objBmp.GetPixel(x, y)
                ' A pixel counts as white only when R, G and B are all 255; alpha is not checked.
                If objColor.R <> 255 OrElse objColor.G <> 255 OrElse objColor.B <> 255 Then
                    topMostPixel = y
                    Exit For
                End If
            Next
        Next

        If topMostPixel.HasValue = False Then
            Return False
        End If

        For x = 0 To objBmp.Width - 1
            If (leftMostPixel.HasValue = True) Then Exit For
            For y = 0 To objBmp.Height - 1
                objColor = objBmp.GetPixel(x, y)
                If objColor.R <> 255 OrElse objColor.G <> 255 OrElse objColor.B <> 255 Then
                    leftMostPixel = x
                    Exit For
                End If
            Next
        Next

        For y = objBmp.Height - 1 To 0 Step -1
            If (bottomMostPixel.HasValue = True) Then Exit For
            For x = objBmp.Width - 1 To 0 Step -1
                objColor = objBmp.GetPixel(x, y)
                If objColor.R <> 255 OrElse objColor.G <> 255 OrElse objColor.B <> 255 Then
                    bottomMostPixel = y
                    Exit For
                End If
            Next
        Next

        For x = objBmp.Width - 1 To 0 Step -1
            If (rightMostPixel.HasValue = True) Then Exit For
            For y = objBmp.Height - 1 To 0 Step -1
                objColor = objBmp.GetPixel(x, y)
                If objColor.R <> 255 OrElse objColor.G <> 255 OrElse objColor.B <> 255 Then
                    rightMostPixel = x
                    Exit For
                End If
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Returns Nothing for Nothing input. Otherwise it returns a new cropped bitmap in the source
    ''' pixel format, or the source instance itself when both scans fail or find only white.
    ''' </summary>
    Public Shared Function CropWhiteBorders(sourceBitmap As Bitmap) As Bitmap
        If sourceBitmap Is Nothing Then
            Return Nothing
        End If

        Dim left, top, bottom, right As Integer?

        Try
            ' A False result is turned into an exception so that all-white images also go through
            ' the fallback, which scans them again and then returns the source.
            If CropBorders.GetNonWhitePixels(sourceBitmap, top, left, right, bottom) = False Then
                Throw New Exception()
            End If

            ' Example on a 100 x 100 image with content from (3, 20) to (98, 60): top becomes 20 -
            ' 5 = 15, left 3 - 5 = -2 is clamped to 0, bottom becomes 65, and right 103 is clamped
            ' to 99.
            top = top - PaddingTop
            If top < 0 Then top = 0
            left = left - PaddingLeft
            If left < 0 Then left = 0
            bottom = bottom + PaddingBottom
            If bottom >= sourceBitmap.Height Then bottom = sourceBitmap.Height - 1
            right = right + PaddingRight
            If right >= sourceBitmap.Width Then right = sourceBitmap.Width - 1
            ' Bounds are inclusive, hence the + 1: left 0 to right 99 gives a width of 100.
            Dim objRectangle As New Rectangle(left.Value, top.Value, (right - left + 1).Value, (bottom - top + 1).Value)
            Return sourceBitmap.Clone(objRectangle, sourceBitmap.PixelFormat)

        Catch ex As Exception

            Try
                ' Forces a full collection and waits for finalizers before the GetPixel retry, and
                ' again before giving up.
                GC.Collect()
                GC.WaitForPendingFinalizers()

                If CropBorders.GetNonWhitePixels_Maintenance(sourceBitmap, top, left, right, bottom) = False Then
                    Throw New Exception()
                End If

                top = top - PaddingTop
                If top < 0 Then top = 0
                left = left - PaddingLeft
                If left < 0 Then left = 0
                bottom = bottom + PaddingBottom
                If bottom >= sourceBitmap.Height Then bottom = sourceBitmap.Height - 1
                right = right + PaddingRight
                If right >= sourceBitmap.Width Then right = sourceBitmap.Width - 1
                Dim objRectangle As New Rectangle(left.Value, top.Value, (right - left + 1).Value, (bottom - top + 1).Value)
                Return sourceBitmap.Clone(objRectangle, sourceBitmap.PixelFormat)
            Catch e As Exception
                GC.Collect()
                GC.WaitForPendingFinalizers()
                ' Here the caller receives the same object it passed in, so disposing the result
                ' also disposes the source.
                Return sourceBitmap
            End Try

        End Try

    End Function

End Class
