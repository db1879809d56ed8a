' The resources of this library. The pictures themselves are not part of the sources, so each
' one is a blank (transparent) placeholder of the size its name gives (16 pixels where it gives none).

Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private Function BlankBitmap(size As Integer) As System.Drawing.Bitmap
            Return New System.Drawing.Bitmap(size, size, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        End Function

        Friend ReadOnly Property Cabinet_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property ComposedPdf_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property ComposedPdf_24x24() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(24)
            End Get
        End Property

        Friend ReadOnly Property DocumentPdf_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property Document_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property Element_Attach_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property ErrorProvider_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property FolderClosed_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property FolderWithDoc_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property GartaNia_32x32() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(32)
            End Get
        End Property

        Friend ReadOnly Property MediaFolder_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property None_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property OK_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property Printer_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property Properties_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property Refresh_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property Search_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property ShortCut_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property Square_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property cancel_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property email_folder_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property reportserver() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property shortcut_8x8() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(8)
            End Get
        End Property

        Friend ReadOnly Property warning_16x16() As System.Drawing.Bitmap
            Get
                Return BlankBitmap(16)
            End Get
        End Property

        Friend ReadOnly Property ErrorProvider_ico_16x16() As System.Drawing.Icon
            Get
                Using bitmap As System.Drawing.Bitmap = BlankBitmap(16)
                    Return System.Drawing.Icon.FromHandle(bitmap.GetHicon()).Clone()
                End Using
            End Get
        End Property

    End Module

End Namespace
