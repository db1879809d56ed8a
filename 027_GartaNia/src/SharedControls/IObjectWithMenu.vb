' Declares two MenuItemSelected overloads, one taking a ComboItem, one a string.
Namespace SharedControls
Public Interface IObjectWithMenu
    Sub MenuItemSelected(ByVal item As ComboItem)
    Sub MenuItemSelected(ByVal item As String)
End Interface
End Namespace
