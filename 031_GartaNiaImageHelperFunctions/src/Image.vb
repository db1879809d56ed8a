' Provides shared helpers for scaling, cropping, grayscale conversion, orientation correction,
' line overlays and icon creation for images, plus lookups that turn settings and node types into
' resolution labels and images. The file-based routines open a Bitmap from a path and compute a
' target size with GetSizeFilledInDesiredSize or GetSizeCroppedForDesiredSize. They then hand off
' to ZoomImageNew or CropImage, which create the destination folder and write the file. In-place
' rewrites (ResizeImageByPath and Rotate) write to a GUID-named temporary file beside the source,
' release the image holding the source file, copy the temporary file over the original and delete
' it. Many methods swallow exceptions and return Nothing, the input path or False, so callers
' detect failure from the result rather than from an exception.
#Region "Imports"

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports CommonEnums
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users

#End Region

''' <summary>
''' Every member is Shared, and the class keeps no state between calls. Its name shadows
''' System.Drawing.Image, so the framework type is written fully qualified throughout.
''' </summary>
Public Class Image

    ''' <summary>
    ''' These are shell flags for SHGetFileInfo: SHGFI_ICON asks for an icon handle and
    ''' SHGFI_SMALLICON picks the small one. Because SHGFI_LARGEICON is zero, passing SHGFI_ICON
    ''' alone yields the large icon.
    ''' </summary>
    Private Const SHGFI_ICON As Integer = &H100
    Private Const SHGFI_SMALLICON As Integer = &H1
    Private Const SHGFI_LARGEICON As Integer = &H0

#Region "Declarations"
    ''' <summary>
    ''' Each member is a distinct power of two, so several lines can be requested at once with Or.
    ''' For example, Slash Or TopGor Or RightVer is 1 + 4 + 128 = 133, and PaintLinesOnImage tests
    ''' each bit on its own.
    ''' </summary>
    <Flags()>
    Public Enum TypePaintLines
        Slash = 1
        BackSlash = 2
        TopGor = 4
        MiddleGor = 8
        BottomGor = 16
        LeftVer = 32
        MiddleVer = 64
        RightVer = 128
    End Enum

#End Region

