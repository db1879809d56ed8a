' Role subtype whose RoleType is always Administrative. Create rejects a Nothing provider before
' calling the Friend constructor, while LoadAll hands the whole lookup to the provider's Role
' store.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission
Public NotInheritable Class AdministrativeRole
  Inherits Role


#Region "Private declarations"
#End Region

#Region "Constructors"
  Friend Sub New(ByVal provider As Provider)
    MyBase.New(provider)
  End Sub
#End Region

  Public Overrides ReadOnly Property RoleType() As RoleType
    Get
      Return RoleType.Administrative
    End Get
  End Property

#Region "Public factory routines"
  Public Shared Function Create(ByVal provider As Provider) As AdministrativeRole
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return New AdministrativeRole(provider)
  End Function

  Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of AdministrativeRole)
    ' There is no provider guard here, so a Nothing provider fails with a NullReferenceException
    ' rather than Create's ArgumentNullException.
    Return provider.Role.LoadAllAdministrativeRoles
  End Function

#End Region

End Class
End Namespace
