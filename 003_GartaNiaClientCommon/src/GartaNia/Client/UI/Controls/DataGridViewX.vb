' The client's data grid, as the e-mail import wizard places it: the DotNetBar grid under the
' client's controls namespace.

Namespace Global.GartaNia.Client.UI.Controls
    ''' <summary>The client's data grid (the DotNetBar grid with its enhanced selection).</summary>
    Public Class DataGridViewX
        Inherits DevComponents.DotNetBar.Controls.DataGridViewX
    End Class
End Namespace