#Region "Functions"

    ''' <summary>
    ''' The sequential layout with fixed-length ByValTStr buffers of 260 and 80 characters makes
    ''' Marshal.SizeOf return the size the shell call expects in cbFileInfo. It also lets the shell
    ''' write the display and type names in place.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure SHFILEINFO
        Public hIcon As IntPtr ' : icon
        Public iIcon As Integer ' : icon index
        Public dwAttributes As Integer ' : SFGAO_ flags
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)>
        Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)>
        Public szTypeName As String
    End Structure

    ''' <summary>
    ''' The structure is passed ByRef, so the icon handle written by the shell lands in the caller's
    ''' hIcon field, and the caller is left to release that handle.
    ''' </summary>
    Private Declare Function SHGetFileInfo Lib "shell32.dll" Alias "SHGetFileInfo" (
    <MarshalAs(UnmanagedType.VBByRefStr)>
    ByRef pszPath As String, dwFileAttributes As Integer, ByRef psfi As SHFILEINFO,
    cbFileInfo As Integer, uFlags As Integer) As IntPtr

    ''' <summary>
    ''' Scales the image to the dimensions that ImageUtility.GetResizeDimensions derives from its
    ''' physical size with the limits 96 and 96, using bicubic interpolation. The source is first
    ''' copied into a Bitmap so that the whole source rectangle can be given in pixels. The caller
    ''' owns the returned bitmap, and any exception yields Nothing.
    ''' </summary>
    Public Shared Function ResizeImage(originalImage As System.Drawing.Image) As System.Drawing.Image
        Try
            Dim newSize As ImageUtility.Size = ImageUtility.GetResizeDimensions(CInt(originalImage.PhysicalDimension.Width), CInt(originalImage.PhysicalDimension.Height), 96, 96)
            Dim srcBitmap As New Bitmap(originalImage)
            Dim newWidth As Integer = newSize.Width
            Dim newHeight As Integer = newSize.Height
            Dim resultBitmap As New Bitmap(newWidth, newHeight)
            Dim graph As Graphics = Graphics.FromImage(resultBitmap)
            graph.InterpolationMode = InterpolationMode.HighQualityBicubic
            graph.DrawImage(srcBitmap, New Rectangle(0, 0, newWidth, newHeight), New Rectangle(0, 0, srcBitmap.Width, srcBitmap.Height), GraphicsUnit.Pixel)
            ' The Graphics object and the source copy are released before returning, while the
            ' result bitmap stays alive for the caller.
            graph.Dispose()
            srcBitmap.Dispose()
            Return resultBitmap
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Draws the image on a white canvas enlarged by the given size.
    ''' </summary>
    ''' <param name="image">Source image.</param>
    ''' <param name="addSize">Number of pixels added to the width and height.</param>
    Public Shared Function ResizeImage(image As System.Drawing.Image, addSize As Integer) As System.Drawing.Image
        ' The source is stretched over the whole enlarged canvas: a 100x50 image with addSize 10
        ' becomes 110x60, with the picture itself scaled to 110x60. The white fill shows only
        ' through transparent source pixels, and this method has no error handling of its own.
        Dim newWidth As Integer = image.Width + addSize
        Dim newHeight As Integer = image.Height + addSize
        Dim resultBitmap As New Bitmap(newWidth, newHeight, PixelFormat.Format32bppArgb)
        Using canvas As Graphics = Graphics.FromImage(resultBitmap)
            canvas.Clear(Color.White)
            canvas.DrawImage(image, 0, 0, newWidth, newHeight)
        End Using
        Return resultBitmap
    End Function

    ''' <summary>
    ''' Converts image to a black and white image.
    ''' </summary>
    ''' <param name="originalImage">The image that needs to be converted</param>
    ''' <param name="isDarker"></param>
    ''' <returns>Black and white image.</returns>
    Public Shared Function ConvertToBlackAndWhite(originalImage As Bitmap, Optional ByVal isDarker As Boolean = False) As Bitmap
        Try
            Dim resultImage As Bitmap = Nothing
            Dim iHeight As Integer
            Dim gHeight As Integer
            Dim gWidth As Integer
            ' The output has the same size as the input. Pixels are visited row by row with
            ' GetPixel and SetPixel, so the running time grows with width times height.
            resultImage = New Bitmap(originalImage.Width, originalImage.Height)
            For gHeight = 0 To resultImage.Height - 1
                For gWidth = 0 To resultImage.Width - 1
                    Dim actualPixel As Color = originalImage.GetPixel(gWidth, gHeight)
                    ' The default weights 0.3, 0.59 and 0.11 sum to 1, so the gray level stays
                    ' within 0 to 255. For the pixel (200, 100, 50) it is 60 + 59 + 5.5 = 124.5,
                    ' which CInt rounds to even as 124.
                    If isDarker = False Then
                        iHeight =
                            CInt((actualPixel.R * 0.3) + (actualPixel.G * 0.59) + (actualPixel.B * 0.11))
                    Else
                        ' The darker weights sum only to 0.8 and favour red, so white maps to 204
                        ' rather than 255. The same pixel (200, 100, 50) gives 140 + 5 + 2.5 =
                        ' 147.5, which rounds to 148.
                        iHeight =
                            CInt((actualPixel.R * 0.7) + (actualPixel.G * 0.05) + (actualPixel.B * 0.05))
                    End If
                    ' Alpha is copied unchanged, so transparent areas stay transparent; only the
                    ' three colour channels receive the same gray value.
                    resultImage.SetPixel(
                        gWidth, gHeight, Color.FromArgb(actualPixel.A, iHeight, iHeight, iHeight))
                Next
            Next

            Return resultImage

        Catch ex As Exception
            ' Any failure returns Nothing instead of throwing.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Converts image to a black and white image.
    ''' </summary>
    ''' <param name="originalImage">The image that needs to be converted</param>
    ''' <returns>Black and white image.</returns>
    Public Shared Function ConvertToBlackAndWhite(originalImage As System.Drawing.Image, Optional ByVal isDarker As Boolean = False) As System.Drawing.Image
        ' GetPixel needs a Bitmap, so the image is copied into one. The copy is disposed when the
        ' Using ends, while the converted result is a separate bitmap returned to the caller.
        Using copy As New Bitmap(originalImage)
            Return ConvertToBlackAndWhite(copy, isDarker)
        End Using
    End Function

    ''' <summary>
    ''' Returns a value indicating whether we should abort the getThumbnailImage method.  In this case we always want to return false in order
    ''' to ensure that we get the thumbnail.  If we wanted to, we could check some external value here and let the user abort the entire thing.
    ''' </summary>
    Private Shared Function ImageCallback() As Boolean
        Return False
    End Function


    ''' <summary>
    ''' Transforms image to required size, does not crop original image. Saves result image to the file and disposes it.
    ''' </summary>
    ''' <param name="srcFileName">Path to the sourse image.</param>
    ''' <param name="dstFileName">Path to the destination image.</param>
    ''' <param name="size">Size of the result image.</param>
    ''' <remarks></remarks>
    Public Shared Sub ResizeImage(srcFileName As String, dstFileName As String, size As Size)
        ' Both bitmaps are declared outside the Try so that the Finally can release whichever of
        ' them was created, even when loading, scaling or saving fails.
        Dim imgSrc As Bitmap = Nothing
        Dim imgDst As Bitmap = Nothing
        Try
            ' GetThumbnailImage requires an abort delegate, and ImageCallback returns False, so
            ' the scaling is never cancelled.
            Dim myCallback As System.Drawing.Image.GetThumbnailImageAbort
            myCallback = New System.Drawing.Image.GetThumbnailImageAbort(AddressOf ImageCallback)

            imgSrc = New Bitmap(srcFileName)
            ' The target keeps the aspect ratio and fits inside the requested box. For a 2000x1000
            ' source and a size of 800x600, the factors are 0.6 and 0.4. The larger factor gives
            ' 1200x600, which is too wide, so the smaller one gives 800x400. A source already
            ' inside the box keeps its own size.
            Dim desiredSize As Size = _
                GetSizeFilledInDesiredSize _
                (CInt(imgSrc.PhysicalDimension.Width), CInt(imgSrc.PhysicalDimension.Height), size.Width, size.Height, False)
            Dim myThumbNail As System.Drawing.Image
            myThumbNail = imgSrc.GetThumbnailImage(desiredSize.Width, desiredSize.Height, myCallback, IntPtr.Zero)
            ' The thumbnail is copied into a Bitmap, and the thumbnail itself is released at once.
            imgDst = New Bitmap(myThumbNail)
            myThumbNail.Dispose()
            Dim myImageCodecInfo As System.Drawing.Imaging.ImageCodecInfo
            Dim myEncoder As System.Drawing.Imaging.Encoder
            Dim myEncoderParameter As System.Drawing.Imaging.EncoderParameter
            Dim myEncoderParameters As System.Drawing.Imaging.EncoderParameters

            ' The output is encoded with the codec whose FormatID matches JPEG, at quality 90,
            ' whatever the extension of dstFileName.
            myImageCodecInfo = GetEncoder(ImageFormat.Jpeg)
            myEncoder = System.Drawing.Imaging.Encoder.Quality

            myEncoderParameters = New System.Drawing.Imaging.EncoderParameters(1)

            myEncoderParameter = New System.Drawing.Imaging.EncoderParameter(myEncoder, 90L)
            myEncoderParameters.Param(0) = myEncoderParameter
            imgDst.Save(dstFileName, myImageCodecInfo, myEncoderParameters)
        Catch ex As Exception
        Finally
            ' Errors are swallowed, so the caller cannot tell whether the file was written; both
            ' bitmaps are released in every case.
            If imgSrc IsNot Nothing Then
                imgSrc.Dispose()
            End If
            If imgDst IsNot Nothing Then
                imgDst.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Transforms image to required size without changing original proportions, does not crop original image.
    ''' </summary>
    ''' <param name="srcFileName">Path to the sourse image.</param>
    ''' <param name="dstFileName">Path to the destination image.</param>
    ''' <param name="size">Size of the result image.</param>
    ''' <remarks></remarks>
    Public Shared Sub ZoomImageNew(srcFileName As String, dstFileName As String, size As Size)
        ' A Bitmap opened from a path keeps that file locked. Disposing it in Finally therefore
        ' releases the source file after the overload below has written the destination. Failures
        ' are swallowed.
        Dim imgSrc As Bitmap = Nothing

        Try
            imgSrc = New Bitmap(srcFileName)

            ' Delegates to the Bitmap overload, which fits the image, copies the metadata and
            ' saves in the source's own format.
            ZoomImageNew(imgSrc, dstFileName, size)

        Catch ex As Exception
        Finally
            If imgSrc IsNot Nothing Then
                imgSrc.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Transforms image to required size without changing original proportions, does not crop original image.
    ''' </summary>
    ''' <param name="srcFileName">Path to the sourse image.</param>
    ''' <param name="dstFileName">Path to the destination image.</param>
    ''' <param name="size">Size of the result image.</param>
    ''' <remarks></remarks>
    Public Shared Sub ZoomImageNew(srcFileName As String, dstFileName As String, size As Size, imageFormat As ImageFormat)
        Dim imgSrc As Bitmap = Nothing

        Try
            imgSrc = New Bitmap(srcFileName)

            ' The Bitmap overload taking an ImageFormat has no handler of its own, so its
            ' exceptions are caught and dropped here.
            ZoomImageNew(imgSrc, dstFileName, size, imageFormat)

        Catch ex As Exception
        Finally
            If imgSrc IsNot Nothing Then
                imgSrc.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fits the bitmap to size with Model.Imaging.FitImage in Shrink mode and makes sure the target
    ''' folder exists. It then copies every metadata property item of the source onto the result and
    ''' saves using the source's RawFormat. All exceptions are swallowed.
    ''' </summary>
    Public Shared Sub ZoomImageNew(srcBitmap As Bitmap, dstFileName As String, size As Size)
        Try
            Dim imgDst As System.Drawing.Image = _
                Model.Imaging.FitImage _
                (srcBitmap, size, Model.Imaging.ImageFitOptions.Shrink)
            CreateDestinationFolder(dstFileName)
            ' SetPropertyItem adds or replaces one tag at a time, so tags such as orientation
            ' carry over to the result. A source without metadata has an empty list, and nothing
            ' is copied.
            For Each propertyItem As PropertyItem In srcBitmap.PropertyItems
                imgDst.SetPropertyItem(propertyItem)
            Next
            imgDst.Save(dstFileName, srcBitmap.RawFormat)
            imgDst.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This overload has no Try, so errors from fitting, folder creation, metadata copying or
    ''' saving propagate to the caller. When it is called through SaveImageToSameLocation, such an
    ''' error stops the copy back over the original file, and Rotate's Catch receives it.
    ''' </summary>
    Public Shared Sub ZoomImageNew(srcBitmap As Bitmap, dstFileName As String, size As Size, imageFormat As ImageFormat)
        Dim imgDst As System.Drawing.Image = _
            Model.Imaging.FitImage _
            (srcBitmap, size, Model.Imaging.ImageFitOptions.Shrink)
        CreateDestinationFolder(dstFileName)


        ' When called from Rotate, the orientation tag on srcBitmap has already been set to 1, so
        ' the copied tag carries that value into the saved file.
        For Each propertyItem As PropertyItem In srcBitmap.PropertyItems
            imgDst.SetPropertyItem(propertyItem)
        Next

        Dim myImageCodecInfo As System.Drawing.Imaging.ImageCodecInfo
        Dim myEncoder As System.Drawing.Imaging.Encoder
        Dim myEncoderParameter As System.Drawing.Imaging.EncoderParameter
        Dim myEncoderParameters As System.Drawing.Imaging.EncoderParameters

        ' The result is JPEG-encoded at quality 90 whatever the extension of dstFileName.
        myImageCodecInfo = GetEncoder(ImageFormat.Jpeg)
        myEncoder = System.Drawing.Imaging.Encoder.Quality

        myEncoderParameters = New System.Drawing.Imaging.EncoderParameters(1)

        ' Save the image with transformations
        myEncoderParameter = New System.Drawing.Imaging.EncoderParameter(myEncoder, 90L)
        myEncoderParameters.Param(0) = myEncoderParameter

        imgDst.Save(dstFileName, myImageCodecInfo, myEncoderParameters)

        imgDst.Dispose()
    End Sub

    Public Shared Sub CreateDestinationFolder(filePath As String)
        Try
            ' GetDirectoryName returns an empty string for a bare file name; in that case nothing
            ' is created. CreateDirectory builds every missing parent level as well.
            Dim dirName As String = System.IO.Path.GetDirectoryName(filePath)

            If (Not String.IsNullOrEmpty(dirName) AndAlso
                Not System.IO.Directory.Exists(dirName)) Then
                System.IO.Directory.CreateDirectory(dirName)
            End If
        Catch ex As Exception
            ' Any failure is rethrown wrapped, with the original exception as InnerException, so
            ' callers get one message but keep the cause.
            Throw New Exception("Cannot create nested directory", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Transforms image to required size.
    ''' </summary>
    ''' <param name="srcFileName">Path to the sourse image.</param>
    ''' <param name="size">Size of the result image.</param>
    ''' <remarks></remarks>
    Public Shared Function ResizeImage(srcFileName As String, size As Size) As System.Drawing.Image
        ' Scales to exactly size.Width by size.Height without keeping the aspect ratio. The
        ' thumbnail is a new image, so disposing the loaded bitmap at the end of the Using, which
        ' also unlocks the file, leaves the returned image usable. On any error the function ends
        ' without a Return and yields Nothing.
        Try
            Dim myCallback As System.Drawing.Image.GetThumbnailImageAbort
            myCallback = New System.Drawing.Image.GetThumbnailImageAbort(AddressOf ImageCallback)

            Using myImage As Bitmap = New Bitmap(srcFileName)
                Return myImage.GetThumbnailImage(size.Width, size.Height, myCallback, IntPtr.Zero)
            End Using
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Transforms image to required size.
    ''' </summary>
    ''' <param name="srcImage">Sourse image.</param>
    ''' <param name="size">Size of the result image.</param>
    ''' <remarks></remarks>
    Public Shared Function ResizeImage(srcImage As System.Drawing.Image, size As Size) As System.Drawing.Image
        ' Performs the same exact-size scaling for an image already in memory. The source is not
        ' disposed and stays owned by the caller, and any error yields Nothing.
        Try
            Dim myCallback As System.Drawing.Image.GetThumbnailImageAbort
            myCallback = New System.Drawing.Image.GetThumbnailImageAbort(AddressOf ImageCallback)

            Return srcImage.GetThumbnailImage(size.Width, size.Height, myCallback, IntPtr.Zero)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Change image resolution
    ''' </summary>
    ''' <param name="inputPath"></param>
    ''' <returns></returns>
    Public Shared Function ChangeImageResolution(inputPath As String, resizeResolution As Setting.SettingDropDownItemNew) As String

        ' Maps the chosen resolution to a bounding box and resizes the file in place.
        ' ResizeImageByPath only shrinks, so an 800x600 photo with ResolutionMedium is left
        ' untouched. ResolutionOriginal and any unlisted value return inputPath without opening
        ' the file.
        Select Case resizeResolution
            Case Setting.SettingDropDownItemNew.ResolutionSmall '640x480.
                Return ResizeImageByPath(inputPath, New Size(640, 480))

            Case Setting.SettingDropDownItemNew.Resolution800x600 '800x600.
                Return ResizeImageByPath(inputPath, New Size(800, 600))

            Case Setting.SettingDropDownItemNew.ResolutionMedium '1024x768.
                Return ResizeImageByPath(inputPath, New Size(1024, 768))

            Case Setting.SettingDropDownItemNew.ResolutionHigh '1280x1024.
                Return ResizeImageByPath(inputPath, New Size(1280, 1024))

            Case Setting.SettingDropDownItemNew.ResolutionOriginal '2560x1920 - original.

                Return inputPath
            Case Else

                Return inputPath
        End Select
    End Function

    ''' <summary>
    ''' Reads the orientation tag (id 274). For values 3, 6 and 8 it turns the pixels upright,
    ''' resets the tag to 1 and overwrites the file through a temporary copy. Any other value, a
    ''' missing tag or an error leaves the file unchanged. The input path is returned in every case,
    ''' so callers cannot tell from it whether a rotation happened.
    ''' </summary>
    Public Shared Function Rotate(photoFileName As String) As String
        Dim img As Bitmap = Nothing
        Try
            ' Create a bitmap from the photo
            img = New Bitmap(photoFileName)
            ' Format and size are captured before the pixels are modified by RotateFlip.
            Dim originalFormat As ImageFormat = img.RawFormat

            ' Store the original size of the image.
            Dim originalSize As Size = img.Size

            ' Find the property for the orientation.
            Dim orientation As PropertyItem =
                Array.Find(img.PropertyItems, Function(T) T.Id = 274)

            ' Modify the image according to the each possible value of orientation.
            If orientation IsNot Nothing Then
                ' Value 3 is corrected by flipping both axes, which is a 180-degree turn. Values 6
                ' and 8 are corrected by quarter turns, clockwise and counter-clockwise
                ' respectively.
                Select Case orientation.Value(0)
                    Case 3 'LandScape.
                        img.RotateFlip(RotateFlipType.RotateNoneFlipXY)
                        ' Setting the tag to 1 marks the image as upright, so a second call on the
                        ' saved file finds 1 and falls to Case Else.
                        orientation.Value(0) = 1
                        img.SetPropertyItem(orientation)
                        ' SaveImageToSameLocation disposes img, which releases the lock this
                        ' Bitmap holds on photoFileName before the temporary file is copied over
                        ' it.
                        SaveImageToSameLocation(img, photoFileName, originalSize, originalFormat)

                    Case 6 'Potrait.
                        ' A quarter turn swaps width and height, so the target size passed on is
                        ' the original size transposed: a 4000x3000 image is saved at 3000x4000.
                        img.RotateFlip(RotateFlipType.Rotate90FlipNone)
                        orientation.Value(0) = 1
                        img.SetPropertyItem(orientation)
                        'Reverse the size for Landscape.
                        SaveImageToSameLocation(img, photoFileName, New Size(originalSize.Height, originalSize.Width), originalFormat)

                    Case 8 'Potrait.
                        img.RotateFlip(RotateFlipType.Rotate270FlipNone)
                        orientation.Value(0) = 1
                        img.SetPropertyItem(orientation)
                        'Reverse the size for Landscape.
                        SaveImageToSameLocation(img, photoFileName, New Size(originalSize.Height, originalSize.Width), originalFormat)
                    Case Else
                        ' With no rotation needed, the bitmap is released straight away.
                        img.Dispose()
                End Select
            Else
                img.Dispose()
            End If

        Catch ex As Exception
        Finally
            If img IsNot Nothing Then img.Dispose()
        End Try
        Return photoFileName
    End Function

    ''' <summary>
    ''' Applies the same correction to a bitmap the caller already holds. It returns True only when
    ''' a rotation was written, and False for a missing tag, another value or any exception. On the
    ''' True path img has been disposed by SaveImageToSameLocation, so the caller must not use it
    ''' afterwards.
    ''' </summary>
    Public Shared Function Rotate(img As Bitmap, photoFileName As String) As Boolean
        Try
            Dim originalFormat As ImageFormat = img.RawFormat

            ' Store the original size of the image.
            Dim originalSize As Size = img.Size

            ' Find the property for the orientation.
            Dim orientation As PropertyItem =
                Array.Find(img.PropertyItems, Function(T) T.Id = 274)

            ' Modify the image according to the each possible value of orientation.
            If orientation IsNot Nothing Then
                Select Case orientation.Value(0)
                    'The top of the scene is on the left, and the left (farthest from the camera) part is the bottom
                    Case 3 'Vertical.
                        img.RotateFlip(RotateFlipType.RotateNoneFlipXY)
                        orientation.Value(0) = 1
                        img.SetPropertyItem(orientation)
                        SaveImageToSameLocation(img, photoFileName, originalSize, originalFormat)
                        Return True
                    Case 6 'Horizontal.
                        img.RotateFlip(RotateFlipType.Rotate90FlipNone)
                        orientation.Value(0) = 1
                        img.SetPropertyItem(orientation)
                        'Reverse the size for Landscape.
                        SaveImageToSameLocation(img, photoFileName, New Size(originalSize.Height, originalSize.Width), originalFormat)
                        Return True
                    Case 8 'Horizontal.
                        img.RotateFlip(RotateFlipType.Rotate270FlipNone)
                        orientation.Value(0) = 1
                        img.SetPropertyItem(orientation)
                        'Reverse the size for Landscape.
                        SaveImageToSameLocation(img, photoFileName, New Size(originalSize.Height, originalSize.Width), originalFormat)
                        Return True
                End Select
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The temporary file gets a new GUID name with the source extension, in the same folder as the
    ''' original. img is disposed before File.Copy, because a Bitmap opened from sourcepath keeps
    ''' that file locked until then. If ZoomImageNew throws, neither the copy nor the delete runs,
    ''' and the original stays as it was.
    ''' </summary>
    Private Shared Sub SaveImageToSameLocation(img As Bitmap, sourcepath As String, size As Size, format As ImageFormat)
        Dim derivanate = Path.Combine(Path.GetDirectoryName(sourcepath), Guid.NewGuid.ToString() & Path.GetExtension(sourcepath))
        'Save Rotated Files
        ZoomImageNew(img, derivanate, size, format)
        img.Dispose()

        IO.File.Copy(derivanate, sourcepath, True)
        IO.File.Delete(derivanate)

    End Sub

    ''' <summary>
    ''' This variant writes with Image.Save and no size change, keeping the same order of save,
    ''' dispose, copy and delete as the overload above.
    ''' </summary>
    Private Shared Sub SaveImageToSameLocation(img As System.Drawing.Image, sourcepath As String)
        Dim derivanate = Path.Combine(Path.GetDirectoryName(sourcepath), Guid.NewGuid.ToString() & Path.GetExtension(sourcepath))
        'Save Rotated Files
        img.Save(derivanate)
        img.Dispose()

        IO.File.Copy(derivanate, sourcepath, True)
        IO.File.Delete(derivanate)

    End Sub

    ''' <summary>
    ''' Method for resizing 
    ''' </summary>
    ''' <param name="sourcePath"></param>
    ''' <param name="size"></param>
    ''' <returns></returns>
    Public Shared Function ResizeImageByPath(sourcePath As String, size As Size) As String
        ' Shrinks the file in place only when it exceeds the box in some dimension; an image
        ' already within both limits is returned untouched. Any caught error returns sourcePath.
        Dim originalImage As System.Drawing.Image = Nothing
        Try
            ' Image.FromFile keeps the file locked until the image is disposed, so the image must
            ' be released before File.Copy overwrites sourcePath. The Finally disposes it as well
            ' to cover the error path.
            originalImage = System.Drawing.Image.FromFile(sourcePath)
            If originalImage IsNot Nothing Then
                If originalImage.Size.Height <= size.Height AndAlso originalImage.Size.Width <= size.Width Then
                    originalImage.Dispose()
                    Return sourcePath
                End If
                ' For a 3000x2000 photo and a 1024x768 box, the factors are 0.341 and 0.384. The
                ' larger gives 1152x768, which is too wide, so the smaller gives 1024x683.
                Dim desiredSize As Size = GetSizeFilledInDesiredSize(originalImage.Size.Width, originalImage.Size.Height, size.Width, size.Height)
                Dim newFile As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(sourcePath), Guid.NewGuid.ToString() & Path.GetExtension(sourcePath))
                ' ZoomImageNew opens the source again by path and writes the temporary file. Its
                ' failures are swallowed, so a missing temporary file surfaces as an exception
                ' from File.Copy, which the Catch below handles.
                ZoomImageNew(sourcePath, newFile, desiredSize)
                originalImage.Dispose()
                System.IO.File.Copy(newFile, sourcePath, True)
                System.IO.File.Delete(newFile)
                Return sourcePath
            End If
        Catch
            Return sourcePath
        Finally
            If originalImage IsNot Nothing Then originalImage.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' This abort callback has the same shape as ImageCallback; returning False never cancels
    ''' thumbnail creation.
    ''' </summary>
    Private Shared Function ThumbnailCallback() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Builds the path of a sized copy under a Related documents folder. The pathAndAlias part of
    ''' the directory is replaced by pathAndAlias combined with \Related documents, and an
    ''' underscore, the width, an x and the height go before the extension. For example, photo.jpg
    ''' at 100 by 142 becomes photo_100x142.jpg there. A fileName that does not start with
    ''' pathAndAlias is first placed under it.
    ''' </summary>
    Public Shared Function GetThumbnailFileName(pathAndAlias As String, fileName As String, width As Integer, height As Integer, Optional getShortFileName As Boolean = False) As String
        If Not fileName.StartsWith(pathAndAlias) Then
            fileName = Fundamentals.Functions.IO.Path.Combine(pathAndAlias, fileName, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End If

        Dim result As String
        'Get names of the file
        Dim shortFileName = Path.GetFileNameWithoutExtension(fileName)
        Dim extension = Path.GetExtension(fileName)

        'Get new Related Documents path
        Dim relatedDocumentsFolder As String = Path.GetDirectoryName(fileName).Replace(pathAndAlias, Fundamentals.Functions.IO.Path.Combine(pathAndAlias, "\Related documents", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
        ' With getShortFileName, the Related documents root is stripped back out of the result,
        ' leaving the part of the path below it.
        If getShortFileName Then
            result = Path.Combine(relatedDocumentsFolder, shortFileName & "_" & width & "x" & height & extension).Replace(Fundamentals.Functions.IO.Path.Combine(pathAndAlias, "\Related documents", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing), "")
        Else
            result = Path.Combine(relatedDocumentsFolder, shortFileName & "_" & width & "x" & height & extension)
        End If
        Return result
    End Function


    ''' <summary>
    ''' Returns a size that keeps the aspect ratio and fits inside the desired box. An image that
    ''' already fits is not enlarged, and no side of the result is below 1. A zero current dimension
    ''' returns an empty 0 by 0 size.
    ''' </summary>
    Public Shared Function GetSizeFilledInDesiredSize(currentWidth As Integer, currentHeight As Integer, desiredWidth As Integer, desiredHeight As Integer, Optional isCurrentItemIsLandscape As Boolean = False) As Size
        ' Handle the error of the invalid vector.
        If (currentWidth = 0) OrElse (currentHeight = 0) Then
            Return New Size()
        End If

        If isCurrentItemIsLandscape Then
            ' If the image is landscape, the desired size's dimensions
            ' should be flipped.
            Dim width As Integer = desiredWidth
            ' The landscape flag swaps the box, so a 100x142 box becomes 142x100 for a wide image.
            desiredWidth = desiredHeight
            desiredHeight = width
        End If

        ' Find the scale factors in both directions.    
        Dim heightFactor As Double = CDbl(desiredHeight) / CDbl(currentHeight)
        Dim widthFactor As Double = CDbl(desiredWidth) / CDbl(currentWidth)

        Dim newHeight As Integer
        ' The larger factor is tried first, which fills the box in one direction. If that
        ' overflows the other direction, the smaller factor is used instead.
        Dim newWidth As Integer = CInt(currentWidth * Math.Max(heightFactor, widthFactor))
        newHeight = CInt(currentHeight * Math.Max(heightFactor, widthFactor))

        ' Scales to fit
        If newWidth > desiredWidth OrElse newHeight > desiredHeight Then
            ' For 400x300 into 100x142, the factors are 0.473 and 0.25; the larger gives 189x142,
            ' which is too wide, so the smaller gives 100x75. With the landscape flag the box is
            ' 142x100, the factors are 0.333 and 0.355, 142x106 is too tall, and the result is
            ' 133x100.
            newWidth = CInt(currentWidth * Math.Min(heightFactor, widthFactor))
            newHeight = CInt(currentHeight * Math.Min(heightFactor, widthFactor))
        End If

        If (currentHeight <= desiredHeight And currentWidth <= desiredWidth) = True Then
            ' An image already inside the box keeps its original size, overriding the scaling so
            ' that small images are not enlarged.
            newHeight = currentHeight
            newWidth = currentWidth
        End If

        Dim newSize As Size
        ' Clamping to 1 stops extreme aspect ratios from producing a zero side. For example,
        ' 10000x10 into 100x100 gives 100x0 after scaling and becomes 100x1 here.
        newSize.Width = Math.Max(newWidth, 1)
        newSize.Height = Math.Max(newHeight, 1)

        Return newSize
    End Function


