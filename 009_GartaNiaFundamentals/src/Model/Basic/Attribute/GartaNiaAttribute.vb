Namespace Model.Basic.Attribute

  Public Class AnalizedAttribute
    Inherits System.Attribute

  End Class


  Public Class GartaNiaAttribute
    Inherits System.Attribute

  End Class


  ''' <summary>
  ''' Derives from GartaNiaAttribute, not AnalizedAttribute, so checks for AnalizedAttribute never
  ''' match it.
  ''' </summary>
  Public Class NonAnalizedAttribute
    Inherits GartaNia.Fundamentals.Model.Basic.Attribute.GartaNiaAttribute

  End Class

End Namespace
