' Role subtype whose RoleType is DocumentType. Create builds one after rejecting a Nothing
' provider, and LoadAll fetches all such roles from the provider's Role store.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission
Public NotInheritable Class DocumentTypeRole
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
      Return RoleType.DocumentType
    End Get
  End Property

#Region "Public factory routines"
  Public Shared Function Create(ByVal provider As Provider) As DocumentTypeRole
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return New DocumentTypeRole(provider)
  End Function

  ''' <summary>
  ''' Unlike Create, this does not check provider, so Nothing throws a NullReferenceException.
  ''' </summary>
  Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of DocumentTypeRole)
    Return provider.Role.LoadAllDocumentTypeRoles
  End Function

#End Region

End Class
End Namespace
