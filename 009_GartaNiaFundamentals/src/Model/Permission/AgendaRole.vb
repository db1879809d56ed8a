' Role subtype for Agenda roles. Create builds one, LoadAll fetches all of them from the
' provider's Role store, and LoadById narrows a generic role lookup down to this type.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission
Public NotInheritable Class AgendaRole
  Inherits Role

#Region "Private declarations"
#End Region

#Region "Constructors"
  Friend Sub New(ByVal provider As Provider)
    MyBase.New(provider)
  End Sub
#End Region

#Region "Public factory routines"
  Public Shared Function Create(ByVal provider As Provider) As AgendaRole
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return New AgendaRole(provider)
  End Function

  Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of AgendaRole)
    Return provider.Role.LoadAllAgendaRoles
  End Function

  ''' <summary>
  ''' Returns Nothing both when no role has that id and when the id belongs to a role of another
  ''' subtype, so callers cannot tell the two cases apart.
  ''' </summary>
  Public Overloads Shared Function LoadById(ByVal provider As Provider, ByVal id As Integer) As AgendaRole
    Dim loadedRole As Role = Role.LoadByRoleId(provider, id, False)
    If (Not loadedRole Is Nothing) AndAlso (TypeOf loadedRole Is AgendaRole) Then
      Return DirectCast(loadedRole, AgendaRole)
    Else
      Return Nothing
    End If
  End Function
#End Region

  Public Overrides ReadOnly Property RoleType() As RoleType
    Get
      Return RoleType.Agenda
    End Get
  End Property
End Class
End Namespace
