' My.Resources of the setup program. The logo picture is absent: a blank placeholder stands in.
Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private _GartaNia_48x48 As Global.System.Drawing.Bitmap

        ''' <summary>
        ''' The 48x48 logo in the header panel (a blank placeholder).
        ''' </summary>
        Friend ReadOnly Property GartaNia_48x48() As Global.System.Drawing.Bitmap
            Get
                If _GartaNia_48x48 Is Nothing Then
                    _GartaNia_48x48 = New Global.System.Drawing.Bitmap(48, 48)
                End If
                Return _GartaNia_48x48
            End Get
        End Property

    End Module

End Namespace
