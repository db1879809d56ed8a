Namespace My.Resources

    ''' <summary>
    ''' The report images. The original image files are not in the repository, so each property
    ''' returns a blank placeholder bitmap of the image's size.
    ''' </summary>
    Friend Module Resources

        Private Function Blank(ByVal size As Integer) As System.Drawing.Bitmap
            Return New System.Drawing.Bitmap(size, size)
        End Function

        Friend ReadOnly Property GartaNia_128x128() As System.Drawing.Bitmap
            Get
                Return Blank(128)
            End Get
        End Property

        Friend ReadOnly Property None_16x16() As System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property

        Friend ReadOnly Property Pencil_16x16() As System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property

        Friend ReadOnly Property key_16x16() As System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property

        Friend ReadOnly Property NotePrivate_16x16() As System.Drawing.Bitmap
            Get
                Return Blank(16)
            End Get
        End Property

    End Module

End Namespace
