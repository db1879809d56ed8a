' Abstract contract for user groups. It covers loading by id, id list, user, department or
' organisational unit; searching; membership checks; saving groups and their memberships; adding
' and removing users; deleting; and loading members' primary emails. Links between groups are
' written with InsertRelation and DeleteRelation, and Save also takes a parentId. Subclasses
' implement all of it, and the base supplies the constructor and XML parsing through
' Group.FromXml.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Users
  Public MustInherit Class Group
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Users.Group)

  Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
  Public MustOverride Function LoadById(ByVal groupId As Integer) As GartaNia.Fundamentals.Model.Users.Group
  Public MustOverride Function LoadAllUsersGroup() As GartaNia.Fundamentals.Model.Users.Group
    Public MustOverride Function LoadByIdList(ByVal groupIdList As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
    Public MustOverride Function LoadWithChildrenByIdList(ByVal groupIdList As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
  Public MustOverride Function LoadGroupsByUserId(ByVal userId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
  Public MustOverride Function LoadGroupsNeedsIndexing() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
  ''' <summary>
  ''' parentGroupId defaults to -1 when omitted, and SearchUsingSearchService shares that default.
  ''' </summary>
  Public MustOverride Function SearchLike(ByVal searchString As String, Optional ByVal parentGroupId As Integer = -1) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
  Public MustOverride Function SearchUsingSearchService(ByVal recordString As String, ByVal searchString As String, Optional ByVal parentGroupId As Integer = -1) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
  ''' <summary>
  ''' Checks one group id, while CheckUserIsGroupsMember takes several ids packed into one String
  ''' whose format the implementation defines.
  ''' </summary>
  Public MustOverride Function CheckUserIsMemberGoupOrSubGroup(ByVal userId As Integer, ByVal groupId As Integer) As Boolean
  Public MustOverride Function CheckUserIsGroupsMember(ByVal userId As Integer, ByVal groupIds As String) As Boolean
  ''' <summary>
  ''' callerSource defaults to CallerSource.General, and an optional default is filled in at the
  ''' call site. An implementation therefore cannot tell an omitted argument from an explicit
  ''' General.
  ''' </summary>
  Public MustOverride Function Save(ByVal group As GartaNia.Fundamentals.Model.Users.Group, ByVal parentId As Integer, Optional ByVal callerSource As CallerSource = CallerSource.General) As Integer

    Public MustOverride Function SaveBelongingToGroups(ByVal group As GartaNia.Fundamentals.Model.Users.Group) As Integer

    ''' <summary>
    ''' Returns a Boolean, whereas RemoveUser is a Sub, so only adding reports an outcome.
    ''' </summary>
    Public MustOverride Function AddUser(ByVal groupId As Integer, ByVal userId As Integer) As Boolean

    Public MustOverride Sub RemoveUser(ByVal groupId As Integer, ByVal userId As Integer)

  Public MustOverride Sub Delete(ByVal groupId As Integer)
  ''' <summary>
  ''' Returns a UseStatus rather than the Boolean that every other InUse in these providers returns,
  ''' so callers compare against its members.
  ''' </summary>
  Public MustOverride Function InUse(ByVal groupId As Integer) As UseStatus
  Public MustOverride Function CheckName(ByVal id As Integer, ByVal name As String) As Boolean

  Public MustOverride Function LoadLoadAllUsersPrimaryEmails(ByVal groupId As Integer) As GartaNiaObjectList(Of String)

  Public MustOverride Sub RemoveADGroup(ByVal groupId As Integer)

  ''' <summary>
  ''' Both relation members take the parent id first and the child id second.
  ''' </summary>
  Public MustOverride Sub InsertRelation(ByVal parentId As Integer, ByVal childId As Integer)
  Public MustOverride Sub DeleteRelation(ByVal parentId As Integer, ByVal childId As Integer)
    Public MustOverride Function LoadOrganizationalUnitsForCurrentUser() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
    Public MustOverride Function LoadGroupsByUserIdWithParents(ByVal userId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
    Public MustOverride Function LoadDepartmentGroupsByUserId(ByVal userId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
    Public MustOverride Function LoadAllDepartmentGroups() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
    Public MustOverride Function EntraIdLoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
  Public Sub New(ByVal provider As Provider)
    MyBase.New(provider)
  End Sub
  Public Overrides Function FromXml(ByVal currentElement As XmlElement) _
  As GartaNia.Fundamentals.Model.Users.Group
    Return GartaNia.Fundamentals.Model.Users.Group.FromXml(Provider, currentElement)
  End Function
  End Class
End Namespace
