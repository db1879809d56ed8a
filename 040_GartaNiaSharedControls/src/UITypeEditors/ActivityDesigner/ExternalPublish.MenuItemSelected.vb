Namespace UITypeEditors.ActivityDesigner
    Partial Public Class ExternalPublish
        ''' <summary>
        ''' A picked menu item inserts its tag, like a picked tag name.
        ''' </summary>
        Public Sub MenuItemSelected(ByVal item As ComboItem) Implements IObjectWithMenu.MenuItemSelected
            MenuItemSelected(item.ToTagString())
        End Sub
    End Class
End Namespace
