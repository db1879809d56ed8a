' My.Resources of the add-in. The pictures are absent from the first commit: blank placeholders stand in.
Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private _Copy_16x16 As Global.System.Drawing.Bitmap
        Private _Info_16x16 As Global.System.Drawing.Bitmap
        Private _gears_24x24 As Global.System.Drawing.Bitmap
        Private _Info_32x32 As Global.System.Drawing.Bitmap

        ''' <summary>
        ''' The copy button of the case number box in the e-mail information form (a blank placeholder).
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
        ''' The information picture of the e-mail information form (a blank placeholder).
        ''' </summary>
        Friend ReadOnly Property Info_16x16() As Global.System.Drawing.Bitmap
            Get
                If _Info_16x16 Is Nothing Then
                    _Info_16x16 = New Global.System.Drawing.Bitmap(16, 16)
                End If
                Return _Info_16x16
            End Get
        End Property

        ''' <summary>
        ''' The manage roles button of the signing panel (a blank placeholder).
        ''' </summary>
        Friend ReadOnly Property gears_24x24() As Global.System.Drawing.Bitmap
            Get
                If _gears_24x24 Is Nothing Then
                    _gears_24x24 = New Global.System.Drawing.Bitmap(24, 24)
                End If
                Return _gears_24x24
            End Get
        End Property

        ''' <summary>
        ''' The information picture of the signing panel (a blank placeholder).
        ''' </summary>
        Friend ReadOnly Property Info_32x32() As Global.System.Drawing.Bitmap
            Get
                If _Info_32x32 Is Nothing Then
                    _Info_32x32 = New Global.System.Drawing.Bitmap(32, 32)
                End If
                Return _Info_32x32
            End Get
        End Property

    End Module

End Namespace
