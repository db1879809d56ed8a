Namespace Model.Providers.Database
Partial Public Class OrganizationHierachy
  Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy

End Class
End Namespace
