' Role subtype whose RoleType is CustomSendToAccess. Create builds one after a provider null
' check, and LoadAll asks the provider's Role store for all such roles.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission
Public NotInheritable Class CustomSendToRole
  Inherits Role

#Region "Private declarations"
#End Region

#Region "Constructors"
  Friend Sub New(ByVal provider As Provider)
    MyBase.New(provider)
  End Sub
#End Region

#Region "Public factory routines"
  Public Shared Function Create(ByVal provider As Provider) As CustomSendToRole
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return New CustomSendToRole(provider)
  End Function
  ''' <summary>
  ''' Dereferences provider without a guard, so Nothing yields a NullReferenceException rather than
  ''' Create's ArgumentNullException.
  ''' </summary>
  Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of CustomSendToRole)
    Return provider.Role.LoadAllCustomSendToRoles
  End Function
#End Region

  Public Overrides ReadOnly Property RoleType() As GartaNia.Fundamentals.Enums.RoleType
    Get
      Return RoleType.CustomSendToAccess
    End Get
  End Property

End Class
End Namespace
