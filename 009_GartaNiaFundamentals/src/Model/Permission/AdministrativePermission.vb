' Abstract Permission subtype that adds no members of its own; its two Friend constructors only
' forward the provider together with either a Role object or a bare role id.
Namespace Model.Permission
Public MustInherit Class AdministrativePermission
  Inherits Permission

#Region "Private declarations"
#End Region

#Region "Constructors"
  Friend Sub New(ByVal provider As Provider, ByVal role As Role)
    MyBase.New(provider, role)
  End Sub

  Friend Sub New(ByVal provider As Provider, ByVal roleId As Integer)
    MyBase.New(provider, roleId)
  End Sub

#End Region

#Region "Public factory routines"
#End Region

End Class
End Namespace
