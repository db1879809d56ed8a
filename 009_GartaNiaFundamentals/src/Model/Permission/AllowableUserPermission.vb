' Models an allowable permission held by one user on one table record and exposes user fields for
' display through IShowUserPermissionOnUI. The object-based constructor copies the user's id. The
' id-based constructor stores only the id and leaves the User object unset. The four display
' properties start at their documented defaults and change only by explicit assignment, and
' PermissionType is fixed to User.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Permission
Public Class AllowableUserPermission
  Inherits AllowablePermission
  Implements IShowUserPermissionOnUI


#Region "Private declarations"
  Private _UserId As Integer
  Private _User As User
  ''' <summary>
  ''' These defaults (GartaNia, not hidden, not synchronized, Internal) hold until set afterwards.
  ''' Neither constructor changes them.
  ''' </summary>
  Private _UserType As UserType = Enums.UserType.GartaNia
  Private _IsUserHidden As Boolean = False
  Private _IsSynchronizedUser As Boolean = False
  Private _AccessRelation As UserAccessRelation = Enums.UserAccessRelation.Internal

#End Region

#Region "Constructors"
  ''' <summary>
  ''' user must not be Nothing, because UserId is read from it right after the base has stored the
  ''' role, table and record.
  ''' </summary>
  Friend Sub New(ByVal provider As Provider, ByVal role As Role, ByVal tableId As TableId, ByVal recordId As Integer, ByVal user As User)
    MyBase.New(provider, role, tableId, recordId)
    _User = user
    _UserId = user.UserId
  End Sub

  ''' <summary>
  ''' _User stays Nothing on this path; only the role id, table, record and user id are stored.
  ''' </summary>
  Friend Sub New(ByVal provider As Provider, ByVal roleId As Integer, ByVal tableId As TableId, ByVal recordId As Integer, ByVal userId As Integer)
    MyBase.New(provider, roleId, tableId, recordId)
    _UserId = userId
  End Sub

#End Region

  ''' <summary>
  ''' Overrides the base so that user permissions report User and can be told apart from group
  ''' permissions in mixed Permission lists.
  ''' </summary>
  Public Overrides ReadOnly Property PermissionType() As PermissionType
    Get
      Return Enums.PermissionType.User
    End Get
  End Property

#Region "Public properties"
#Region "UserId"
  ''' <summary>
  ''' The setter is Friend, and changing it does not replace the User object, so the two can
  ''' diverge.
  ''' </summary>
  Public Property UserId() As Integer
    Get
      Return _UserId
    End Get
    Friend Set(ByVal value As Integer)
      _UserId = value
    End Set
  End Property
#End Region

#Region "User"
  Public Property User() As User
    Get
      If _User Is Nothing Then
        Throw New NotImplementedException()
      End If
      Return _User
    End Get
    Friend Set(ByVal value As User)
      _User = value
    End Set
  End Property
#End Region

#Region "UserType"
  ''' <summary>
  ''' Starts as GartaNia and is set independently of the User object.
  ''' </summary>
  Public Property UserType() As UserType Implements IShowUserPermissionOnUI.UserType
    Get
      Return _UserType
    End Get
    Set(ByVal value As UserType)
      _UserType = value
    End Set
  End Property
#End Region

#Region "IsUserHidden"
  Public Property IsUserHidden() As Boolean Implements IShowUserPermissionOnUI.IsUserHidden
    Get
      Return _IsUserHidden
    End Get
    Set(ByVal value As Boolean)
      _IsUserHidden = value
    End Set
  End Property
#End Region

#Region "IsSynchronizedUser"
  Public Property IsSynchronizedUser() As Boolean Implements IShowUserPermissionOnUI.IsSynchronizedUser
    Get
      Return _IsSynchronizedUser
    End Get
    Set(ByVal value As Boolean)
      _IsSynchronizedUser = value
    End Set
  End Property
#End Region

#Region "AccessRelation"
  Public Property AccessRelation() As UserAccessRelation Implements IShowUserPermissionOnUI.AccessRelation
    Get
      Return _AccessRelation
    End Get
    Set(ByVal value As UserAccessRelation)
      _AccessRelation = value
    End Set
  End Property
#End Region

#End Region

#Region "Public factory routines"
  ''' <summary>
  ''' Only provider is checked. The role and user go unchecked to the constructor, which
  ''' dereferences user.
  ''' </summary>
  Public Shared Function Create(ByVal provider As Provider, ByVal role As Role, ByVal tableId As TableId, ByVal recordId As Integer, ByVal user As User) As AllowableUserPermission
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return New AllowableUserPermission(provider, role, tableId, recordId, user)
  End Function

  ''' <summary>
  ''' Id-based counterpart with the same provider check.
  ''' </summary>
  Public Shared Function Create(ByVal provider As Provider, ByVal roleId As Integer, ByVal tableId As TableId, ByVal recordId As Integer, ByVal userId As Integer) As AllowableUserPermission
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return New AllowableUserPermission(provider, roleId, tableId, recordId, userId)
  End Function
#End Region

End Class
End Namespace
