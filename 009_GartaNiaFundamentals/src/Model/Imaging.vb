' Resizes, crops and circle-masks System.Drawing bitmaps for thumbnails, tooltip images and user
' photos, and can write intermediate results to PNG files for inspection. Sizing is kept apart
' from drawing: FitImageSize and CropImageSize only compute target sizes, while the resize and
' crop routines draw into new bitmaps through CreateHighQualityGraphics, which sets bicubic,
' anti-aliased rendering and clears the canvas first. The circle path runs CropRectangleToSquare,
' then ImageCropToCircleByAntiAlias, then optionally ImageIncreaseCanvasSize, and runs only for
' table ids accepted by IsTableIdNeedCropToCircle. The provider-taking overloads record their work
' in ImageTransformHistory, and many methods catch exceptions, log them under a numeric code and
' fall back to the input bitmap, the default bitmap or Nothing.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports GartaNia.Fundamentals.Model.Log
Imports Gartania.StringHelperFunctions.[String]

Namespace Model

	Public Class Imaging

		''' <summary>
		''' Side length in pixels of a tooltip body image; it drives the exact-size check, the
		''' tooltip fit target and the size returned for dpi_120_120.
		''' </summary>
		Public Const WIDTH_AND_HEIGHT_TOOLTIP_IMAGE As Integer = 48

		''' <summary>
		''' Record id put into the debug file names written by Debug_CropImageFromFileAndSaveIt.
		''' </summary>
		Public Const DEBUG_FAKE_RECORDID As Integer = -271828182

#Region "Basic Image Functions"

		''' <summary>
		''' Scales the image to the size from FitImageSize on a white background. Any exception,
		''' including a Nothing image, returns the input instance unchanged rather than a new
		''' bitmap.
		''' </summary>
		Public Shared Function FitImage(image As Bitmap, bounds As Size, options As ImageFitOptions) As Bitmap
			Try

				Dim fittedSize As Size = FitImageSize(New Size(image.Width, image.Height), bounds, options)
				Return ResizeImage(image, fittedSize)

			Catch ex As Exception
				Return image
			End Try

		End Function

		''' <summary>
		''' Takes a centred square from the image and scales it to the smaller side of the bounds.
		''' Example: a 200x100 image with 50x50 bounds gives ratio min(4,2)=2, so Temp is 100x100,
		''' the result is 50x50, and the source square starts at x=(200-100)/2=50, y=0.
		''' </summary>
		Public Shared Function CropImage(image As Bitmap, bounds As Size) As Bitmap

			Dim Temp As System.Drawing.Size = Nothing

			Dim ratio As Double = Math.Min(image.Width / bounds.Width, image.Height / bounds.Height)
			Temp.Width = If(image.Width < bounds.Width, image.Width, CInt(bounds.Width * ratio))
			Temp.Height = If(image.Height < bounds.Height, image.Height, CInt(bounds.Height * ratio))

			Dim Size As Size = CropImageSize(Temp, bounds)
			Size.Width = Math.Min(Size.Width, Size.Height)
			Size.Height = Math.Min(Size.Width, Size.Height)

			Dim imageCropped As New Bitmap(Size.Width, Size.Height)

			Dim x As Integer = CInt((image.Width - Temp.Width) / 2)
			Dim y As Integer = CInt((image.Height - Temp.Height) / 2)

			Using g As Graphics = CreateHighQualityGraphics(imageCropped)
				g.DrawImage(image, New Rectangle(0, 0, Size.Width, Size.Height), x, y, Math.Min(Temp.Width, Temp.Height), Math.Min(Temp.Width, Temp.Height), GraphicsUnit.Pixel)
			End Using

			Return imageCropped
		End Function

		''' <summary>
		''' Aspect-preserving fit driven by the flags: Stretch wins and returns the bounds;
		''' otherwise the smaller of the two axis ratios scales both sides, but only if the flag for
		''' that direction is set. Example: 200x100 into 48x48 with Shrink gives ratio 0.24 and
		''' 48x24; with Grow only it stays 200x100.
		''' </summary>
		Public Shared Function FitImageSize(imageSize As Size, bounds As Size, options As ImageFitOptions) As Size

			If (options And ImageFitOptions.Stretch) <> 0 Then Return bounds
			Dim Ratio As Double = Math.Min(bounds.Width / imageSize.Width, bounds.Height / imageSize.Height)

			If Ratio = 1.0 OrElse (Ratio < 1.0 AndAlso (options And ImageFitOptions.Shrink) = 0) OrElse (Ratio > 1.0 AndAlso (options And ImageFitOptions.Grow) = 0) Then
				Return imageSize
			Else
				' Math.Max keeps each side at least one pixel: 1000x10 shrunk into 48x48 gives
				' ratio 0.048, so the height CInt(0.48)=0 becomes 1.
				Return New Size(Math.Max(1, CInt(Ratio * imageSize.Width)), Math.Max(1, CInt(Ratio * imageSize.Height)))
			End If
		End Function

		''' <summary>
		''' Clamps each side to the bounds independently, with no scaling and no aspect
		''' preservation; 100x30 with 50x50 bounds gives 50x30.
		''' </summary>
		Public Shared Function CropImageSize(imageSize As Size, bounds As Size) As Size
			Dim width As Integer = If(imageSize.Width >= bounds.Width, bounds.Width, imageSize.Width)
			Dim height As Integer = If(imageSize.Height >= bounds.Height, bounds.Height, imageSize.Height)
			Return New Size(width, height)
		End Function

		''' <summary>
		''' Draws the whole image scaled into the target rectangle, so the aspect ratio follows the
		''' requested size. The canvas is cleared to white, so transparent source pixels come out
		''' white.
		''' </summary>
		Private Shared Function ResizeImage(image As Image, size As Size) As Bitmap
			Dim bm As New Bitmap(size.Width, size.Height)
			Using g As Graphics = CreateHighQualityGraphics(bm)
				g.DrawImage(image, New Rectangle(New Point(0, 0), size))
			End Using
			Return bm
		End Function

		''' <summary>
		''' The caller owns the returned Graphics and must dispose it; every caller shown wraps it
		''' in Using. This overload always clears to white; use the colour overload to keep
		''' transparency.
		''' </summary>
		Public Shared Function CreateHighQualityGraphics(image As Image) As Graphics
			Dim g As Graphics = Graphics.FromImage(image)
			g.InterpolationMode = InterpolationMode.HighQualityBicubic
			g.CompositingQuality = CompositingQuality.HighQuality
			g.PixelOffsetMode = PixelOffsetMode.HighQuality
			g.SmoothingMode = SmoothingMode.AntiAlias
			g.Clear(Color.White)
			Return g
		End Function
#End Region

		''' <summary>
		''' Same fit as the plain overload, but the background is cleared to colorForClear and the
		''' resize is recorded in the transform history. A Nothing image or any exception returns
		''' the input as it is.
		''' </summary>
		Public Shared Function FitImage(provider As Provider, image As Bitmap, bounds As Size, options As ImageFitOptions, colorForClear As System.Drawing.Color) As Bitmap

			Try
				If image Is Nothing Then
					Return image
				End If

				Dim fittedSize As Size = FitImageSize(New Size(image.Width, image.Height), bounds, options)

				Return ResizeImage(provider, image, fittedSize, colorForClear)

			Catch ex As Exception
				Return image
			End Try
		End Function

		''' <summary>
		''' The source is cast to Bitmap only for the history call, which copies the source's tag
		''' onto the new bitmap and adds a ResizeImage action; the drawing itself accepts any Image.
		''' </summary>
		Private Shared Function ResizeImage(provider As Provider, image As Image, size As Size, colorForClear As System.Drawing.Color) As Bitmap
			If image Is Nothing Then
				Return TryCast(image, Bitmap)
			End If

			Dim bm As New Bitmap(size.Width, size.Height)
			Using g As Graphics = CreateHighQualityGraphics(bm, colorForClear)
				g.DrawImage(image, New Rectangle(New Point(0, 0), size))
			End Using

			Dim TempBitmap As Bitmap = TryCast(image, Bitmap)
			Model.ImageTransformHistory.BitmapCopyTagAndAddNewAction(provider, TempBitmap, bm, Model.TransformAction.ActionType.ResizeImage)

			Return bm
		End Function

		''' <summary>
		''' Same rendering settings as the white overload; passing Color.Transparent leaves the
		''' areas outside the drawn image fully transparent.
		''' </summary>
		Public Shared Function CreateHighQualityGraphics(image As Image, colorForClear As System.Drawing.Color) As Graphics
			Dim g As Graphics = Graphics.FromImage(image)
			g.InterpolationMode = InterpolationMode.HighQualityBicubic
			g.CompositingQuality = CompositingQuality.HighQuality
			g.PixelOffsetMode = PixelOffsetMode.HighQuality
			g.SmoothingMode = SmoothingMode.AntiAlias
			g.Clear(colorForClear)
			Return g
		End Function

		''' <summary>
		''' Flags enum: Grow and Shrink combine into GrowAndShrink (value 3), and Stretch is checked
		''' first in FitImageSize, so it overrides the other bits.
		''' </summary>
		<Flags()>
		Public Enum ImageFitOptions As Integer
			Grow = 1
			Shrink = 2
			GrowAndShrink = Grow Or Shrink
			' Fills the bounds exactly, without keeping the proportions (002's ZoomImageNew).
			Stretch = 4
		End Enum

