' My.Resources of the client updater. The splash picture is absent: a blank placeholder stands in.
Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private _gartania_20131 As Global.System.Drawing.Bitmap

        ''' <summary>
        ''' The background picture of the update window (a blank white placeholder of the window's size).
        ''' </summary>
        Friend ReadOnly Property gartania_20131() As Global.System.Drawing.Bitmap
            Get
                If _gartania_20131 Is Nothing Then
                    _gartania_20131 = New Global.System.Drawing.Bitmap(625, 375)
                    Using g As Global.System.Drawing.Graphics = Global.System.Drawing.Graphics.FromImage(_gartania_20131)
                        g.Clear(Global.System.Drawing.Color.White)
                    End Using
                End If
                Return _gartania_20131
            End Get
        End Property

    End Module

End Namespace