#Region "Crop Images"

    ''' <summary>
    ''' Loads the file, crops it through Model.Imaging.CropImage and saves it in the given format.
    ''' The source is released in Finally, and all errors are swallowed.
    ''' </summary>
    Public Shared Sub CropImage(srcFileName As String, dstFileName As String, size As Size, imageFormat As ImageFormat)
        Dim imgSrc As Bitmap = Nothing

        Try
            imgSrc = New Bitmap(srcFileName)
            CropImage(imgSrc, dstFileName, size, imageFormat)
        Catch ex As Exception
        Finally
            If imgSrc IsNot Nothing Then
                imgSrc.Dispose()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' There is no error handling here, so a failed crop, folder creation or save throws to the
    ''' caller. The destination folder is created before saving, and the result is disposed
    ''' afterwards.
    ''' </summary>
    Public Shared Sub CropImage(srcBitmap As Bitmap, dstFileName As String, size As Size, imageFormat As ImageFormat)
        Dim result As Bitmap = Model.Imaging.CropImage(srcBitmap, size)
        CreateDestinationFolder(dstFileName)
        result.Save(dstFileName, imageFormat)
        result.Dispose()
    End Sub


    ''' <summary>
    ''' Clamps each side of the current size to the desired box on its own, without scaling: against
    ''' 640x480, 800x600 gives 640x480 and 300x700 gives 300x480. The landscape flag swaps the box
    ''' first, a zero input gives 0 by 0, and any other result has at least 1 per side.
    ''' </summary>
    Public Shared Function GetSizeCroppedForDesiredSize(currentWidth As Integer, _
                                                        currentHeight As Integer, _
                                                        desiredWidth As Integer, _
                                                        desiredHeight As Integer, _
                                                        Optional isCurrentItemIsLandscape As Boolean = False) As Size
        ' Handle the error of the invalid vector.
        If currentWidth = 0 OrElse currentHeight = 0 Then
            Return New Size()
        End If

        If isCurrentItemIsLandscape Then
            ' If the image is landscape, the desired size's dimensions
            ' should be flipped.
            Dim width As Integer = desiredWidth
            desiredWidth = desiredHeight
            desiredHeight = width
        End If

        Dim cropHeight As Integer = If(currentHeight <= desiredHeight, currentHeight, desiredHeight)
        Dim cropWidth As Integer = If(currentWidth <= desiredWidth, currentWidth, desiredWidth)

        Dim newSize As Size
        newSize.Width = Math.Max(cropWidth, 1)
        newSize.Height = Math.Max(cropHeight, 1)

        Return newSize
    End Function