#Region "Crop to circle and increase the canvas size"

		<Obsolete("This method is obsolete. Please avoide to use it")>
		Public Shared Function ThumbImageCropToCircle(provider As Provider, ByVal sourceBitmap As Bitmap, tableId As Enums.TableId) As Bitmap
			' Static locals keep their values across all calls of this method.
			Static borderRadius As Double = Nothing
			Static factorOfFading As Integer = Nothing

			Try


				If sourceBitmap Is Nothing Then Return sourceBitmap
				If Not IsTableIdNeedCropToCircle(tableId) Then Return sourceBitmap

				''Image Size  that we are going to create
				Dim padding As Integer = 2
				' The canvas is the shorter side plus two pixels of padding on each side; a 100x80
				' source gives an 84x84 bitmap with the circle drawn at (2,2), sized 80.
				Dim originalSize As Integer = Math.Min(sourceBitmap.Width, sourceBitmap.Height)
				Dim newSize As Integer = originalSize + (2 * padding)
				Dim newBitmap As New Bitmap(newSize, newSize, sourceBitmap.PixelFormat)


				Using g2 As Graphics = Graphics.FromImage(newBitmap)
					Using sb As New SolidBrush(System.Drawing.Color.Empty)
						' Color.Empty has zero alpha, so the area outside the circle stays
						' transparent when the pixel format has an alpha channel.
						g2.FillRectangle(sb, 0, 0, newSize, newSize)
					End Using

					'' this is the area of the circle we want to draw
					Dim ellipse As New Drawing2D.GraphicsPath()
					ellipse.AddEllipse(padding, padding, originalSize, originalSize)

					''tell the g2 that it SHOULD draw it;s stuff ONLY inside the given ellipse
					g2.SetClip(ellipse)

					' The whole source is scaled into the square, so a non-square source is
					' squeezed rather than cropped. Returning inside Using still disposes g2.
					g2.DrawImage(sourceBitmap, padding, padding, originalSize, originalSize)
					Return newBitmap
				End Using


			Catch ex As Exception
				Dim Function_name As String = "13500814"
				Log.LogException.MultipleLog(provider, Function_name, ex.ToString, ExceptionType.Client, True, 3)

				Return sourceBitmap
			End Try
		End Function

		''' <summary>
		''' Crops to a circle and then adds transparent padding around it. Any exception is logged
		''' and Nothing is returned instead of the source.
		''' </summary>
		Public Shared Function ImageCropToCircleAndIncreaseSize(provider As Provider, sourceBitmap As System.Drawing.Bitmap, tableId As Enums.TableId, padding As Integer) As System.Drawing.Bitmap
			Try

				If sourceBitmap Is Nothing Then Return sourceBitmap
				If Not IsTableIdNeedCropToCircle(tableId) Then Return sourceBitmap

				' A Nothing crop result falls back to the untouched source, and the padding step
				' is skipped.
				Dim croppedBitmap As System.Drawing.Bitmap = ImageCropToCircleByAntiAlias(provider, sourceBitmap, tableId)
				If croppedBitmap Is Nothing Then

					Return sourceBitmap
				End If

				croppedBitmap = ImageIncreaseCanvasSize(provider, croppedBitmap, padding)
				Return croppedBitmap

			Catch ex As Exception
				Dim Function_name As String = "13500815"
				Log.LogException.MultipleLog(provider, Function_name, ex.ToString, ExceptionType.Client, True, 3)
			End Try

			Return Nothing
		End Function

		''' <summary>
		''' Returns the source unchanged for Nothing input, for table ids that need no circle, and
		''' when the transform history reports it as already cropped. Otherwise a non-square source
		''' is first centre-cropped to a square.
		''' </summary>
		Public Shared Function ImageCropToCircleByAntiAlias(provider As Provider, sourceBitmap As System.Drawing.Bitmap, tableId As Enums.TableId) As System.Drawing.Bitmap
			Try
				If sourceBitmap Is Nothing Then Return sourceBitmap
				If Not IsTableIdNeedCropToCircle(tableId) Then Return sourceBitmap
				If Model.ImageTransformHistory.IsAlreadyCroppedToCircle(provider, sourceBitmap) Then Return sourceBitmap
				' Keeps the caller's bitmap so that only an intermediate square made here gets
				' disposed at the end.
				Dim inputBitmap As System.Drawing.Bitmap = sourceBitmap

				If sourceBitmap.Width <> sourceBitmap.Height Then
					'The purpose of this function is to make the canvas size of the input file into a square.
					sourceBitmap = CropRectangleToSquare(provider, sourceBitmap)
				End If


				Dim originalSize As Integer = Math.Min(sourceBitmap.Width, sourceBitmap.Height)
				' The canvas grows by one pixel and the ellipse is inset by one pixel from the
				' top-left corner. Example: a 48x48 source gives a 49x49 bitmap and an ellipse of
				' 48-2=46 at (1,1).
				Dim padding As Integer = 1
				'ImageSize  that we are going to create
				Dim newSize As Integer = originalSize + padding
				Dim newBitmap As New Bitmap(newSize, newSize, sourceBitmap.PixelFormat)


				Dim originalEllipseSize As Integer = CInt(System.Math.Floor(originalSize - (2 * padding)))

				' Small images lose less of their edge: a 16x16 source gets an ellipse of 16-1=15
				' instead of 14.
				If originalSize < 24 Then
					originalEllipseSize = CInt(System.Math.Ceiling(originalSize - (1 * padding)))
				End If

				'This part is used for get anti-aliasing effect css:border-radius
				Using g2 As Graphics = CreateHighQualityGraphics(newBitmap, Drawing.Color.Transparent)
					Using myPath As New GraphicsPath
						g2.Clear(System.Drawing.Color.Transparent)
						g2.SmoothingMode = SmoothingMode.AntiAlias ' else  no antialisng effect and CW2544 image line on bottom

						' The texture brush is anchored at the canvas origin and not at the
						' ellipse, so the circle shows the source pixels at the same coordinates.
						' Filling a path with a brush, instead of clipping, gives the anti-aliased
						' edge.
						Using tBrush As Brush = New TextureBrush(sourceBitmap)        'set the background image
							myPath.AddEllipse(padding, padding, originalEllipseSize, originalEllipseSize)
							g2.FillPath(tBrush, myPath)
						End Using
					End Using
				End Using

				' Copies the source's tag to the result and records the circle crop. This must
				' come before the dispose on the next line, which frees the intermediate square
				' and never the caller's bitmap.
				ImageTransformHistory.BitmapCopyTagAndAddNewAction(provider, sourceBitmap, newBitmap, TransformAction.ActionType.ImageCropToCircleByAntiAlias)
				If sourceBitmap IsNot inputBitmap Then sourceBitmap.Dispose()
				Return newBitmap
			Catch ex As Exception
				Dim Function_name As String = "13500816"
				Log.LogException.MultipleLog(provider, Function_name, ex.ToString, ExceptionType.Client, True, 3)
				Return sourceBitmap
			End Try
		End Function

		''' <summary>
		''' Centre-crops a non-square bitmap to a square of its shorter side on a transparent
		''' canvas; a square or Nothing input comes back as the same instance.
		''' </summary>
		Public Shared Function CropRectangleToSquare(provider As Provider, sourceBitmap As System.Drawing.Bitmap) As System.Drawing.Bitmap
			Try
				If sourceBitmap Is Nothing Then Return sourceBitmap
				If sourceBitmap.Width = sourceBitmap.Height Then Return sourceBitmap

				'BitmapImage is a Rectangle (width <> height) 
				'Find square  that we are going to create
				Dim originalSize As Integer = Math.Min(sourceBitmap.Width, sourceBitmap.Height)
				Dim newBitmap As New Bitmap(originalSize, originalSize)

				Dim padding_top_or_left As Integer = 0
				Dim padding_down_or_right As Integer = 0

				' Only the longer axis gets an offset. Example: 300x200 gives (300-200)\2=50 as
				' the x offset, so the source region is (50,0,200,200); a 200x300 source gets y=50
				' instead.
				If sourceBitmap.Width > sourceBitmap.Height Then
					''more wide
					padding_top_or_left = CInt(Math.Floor((sourceBitmap.Width - originalSize) \ 2))
				Else
					'more long
					padding_down_or_right = CInt(Math.Floor((sourceBitmap.Height - originalSize) \ 2))
				End If

				Dim rectg As Rectangle = New Rectangle(padding_top_or_left, padding_down_or_right, originalSize, originalSize)

				Using g2 As Graphics = CreateHighQualityGraphics(newBitmap, Drawing.Color.Transparent)
					g2.DrawImage(sourceBitmap, 0, 0, rectg, GraphicsUnit.Pixel)
				End Using

				Return newBitmap
			Catch ex As Exception
				Dim Function_name As String = "13500821"
				Log.LogException.MultipleLog(provider, Function_name, ex.ToString, ExceptionType.Client, True, 3)
				Return sourceBitmap
			End Try
		End Function

		''' <summary>
		''' Adds a transparent border of padding pixels on every side; padding outside 1 to 20
		''' returns the source unchanged. Example: 49x49 with padding 4 gives 57x57 with the image
		''' drawn at (4,4).
		''' </summary>
		Private Shared Function ImageIncreaseCanvasSize(provider As Provider, ByVal sourceBitmap As System.Drawing.Bitmap, ByVal padding As Integer) As System.Drawing.Bitmap
			Try
				If sourceBitmap Is Nothing Then Return sourceBitmap
				If padding <= 0 Or padding > 20 Then Return sourceBitmap

				Dim originalSize As Integer = Math.Min(sourceBitmap.Width, sourceBitmap.Height)
				Dim originalBound As Rectangle = New Rectangle(padding, padding, originalSize, originalSize)

				Dim newSize As Integer = originalSize + (2 * padding)
				Dim newBound As Rectangle = New Rectangle(0, 0, newSize, newSize)

				Dim newBitmap As Bitmap = New Bitmap(newSize, newSize, sourceBitmap.PixelFormat)

				Using g As Graphics = Graphics.FromImage(newBitmap)
					g.SmoothingMode = SmoothingMode.AntiAlias
					g.Clear(System.Drawing.Color.Transparent)
					' The whole source is scaled into a square of its shorter side, so a
					' non-square input is squeezed, not cropped.
					g.DrawImage(sourceBitmap, originalBound)
				End Using

				Return newBitmap
			Catch ex As Exception
				Dim Function_name As String = "13500817"
				Log.LogException.MultipleLog(provider, Function_name, ex.ToString, ExceptionType.Client, True, 3)
				Return sourceBitmap
			End Try
		End Function


