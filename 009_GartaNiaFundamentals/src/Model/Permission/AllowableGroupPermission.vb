' Models an allowable permission held by a group on one table record and exposes the group facts a
' UI needs through IShowGroupPermissionOnUI. The object-based constructor copies GroupId and
' SynchronizeSource from the Group. The id-based constructor stores only the group id, leaving the
' Group object and SynchronizeSource at their defaults. IsLocal is set by neither constructor and
' changes only through its setter.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Permission
Public Class AllowableGroupPermission
  Inherits AllowablePermission
  Implements IShowGroupPermissionOnUI

#Region "Private declarations"
  Private _GroupId As Integer
  Private _Group As Group
  ''' <summary>
  ''' Holds the enum's zero value until IsLocal is assigned.
  ''' </summary>
  Private _IsLocal As [Group].GroupTypes
  Private _SynchronizeSource As SynchronizeSource

#End Region

#Region "Constructors"
  ''' <summary>
  ''' group must not be Nothing, because GroupId and SynchronizeSource are read from it during
  ''' construction.
  ''' </summary>
  Friend Sub New(ByVal provider As Provider, ByVal role As Role, ByVal tableId As TableId, ByVal recordId As Integer, ByVal group As Group)
    MyBase.New(provider, role, tableId, recordId)

    _Group = group
    _GroupId = group.GroupId
    _SynchronizeSource = group.SynchronizeSource

  End Sub


  ''' <summary>
  ''' Only the id is kept here. _Group stays Nothing and SynchronizeSource keeps its default until
  ''' it is set.
  ''' </summary>
  Friend Sub New(ByVal provider As Provider, ByVal roleId As Integer, ByVal tableId As TableId, ByVal recordId As Integer, ByVal groupId As Integer)
    MyBase.New(provider, roleId, tableId, recordId)

    _GroupId = groupId

  End Sub

#End Region

  ''' <summary>
  ''' This is always Group for this class, which separates these from user permissions in mixed
  ''' Permission lists.
  ''' </summary>
  Public Overrides ReadOnly Property PermissionType() As PermissionType
    Get
      Return Enums.PermissionType.Group
    End Get
  End Property

#Region "Public properties"
#Region "GroupId"
  ''' <summary>
  ''' The setter is Friend, and updating it leaves any stored Group object unchanged, so the two can
  ''' diverge.
  ''' </summary>
  Public Property GroupId() As Integer
    Get
      Return _GroupId
    End Get
    Friend Set(ByVal value As Integer)
      _GroupId = value
    End Set
  End Property
#End Region

#Region "Group"
  Public Property Group() As [Group]
    Get
      If _Group Is Nothing Then
        Throw New NotImplementedException()
      End If
      Return _Group
    End Get
    Friend Set(ByVal value As [Group])
      _Group = value
    End Set
  End Property
#End Region

#Region "IsLocal"
  Public Property IsLocal() As GartaNia.Fundamentals.Model.Users.Group.GroupTypes Implements IShowGroupPermissionOnUI.IsLocal
    Get
      Return _IsLocal
    End Get
    Set(ByVal value As GartaNia.Fundamentals.Model.Users.Group.GroupTypes)
      _IsLocal = value
    End Set
  End Property
#End Region

#Region "SynchronizeSource"
  Public Property SynchronizeSource() As SynchronizeSource Implements IShowGroupPermissionOnUI.SynchronizeSource
    Get
      Return _SynchronizeSource
    End Get
    Set(ByVal value As SynchronizeSource)
      _SynchronizeSource = value
    End Set
  End Property
#End Region

#End Region

#Region "Public factory routines"
  ''' <summary>
  ''' Only provider is checked. The role and group go unchecked to the constructor, which
  ''' dereferences group.
  ''' </summary>
  Public Shared Function Create(ByVal provider As Provider, ByVal role As Role, ByVal tableId As TableId, ByVal recordId As Integer, ByVal group As [Group]) As AllowableGroupPermission
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return New AllowableGroupPermission(provider, role, tableId, recordId, group)
  End Function

  ''' <summary>
  ''' Id-based counterpart with the same provider guard.
  ''' </summary>
  Public Shared Function Create(ByVal provider As Provider, ByVal roleId As Integer, ByVal tableId As TableId, ByVal recordId As Integer, ByVal groupId As Integer) As AllowableGroupPermission
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return New AllowableGroupPermission(provider, roleId, tableId, recordId, groupId)
  End Function
#End Region

End Class
End Namespace
