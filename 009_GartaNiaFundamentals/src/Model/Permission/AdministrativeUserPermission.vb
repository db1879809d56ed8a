' Models an administrative permission granted to one user and exposes the user fields a UI list
' needs through IShowUserPermissionOnUI. Instances come from two Create overloads. One takes a
' User object and copies its id; the other takes only a role id and a user id and leaves the User
' object unset. UserType, IsUserHidden, IsSynchronizedUser and AccessRelation are plain settable
' values that neither path fills, so the caller must assign them after construction.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Permission
Public NotInheritable Class AdministrativeUserPermission
  Inherits AdministrativePermission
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
  Private _AccessRelation As UserAccessRelation = UserAccessRelation.Internal

#End Region

#Region "Constructors"
  ''' <summary>
  ''' user must not be Nothing, because its UserId is read at once. A Nothing user fails with a
  ''' NullReferenceException after the base has already stored the role.
  ''' </summary>
  Friend Sub New(ByVal provider As Provider, ByVal administrativeRole As AdministrativeRole, ByVal user As User)
    MyBase.New(provider, administrativeRole)

    _User = user
    _UserId = user.UserId
  End Sub

  ''' <summary>
  ''' On this id-only path _User stays Nothing, so only UserId is known afterwards.
  ''' </summary>
  Friend Sub New(ByVal provider As Provider, ByVal roleId As Integer, ByVal userId As Integer)
    MyBase.new(provider, roleId)

    _UserId = userId
  End Sub

#End Region

  ''' <summary>
  ''' This is fixed to User for every instance, which separates these from group permissions in
  ''' mixed Permission lists.
  ''' </summary>
  Public Overrides ReadOnly Property PermissionType() As Enums.PermissionType
    Get
      Return Enums.PermissionType.User
    End Get
  End Property

#Region "Public properties"
#Region "UserId"
  ''' <summary>
  ''' Only this assembly can set it, and doing so does not replace the User object, so the two can
  ''' disagree.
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
  Public Shared Function Create(ByVal provider As Provider, ByVal administrativeRole As AdministrativeRole, ByVal user As User) As AdministrativeUserPermission
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return New AdministrativeUserPermission(provider, administrativeRole, user)
  End Function


  ''' <summary>
  ''' This overload applies the same provider guard, for callers that hold only a role id and a user
  ''' id.
  ''' </summary>
  Public Shared Function Create(ByVal provider As Provider, ByVal roleId As Integer, ByVal userId As Integer) As AdministrativeUserPermission
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return New AdministrativeUserPermission(provider, roleId, userId)
  End Function
#End Region

End Class
End Namespace