#End Region

#Region "ToolTip Body Image"

		''' <summary>
		''' This tool checks the image dimension and returns true
		''' only if the image is 48 pixels in both width and height.
		''' Otherwise, the function returns false.
		''' </summary>
		''' <param name="provider"></param>
		''' <param name="image"></param>
		''' <returns></returns>
		Public Shared Function IsImagesSizeFitForToolTipBodyImage(provider As Provider, image As Bitmap) As Boolean
			Try
				If image Is Nothing Then Return False

				' Both sides must equal exactly 48; 48x47 or 49x49 fails and goes through
				' FitImage.
				If image.Height = Imaging.WIDTH_AND_HEIGHT_TOOLTIP_IMAGE And image.Width = Imaging.WIDTH_AND_HEIGHT_TOOLTIP_IMAGE Then Return True

				Return False
			Catch ex As Exception
				Dim function_name As String = "13500818"
				Log.LogException.MultipleLog(provider, function_name, ex.ToString, ExceptionType.Client, True, 3)
			End Try

			Return False
		End Function

		''' <summary>
		''' A 48x48 image is kept as the same instance; anything else is fitted into 48x48 on a
		''' transparent background by the given options. With Grow only and a larger image,
		''' FitImageSize keeps the original size, so the result can exceed 48.
		''' </summary>
		Public Shared Function FitImageForToolTipBodyImage(provider As Provider, ByVal image As Bitmap, options As ImageFitOptions, tableId As Enums.TableId) As Bitmap
			Try
				If image Is Nothing Then Return image

				Dim fittedImage As Bitmap = Nothing

				If IsImagesSizeFitForToolTipBodyImage(provider, image) Then
					fittedImage = image
				Else
					fittedImage = FitImage(provider, image, New Size(Imaging.WIDTH_AND_HEIGHT_TOOLTIP_IMAGE, Imaging.WIDTH_AND_HEIGHT_TOOLTIP_IMAGE), options, Drawing.Color.Transparent)
				End If

				' The circle crop adds one pixel, so a 48x48 image for a circle table comes back
				' 49x49.
				If IsTableIdNeedCropToCircle(tableId) Then
					fittedImage = ImageCropToCircleByAntiAlias(provider, fittedImage, tableId)
				End If

				Return fittedImage
			Catch ex As Exception
				Dim function_name As String = "13500819"
				Log.LogException.MultipleLog(provider, function_name, ex.ToString, ExceptionType.Client, True, 3)
			End Try

			Return image
		End Function

		''' <summary>
		''' Only these four table ids get a circle mask; every other id leaves images rectangular in
		''' the crop methods above.
		''' </summary>
		Private Shared Function IsTableIdNeedCropToCircle(tableId As Enums.TableId) As Boolean
			If tableId = Enums.TableId.E_User_23 Or
			 tableId = Enums.TableId.E_Client_21 Or
			 tableId = Enums.TableId.E_Group_22 Or
			 tableId = Enums.TableId.E_Bourse_15 Then

				Return True
			Else
				Return False
			End If
		End Function

		Public Shared Function FitUserImageByBounds(provider As Provider, userId As Integer, minSizeOfBound As Integer, defaultBitmap As Bitmap) As Bitmap
			Try
				' Bounds under 16 pixels give Nothing, even when a default bitmap is supplied;
				' GetUserPhoto then falls back to the default.
				If minSizeOfBound < 16 Then Return Nothing

				Dim debug_is_enable As Boolean = False
				Dim debug_is_defined_record_id As Integer = 0

				Dim bitmapImage As System.Drawing.Bitmap = Nothing
				' User ids of zero or less skip the thumbnail lookup and go straight to the
				' default bitmap.
				If userId > 0 Then
					bitmapImage = LinkedPicture.GetThumbImage(provider, Enums.TableId.E_User_23, userId)
				End If
				If bitmapImage IsNot Nothing And debug_is_enable = True And userId = debug_is_defined_record_id Then DebugSaveImageToFile(provider, bitmapImage, Enums.TableId.E_User_23, userId, "AfterGetThumbImage")

				'at the last if user image has not thumb image we get image from orginal pucture and produce tumb then Crop to circle from thumb image
				Dim isBitmapImageAlreadyCroppedToCircle As Boolean = False
				' A fetched thumbnail is treated as already circle-cropped, so only the default
				' bitmap gets the circle crop below.
				If bitmapImage IsNot Nothing Then
					isBitmapImageAlreadyCroppedToCircle = True
				ElseIf defaultBitmap IsNot Nothing Then
					bitmapImage = defaultBitmap
					If debug_is_enable = True And userId = debug_is_defined_record_id Then DebugSaveImageToFile(provider, bitmapImage, Enums.TableId.E_User_23, userId, "defaultBitmap")
				Else
					Return Nothing 'no need to fit
				End If

				If bitmapImage IsNot Nothing Then
					If Not isBitmapImageAlreadyCroppedToCircle Then
						bitmapImage = ImageCropToCircleByAntiAlias(provider, bitmapImage, Enums.TableId.E_User_23)
						If debug_is_enable = True And userId = debug_is_defined_record_id Then DebugSaveImageToFile(provider, bitmapImage, Enums.TableId.E_User_23, userId, "AfterImageCropToCircleByAntiAlias")
					End If

					' Rescales only when the longer side is off by more than 5 percent. Example: a
					' 49x49 image gives a tolerance of CInt(2.45)=2; a bound of 48 differs by 1
					' and is kept, while a bound of 32 differs by 17 and is fitted to 32x32.
					Dim wGreater As Integer = Math.Max(bitmapImage.Width, bitmapImage.Height)
					Dim tolerate As Integer = CInt(wGreater / 20) '5 %
					If Math.Abs(wGreater - minSizeOfBound) > tolerate Then

						Dim newSizeBasedOnMailBox As New Size(minSizeOfBound, minSizeOfBound)
						bitmapImage = FitImage(provider, bitmapImage, newSizeBasedOnMailBox, Imaging.ImageFitOptions.GrowAndShrink, Drawing.Color.Transparent)

						If debug_is_enable = True And userId = debug_is_defined_record_id Then DebugSaveImageToFile(provider, bitmapImage, Enums.TableId.E_User_23, userId, "AfterFitImage")
					End If
				End If
				' Falls back to the default if a step above produced Nothing.
				If bitmapImage Is Nothing And defaultBitmap IsNot Nothing Then bitmapImage = defaultBitmap
				If debug_is_enable = True And userId = debug_is_defined_record_id Then DebugSaveImageToFile(provider, bitmapImage, Enums.TableId.E_User_23, userId, "FitUserImageByBounds")
				Return bitmapImage

			Catch ex As Exception
				Dim function_name As String = "13500820"
				Log.LogException.MultipleLog(provider, function_name, ex.ToString, ExceptionType.Client, True, 3)
			End Try

			Return Nothing
		End Function

		''' <summary>
		''' GetImageSize check the ImageResolution in the input and according to the input,
		''' caclulates the size for that image resolution and return it as a Size.
		''' </summary>
		''' <param name="imageResolution"></param>
		''' <returns></returns>
		Public Shared Function GetImageSize(imageResolution As Enums.ImageResolution) As Size
			' Maps each supported resolution to a square pixel size: 16, 24, 32 or 48. Any other
			' value returns 0x0, so callers must treat zero as unsupported.
			Dim Size As New Size
			Select Case imageResolution
				Case Enums.ImageResolution.dpi_48_48
					Size = New Size(16, 16)
				Case Enums.ImageResolution.dpi_64_64
					Size = New Size(24, 24)
				Case Enums.ImageResolution.dpi_96_96
					Size = New Size(32, 32)
				Case Enums.ImageResolution.dpi_120_120
					Size = New Size(Imaging.WIDTH_AND_HEIGHT_TOOLTIP_IMAGE, Imaging.WIDTH_AND_HEIGHT_TOOLTIP_IMAGE)
				Case Else
					Size = New Size(0, 0)
			End Select
			Return Size
		End Function

#End Region

#Region "Shared Image Functions"

		''' <summary>
		''' Any non-Nothing result from FitUserImageByBounds is returned as it is. Otherwise the
		''' default bitmap is circle-cropped without any bounds fitting; this happens, for example,
		''' when minSizeOfBound is under 16.
		''' </summary>
		Public Shared Function GetUserPhoto(provider As Provider, userID As Integer, minSizeOfBound As Integer, defaultBitmap As Bitmap) As Bitmap
			Try
				Dim bitmapImage As Bitmap = Nothing
				bitmapImage = FitUserImageByBounds(provider, userID, minSizeOfBound, defaultBitmap)
				Dim isUser23ImageChacheAlreadyExcuted As Boolean = False
				If bitmapImage IsNot Nothing Then
					isUser23ImageChacheAlreadyExcuted = True
				End If

				If bitmapImage Is Nothing Then
					bitmapImage = defaultBitmap
				End If

				If bitmapImage IsNot Nothing And isUser23ImageChacheAlreadyExcuted = False Then
					bitmapImage = ImageCropToCircleByAntiAlias(provider, bitmapImage, Enums.TableId.E_User_23)
				End If
				If bitmapImage Is Nothing Then
					bitmapImage = defaultBitmap
				End If

				Return bitmapImage
			Catch ex As Exception

				Dim Function_name As String = "13500822"
				Log.LogException.MultipleLog(provider, Function_name, ex.ToString, ExceptionType.Client, True, 3)

			End Try
			' An exception returns the default bitmap unprocessed, not cropped to a circle.
			Return defaultBitmap
		End Function