#End Region

    ''' <summary>
    ''' Searches the installed codecs in order for the first one whose FormatID equals the format's
    ''' Guid, and returns Nothing when none matches.
    ''' </summary>
    Private Shared Function GetEncoder(ByVal format As ImageFormat) As ImageCodecInfo

        Dim codecs As ImageCodecInfo() = ImageCodecInfo.GetImageDecoders()

        Dim codec As ImageCodecInfo
        For Each codec In codecs
            If codec.FormatID = format.Guid Then
                Return codec
            End If
        Next
        Return Nothing

    End Function


    ''' <summary>
    ''' Reads the user-level value of the UseResizeImage setting; the CType assumes that setting
    ''' holds a DropDownValueNew.
    ''' </summary>
    Public Shared Function UseResizeImage() As Setting.SettingDropDownItemNew
        Return CType(Settings.AllSettings(Setting.SettingEnum.UseResizeImage).Value, Setting.DropDownValueNew).Value(Setting.TypeSetting.UserSetting)
    End Function

    ''' <summary>
    ''' Maps the ImageResolution setting to its label for currentUser. A setting with no value, or a
    ''' value not listed, gives the empty string.
    ''' </summary>
    Public Shared Function GetResizeImageResolutionName(currentUser As User) As String
        Dim resultString = ""
        Dim settingValue As Setting.DropDownValueNew = CType(Settings.AllSettings(Setting.SettingEnum.ImageResolution).Value, Setting.DropDownValueNew)
        If settingValue IsNot Nothing Then
            Select Case settingValue.Value(TypeSetting.UserSetting)
                Case Setting.SettingDropDownItemNew.ResolutionSmall '640x480.
                    Return Label.GetLabel("@general_picturesizesmaller", currentUser)
                Case Setting.SettingDropDownItemNew.Resolution800x600 '800x600.
                    Return Label.GetLabel("@general_picturesizesmall", currentUser)
                Case Setting.SettingDropDownItemNew.ResolutionMedium '1024x768.
                    Return Label.GetLabel("@general_picturesizemedium", currentUser)
                Case Setting.SettingDropDownItemNew.ResolutionHigh '1280x1024.
                    Return Label.GetLabel("@general_picturesizelarge", currentUser)
                Case Setting.SettingDropDownItemNew.ResolutionOriginal '2560x1920 - original.
                    Return Label.GetLabel("@general_originalsize", currentUser)
            End Select
        End If

        Return resultString
    End Function

    ''' <summary>
    ''' Returns True when the auto-rotate setting has no value or its user value is ShowOnly; any
    ''' other value gives False.
    ''' </summary>
    Public Shared Function RotateOnLoad() As Boolean
        Dim override As Setting.DropDownValueNew = CType(Settings.AllSettings(Setting.SettingEnum.AutoRotateImgesInDoc4HandlerOnLoad).Value, Setting.DropDownValueNew)
        If override Is Nothing OrElse override.Value(TypeSetting.UserSetting) = Setting.SettingDropDownItemNew.ShowOnly Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Falls back to ResolutionOriginal when the setting has no value; ChangeImageResolution then
    ''' leaves files unchanged.
    ''' </summary>
    Public Shared Function GetResizeImageResolution() As Setting.SettingDropDownItemNew

        Dim settingValue As Setting.DropDownValueNew = CType(Settings.AllSettings(Setting.SettingEnum.ImageResolution).Value, Setting.DropDownValueNew)
        If settingValue IsNot Nothing Then
            Return settingValue.Value(TypeSetting.UserSetting)
        Else
            Return Setting.SettingDropDownItemNew.ResolutionOriginal
        End If

    End Function

    ''' <summary>
    ''' Takes the icon Windows associates with the file, converts it to a bitmap and scales it to
    ''' exactly size through ResizeImage, which does not keep the aspect ratio.
    ''' </summary>
    Public Shared Function GetAssociatedIcon(fileName As String, size As Size) As System.Drawing.Image
        Return ResizeImage(Icon.ExtractAssociatedIcon(fileName).ToBitmap, size)
    End Function

    Public Shared Function IconExtract(sFileName As String, size As Size) As System.Drawing.Image
        ' The string fields are pre-filled with 260 and 80 null characters to match the fixed
        ' buffer sizes declared on the structure.
        Dim info As New SHFILEINFO()
        info.szDisplayName = New String(Chr(0), 260)
        info.szTypeName = New String(Chr(0), 80)
        ' The first call asks for the small icon with SHGFI_ICON Or SHGFI_SMALLICON. If no handle
        ' comes back, the function returns Nothing.
        SHGetFileInfo(sFileName, 0, info, Marshal.SizeOf(info), &H100 Or &H1)
        If info.hIcon <> IntPtr.Zero Then
            Dim ico As Icon = Icon.FromHandle(info.hIcon)
            Dim smallHandle As IntPtr = info.hIcon

            ' The second call, with SHGFI_ICON alone, returns the large icon into the same
            ' structure, which is why the small handle is saved first.
            SHGetFileInfo(sFileName, 0, info, Marshal.SizeOf(info), SHGFI_ICON)
            Dim myNewIcon = Icon.FromHandle(info.hIcon)
            Using iconBitmap As Bitmap = myNewIcon.ToBitmap()
                ' The bitmap is copied before the handles are passed to DestroyIcon. The large
                ' handle is passed only when it differs from the small one, so the same handle is
                ' not released twice. The Using disposes the unscaled copy after ResizeImage has
                ' produced a new image.
                If info.hIcon <> smallHandle Then IconFromFile.DestroyIcon(info.hIcon)
                IconFromFile.DestroyIcon(smallHandle)
                Return ResizeImage(iconBitmap, size)
            End Using
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Chooses a tree image by node type, and folders pick between the plain and shortcut images by
    ''' isShortCut. A Task loads its document only when needLoadModelObject is set and a provider is
    ''' given. It then uses the image for the document's extension and type, and falls back to
    ''' document16 if the document is missing, has no extension or loading throws. Without loading,
    ''' a Task returns Nothing, and any unlisted type gets bullet_grey16.
    ''' </summary>
    Public Shared Function GetImageByRecordIdAndNodeType(nodeType As NodeType, recordId As Integer, Optional isShortCut As Boolean = False, Optional needLoadModelObject As Boolean = False, Optional provider As Provider = Nothing) As Images
        Dim resultImage As Images = Nothing

        Select Case nodeType
            Case NodeType.Document
                resultImage = Images.document20
            Case NodeType.DocbasePackage
                resultImage = Images.docbase_package16
            Case NodeType.Folder
                If Not isShortCut Then
                    resultImage = Images.folder16
                Else
                    resultImage = Images.shortcut_folder16
                End If
            Case NodeType.LinkedDocument
                resultImage = Images.document_link16
            Case NodeType.Task
                If needLoadModelObject AndAlso provider IsNot Nothing Then
                    Try
                        Dim doc As Document = Document.LoadById(provider, recordId, False, False, False, False, False, False, False)
                        If doc IsNot Nothing AndAlso Not String.IsNullOrEmpty(doc.Extension) Then
                            resultImage = Document.GetImage(doc.Extension, doc.Type)
                        Else
                            resultImage = Images.document16
                        End If
                    Catch ex As Exception
                        resultImage = Images.document16
                    End Try
                End If
            Case Else
                resultImage = Images.bullet_grey16
        End Select
        Return resultImage
    End Function

    ''' <summary>
    ''' Returns the image for each of the four listed offline states; any other state returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetOfflineImage(offlineState As Enums.OfflineState) As Images
        Dim result As Images = Nothing
        Select Case offlineState
            Case OfflineState.AmendmentWait
                Return Images.document_16_orange_arrow
            Case OfflineState.DoneWait
                Return Images.document_16_orange
            Case OfflineState.NotCheckedIn
                Return Images.document_16_new
            Case OfflineState.VersionWait
                Return Images.document_16_version_orange
        End Select

        Return result
    End Function

#Region "Image paint lines"
    ''' <summary>
    ''' Returns a new 32bpp premultiplied-alpha copy of the source with the requested lines drawn on
    ''' it. The source bitmap itself is not drawn on and stays owned by the caller. Any error
    ''' returns Nothing.
    ''' </summary>
    Public Shared Function PaintLinesOnImage(sourceBitmap As Bitmap, color As Color, width As Single, typeLines As TypePaintLines) As Bitmap
        Dim resultImg As Bitmap = Nothing
        Try
            Dim grp As System.Drawing.Image = New Bitmap(sourceBitmap.Width, sourceBitmap.Height, PixelFormat.Format32bppPArgb)
            ' Graphics.FromImage throws for indexed pixel formats, so this call on the source
            ' sends such bitmaps to the Catch, and the method returns Nothing.
            Dim grfx = Graphics.FromImage(sourceBitmap)
            grfx.Dispose()
            grfx = Graphics.FromImage(grp)
            ' The source is drawn at its full size before any lines, so the lines lie on top of
            ' it.
            grfx.DrawImage(sourceBitmap, 0, 0, sourceBitmap.Width, sourceBitmap.Height)
            Using pen As Pen = New Pen(color, width)
                Dim pnt1, pnt2 As Point
                ' Each flag is tested separately, so any combination draws all its lines in this
                ' fixed order. Slash runs from the top-right to the bottom-left corner.
                If (typeLines And TypePaintLines.Slash) = TypePaintLines.Slash Then
                    pnt1 = New Point(sourceBitmap.Width, 0)
                    pnt2 = New Point(0, sourceBitmap.Height)
                    grfx.DrawLine(pen, pnt1, pnt2)
                End If
                If (typeLines And TypePaintLines.BackSlash) = TypePaintLines.BackSlash Then
                    pnt1 = New Point(0, 0)
                    pnt2 = New Point(sourceBitmap.Width, sourceBitmap.Height)
                    grfx.DrawLine(pen, pnt1, pnt2)
                End If
                If (typeLines And TypePaintLines.TopGor) = TypePaintLines.TopGor Then
                    pnt1 = New Point(0, 0)
                    pnt2 = New Point(sourceBitmap.Width, 0)
                    grfx.DrawLine(pen, pnt1, pnt2)
                End If
                If (typeLines And TypePaintLines.MiddleGor) = TypePaintLines.MiddleGor Then
                    ' Integer division puts the horizontal middle line at row 30 for an image 60
                    ' or 61 pixels high.
                    Dim middleY = sourceBitmap.Height \ 2
                    pnt1 = New Point(0, middleY)
                    pnt2 = New Point(sourceBitmap.Width, middleY)
                    grfx.DrawLine(pen, pnt1, pnt2)
                End If
                If (typeLines And TypePaintLines.BottomGor) = TypePaintLines.BottomGor Then
                    pnt1 = New Point(0, sourceBitmap.Height)
                    pnt2 = New Point(sourceBitmap.Width, sourceBitmap.Height)
                    grfx.DrawLine(pen, pnt1, pnt2)
                End If
                If (typeLines And TypePaintLines.LeftVer) = TypePaintLines.LeftVer Then
                    pnt1 = New Point(0, 0)
                    pnt2 = New Point(0, sourceBitmap.Height)
                    grfx.DrawLine(pen, pnt1, pnt2)
                End If
                If (typeLines And TypePaintLines.MiddleVer) = TypePaintLines.MiddleVer Then
                    ' For an image 100 or 101 pixels wide, the vertical middle line is at x = 50.
                    Dim middleX = sourceBitmap.Width \ 2
                    pnt1 = New Point(middleX, 0)
                    pnt2 = New Point(middleX, sourceBitmap.Height)
                    grfx.DrawLine(pen, pnt1, pnt2)
                End If
                If (typeLines And TypePaintLines.RightVer) = TypePaintLines.RightVer Then
                    pnt1 = New Point(sourceBitmap.Width, 0)
                    pnt2 = New Point(sourceBitmap.Width, sourceBitmap.Height)
                    grfx.DrawLine(pen, pnt1, pnt2)
                End If

            End Using
            grfx.Dispose()
            If grp IsNot Nothing Then
                resultImg = CType(grp, Bitmap)
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        Return resultImg
    End Function

