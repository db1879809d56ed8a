Namespace ClientServices
    ''' <summary>
    ''' Contains functions for context menus
    ''' </summary>
    Public Class ClientContextMenuHelper

    End Class
End Namespace
