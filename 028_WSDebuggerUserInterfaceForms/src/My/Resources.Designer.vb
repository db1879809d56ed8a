' My.Resources of the debug form. Its pictures are absent: blank placeholders stand in.
Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private _Copy_16x16 As Global.System.Drawing.Bitmap
        Private _clipboard_addNew_16x16 As Global.System.Drawing.Bitmap

        ''' <summary>
        ''' The picture of the copy menu items (a blank placeholder).
        ''' </summary>
        Friend ReadOnly Property Copy_16x16() As Global.System.Drawing.Bitmap
            Get
                If _Copy_16x16 Is Nothing Then
                    _Copy_16x16 = New Global.System.Drawing.Bitmap(16, 16)
                End If
                Return _Copy_16x16
            End Get
        End Property

        ''' <summary>
        ''' The picture of the button that copies the job enumeration (a blank placeholder).
        ''' </summary>
        Friend ReadOnly Property clipboard_addNew_16x16() As Global.System.Drawing.Bitmap
            Get
                If _clipboard_addNew_16x16 Is Nothing Then
                    _clipboard_addNew_16x16 = New Global.System.Drawing.Bitmap(16, 16)
                End If
                Return _clipboard_addNew_16x16
            End Get
        End Property

    End Module

End Namespace