#End Region

    ''' <summary>
    ''' Draws the image into a square iconSize bitmap with bicubic interpolation and converts it to
    ''' an Icon. The image fills the square when keepAspectRatio is False and the image is square.
    ''' Otherwise it is scaled to fit and centred: at size 32, a 200x100 image becomes 32x16 at y =
    ''' 8, and a 100x200 image becomes 16x32 at x = 8. Errors return Nothing.
    ''' </summary>
    Public Shared Function MakeIcon(img As System.Drawing.Image, iconSize As Integer, keepAspectRatio As Boolean) As Icon
        Try
            Dim newIcon As New Bitmap(iconSize, iconSize)
            Dim graph As Graphics = Graphics.FromImage(newIcon)
            Dim rectX, rectY, rectWidth, rectHeight As Integer

            If Not keepAspectRatio AndAlso img.Height = img.Width Then
                rectX = 0
                rectY = 0
                rectWidth = iconSize
                rectHeight = iconSize
            Else
                Dim aspect As Double = CDbl(img.Width) / img.Height
                If aspect > 1 Then
                    rectWidth = iconSize
                    rectHeight = CInt(iconSize / aspect)
                    rectX = 0
                    rectY = CInt((iconSize - rectHeight) / 2)
                Else
                    rectWidth = CInt(iconSize * aspect)
                    rectHeight = iconSize
                    rectY = 0
                    rectX = CInt((iconSize - rectWidth) / 2)
                End If
            End If

            graph.InterpolationMode = InterpolationMode.HighQualityBicubic
            graph.DrawImage(img, rectX, rectY, rectWidth, rectHeight)
            graph.Flush()
            Dim hIcon As IntPtr = newIcon.GetHicon
            ' Icon.FromHandle does not own the handle, so the icon is cloned before DestroyIcon
            ' frees the handle from GetHicon.
            Dim result As Icon = CType(Icon.FromHandle(hIcon).Clone(), Icon)
            IconFromFile.DestroyIcon(hIcon)
            graph.Dispose()
            newIcon.Dispose()
            Return result
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Makes a thumbnail fitted to 100 by 142, with the box turned to 142 by 100 for images wider
    ''' than tall. Success is reported by checking that the thumbnail file exists afterwards,
    ''' because ZoomImageNew swallows its own errors.
    ''' </summary>
    Public Shared Function CreateThumbnail(filePath As String, thumbnailPath As String) As Boolean
        Dim bitmapImage As Bitmap = Nothing
        Try
            bitmapImage = CType(System.Drawing.Image.FromFile(filePath), Bitmap)

            ' A square image counts as portrait here, so it is fitted into a box 100 wide and 142
            ' high.
            Dim isLandscape = If(bitmapImage.Size.Width > bitmapImage.Size.Height, True, False)

            Const desiredWidth As Integer = 100
            Const desiredHeight As Integer = 142

            Dim desiredSize As Size = PictureHelper.GetSizeFilledInDesiredSize(CInt(bitmapImage.PhysicalDimension.Width), CInt(bitmapImage.PhysicalDimension.Height), desiredWidth, desiredHeight, isLandscape)

            ImageHelperFunctions.Image.ZoomImageNew(bitmapImage, thumbnailPath, desiredSize)
        Catch
        Finally
            ' Image.FromFile keeps filePath locked, so the bitmap is disposed whether or not
            ' saving succeeded.
            If bitmapImage IsNot Nothing Then bitmapImage.Dispose()
        End Try

        Return Fundamentals.Functions.File.FileExists(thumbnailPath)
    End Function

    Public Shared Function ConvertToIcon(image As System.Drawing.Image) As Icon
        ' The image is copied into a Bitmap to get an HICON. The icon is cloned before the handle
        ' is passed to DestroyIcon, and the temporary bitmap is disposed by the Using.
        Using bmp As New Bitmap(image)
            Dim hIcon As IntPtr = bmp.GetHicon()
            Dim result As Icon = CType(System.Drawing.Icon.FromHandle(hIcon).Clone(), Icon)
            IconFromFile.DestroyIcon(hIcon)
            Return result
        End Using
    End Function

#End Region

End Class