#End Region

#Region "Save Image To File"

		''' <summary>
		''' Builds a name from the table id as an integer, the record id, the bitmap's WxH and the
		''' optional part name, then hands a timestamp suffix to the private overload. The resulting
		''' name has the form table_record_WxH_part_MMdd_HHmmss.png.
		''' </summary>
		Public Shared Function DebugSaveImageToFile(provider As Provider, bitmp As Bitmap, tableId As Enums.TableId, recordId As Integer, partOfName As String) As String
			Try
				If bitmp Is Nothing Then Return String.Empty

				Dim dateTimeValue As String = "_" + System.DateTime.Now.ToString("MMdd_HHmmss")
				Dim fileName As String = String.Format("{0}_{1}_", CInt(tableId).ToString, recordId.ToString)
				Dim postfix As String = String.Empty


				postfix = bitmp.Width.ToString + "x" + bitmp.Height.ToString

				If Not String.IsNullOrEmpty(partOfName) Then
					postfix = postfix + "_" + partOfName
				End If
				Dim tempFolder As String = "C:\Temp\"
				Return DebugSaveImageToFile(provider, bitmp, dateTimeValue, tempFolder, ".png", fileName + postfix)
			Catch ex As Exception
				Dim function_name As String = "13500811"
				Log.LogException.MultipleLog(provider, function_name, ex.ToString, ExceptionType.Client, True, 3)
			End Try
		End Function

		''' <summary>
		''' The fileName and prefix arguments are combined in a different order depending on whether
		''' a name was given. With no name, a time-based name gets its extension first and the
		''' prefix after. With a name, the prefix goes first and then the extension, or .png when
		''' none is given.
		''' </summary>
		Private Shared Function DebugSaveImageToFile(provider As Provider, bitmp As Bitmap, fileName As String, tempFolder As String, extension As String, prefix As String) As String
			Try
				If bitmp Is Nothing Then Return String.Empty
				Dim hasFileName As Boolean = False
				If String.IsNullOrEmpty(fileName) Then
					fileName = DateTime.Now.ToString("HH:mm:ss.f")
					fileName = FixFileName(fileName, True)
					If Not String.IsNullOrEmpty(extension) Then fileName = fileName + extension
				Else
					hasFileName = True
				End If
				If Not String.IsNullOrEmpty(prefix) Then fileName = prefix + fileName
				If hasFileName Then
					If Not String.IsNullOrEmpty(extension) Then
						fileName = fileName + extension
					Else
						fileName = fileName + ".png"
					End If
				End If

				fileName = FixFileName(fileName, True)

				' A failed save is logged under its own code and returns an empty string, separate
				' from failures while building the name.
				Try
					Dim fullImagePath As String = IO.Path.Combine(tempFolder, fileName)
					bitmp.Save(fullImagePath)
					Return fullImagePath
				Catch ex As Exception
					Dim function_name As String = "13500812"
					Log.LogException.MultipleLog(provider, function_name, ex.ToString, ExceptionType.Client, True, 3)
					Return String.Empty
				End Try

			Catch ex As Exception
				Dim function_name As String = "13500813"
				Log.LogException.MultipleLog(provider, function_name, ex.ToString, ExceptionType.Client, True, 3)
			End Try
			Return String.Empty
		End Function
#End Region
		''' <summary>
		''' Runs the circle crop on a bitmap and saves the result, then saves a padded copy when
		''' padding is positive. It returns the path of the last file written, or an empty string if
		''' the crop gives Nothing or an exception is logged.
		''' </summary>
		Public Shared Function Debug_CropImageFromFileAndSaveIt(provider As Provider, bitmp As Bitmap, padding As Integer) As String
			Try
				If bitmp Is Nothing Then Return String.Empty

				Dim NewBitmap As Bitmap = ImageCropToCircleByAntiAlias(provider, bitmp, Enums.TableId.E_User_23)
				If NewBitmap Is Nothing Then Return String.Empty

				Dim fullPath As String = DebugSaveImageToFile(provider, NewBitmap, Enums.TableId.E_User_23, DEBUG_FAKE_RECORDID, "AfterCropToCircle")

				Dim NewBitmap2 As Bitmap = Nothing
				If padding > 0 Then
					' Padding above 20 returns the same bitmap from ImageIncreaseCanvasSize, so
					' the second save writes the unpadded image again.
					NewBitmap2 = ImageIncreaseCanvasSize(provider, NewBitmap, padding)
					If NewBitmap2 IsNot Nothing Then
						fullPath = DebugSaveImageToFile(provider, NewBitmap2, Enums.TableId.E_User_23, DEBUG_FAKE_RECORDID, "AfterIncreasePadding")
					End If
				Else
					NewBitmap2 = NewBitmap
				End If

				Dim increaseSize As Integer = 0

				If increaseSize > 16 Then
					If NewBitmap2 IsNot Nothing Then
						NewBitmap2 = FitImage(provider, NewBitmap2, New Size(increaseSize, increaseSize), Imaging.ImageFitOptions.GrowAndShrink, System.Drawing.Color.Transparent)
						If NewBitmap2 IsNot Nothing Then
							fullPath = DebugSaveImageToFile(provider, NewBitmap2, Enums.TableId.E_User_23, DEBUG_FAKE_RECORDID, "AfterIncrease")
						End If
					End If
				End If

				Return fullPath

			Catch ex As Exception
				Dim function_name As String = "13500814"
				Log.LogException.MultipleLog(provider, function_name, ex.ToString, ExceptionType.Client, True, 3)
			End Try
			Return String.Empty
		End Function

	End Class


End Namespace
