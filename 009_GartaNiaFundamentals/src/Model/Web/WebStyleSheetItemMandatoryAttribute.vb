' Declares an empty marker attribute; it has no members, so applying it conveys only that it is
' present.
Namespace Model.Web
  Public Class WebStyleSheetItemMandatoryAttribute
    Inherits Attribute
  End Class
End Namespace
