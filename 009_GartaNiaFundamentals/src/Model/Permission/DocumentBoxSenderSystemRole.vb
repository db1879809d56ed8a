' Role subtype that reports DocumentBoxSender as its RoleType. Create builds one after rejecting a
' Nothing provider, and LoadAll returns every such role from the provider's Role store. The class
' is not NotInheritable, so a subclass could override RoleType.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission
Public Class DocumentBoxSenderSystemRole
  Inherits Role

#Region "Private declarations"
#End Region

#Region "Constructors"
  Friend Sub New(ByVal provider As Provider)
    MyBase.New (provider)
  End Sub
#End Region

#Region "Public factory routines"
  Public Shared Function Create(ByVal provider As Provider) As DocumentBoxSenderSystemRole
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return New DocumentBoxSenderSystemRole(provider)
  End Function
#End Region

#Region "Public readonly properties"
  Public Overrides ReadOnly Property RoleType() As RoleType
    Get
      Return RoleType.DocumentBoxSender
    End Get
  End Property
#End Region

#Region "EntityLoad routines"
  ''' <summary>
  ''' There is no provider guard, so a Nothing provider throws a NullReferenceException.
  ''' </summary>
  Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of DocumentBoxSenderSystemRole)
    Return provider.Role.LoadAllDocumentBoxSenderSystemRoles()
  End Function
#End Region

End Class
End Namespace
