Namespace Global.GartaNia.Client
    ''' <summary>
    ''' The client's image bank. The pictures themselves are not part of the sources, so every image
    ''' is a blank (transparent) placeholder of the size its resolution names (16, 24, 32 or 48
    ''' pixels; "Small" and the rest 16, "Normal" 24).
    ''' </summary>
    Public NotInheritable Class Images
        Private Sub New()
        End Sub

        Public Shared Function GetBitmap(image As Fundamentals.Enums.Images, Optional resolution As Fundamentals.Enums.ImageResolution = Fundamentals.Enums.ImageResolution.r16x16) As System.Drawing.Bitmap
            Return New System.Drawing.Bitmap(PixelSize(resolution), PixelSize(resolution), System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        End Function

        ''' <summary>The image of a file with the given extension; see GetBitmap(image, resolution).</summary>
        Public Shared Function GetBitmap(image As Fundamentals.Enums.Images, extension As String, Optional resolution As Fundamentals.Enums.ImageResolution = Fundamentals.Enums.ImageResolution.r16x16) As System.Drawing.Bitmap
            Return GetBitmap(image, resolution)
        End Function

        Private Shared Function PixelSize(resolution As Fundamentals.Enums.ImageResolution) As Integer
            Dim name As String = resolution.ToString()
            For Each size As Integer In {48, 32, 24, 16}
                If name.Contains(size.ToString()) Then
                    Return size
                End If
            Next
            Return If(name = "Normal", 24, 16)
        End Function

        ''' <summary>The image as an icon of the size its resolution names (see GetBitmap).</summary>
        Public Shared Function GetBitIcon(image As Fundamentals.Enums.Images, Optional resolution As Fundamentals.Enums.ImageResolution = Fundamentals.Enums.ImageResolution.r16x16) As System.Drawing.Icon
            Using bitmap As System.Drawing.Bitmap = GetBitmap(image, resolution)
                Return CType(System.Drawing.Icon.FromHandle(bitmap.GetHicon()).Clone(), System.Drawing.Icon)
            End Using
        End Function
    End Class
End Namespace
