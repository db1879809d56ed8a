' Abstract base for permissions that grant a role on one record, identified by a TableId and a
' record id, and that can be switched between allowed and disallowed. Subclasses add the holder, a
' user or a group. This class carries the grant's state flags, its inheritance details and its
' creation audit fields. Allow and Disallow pass the whole object to the provider's Permission
' store, and the shared loaders return Permission lists from the same store. CreatedByUser is
' looked up lazily from CreatedBy.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Permission
Public MustInherit Class AllowablePermission
  Inherits Permission
  Implements IShowAllowablePermissionOnUI
#Region "Private declarations"
  Private _RecordId As Integer
  Private _TableId As TableId
  Private _Explicit As Boolean
  Private _Allowed As Boolean
  Private _NestedFromGroup As Boolean
  Private _InheritedFromId As Integer
  Private _InheritedType As TableId
  Private _inheritedName As String
  Private _isInherited As Boolean
  Private _Name As String
  Private _RoleName As String

  Private _Created As Date
  Private _CreatedBy As Integer
  Private _CreatedByUser As UserInformation

  ''' <summary>
  ''' Published for callers that size the creator's name. The CreatedBy_Name setter below stores a
  ''' string of any length.
  ''' </summary>
  Public Const CreatedBy_NameMaxLength As Integer = 50
  Private _CreatedBy_Name As String

  Private _CreatedBy_DisplayName As String
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Both constructors set RecordId and TableId through the public properties. All other fields
  ''' keep their defaults (False, 0 or Nothing) until the loading code or the caller assigns them.
  ''' </summary>
  Friend Sub New(ByVal provider As Provider, ByVal Role As Role, ByVal tableId As TableId, ByVal recordId As Integer)
    MyBase.New(provider, Role)

    Me.RecordId = recordId
    Me.TableId = tableId
  End Sub


  Friend Sub New(ByVal provider As Provider, ByVal roleId As Integer, ByVal tableId As TableId, ByVal recordId As Integer)
    MyBase.New(provider, roleId)

    Me.RecordId = recordId
    Me.TableId = tableId
  End Sub

#End Region

#Region "Public factory routines"
  ''' <summary>
  ''' Throws ArgumentNullException on a Nothing provider. The items are typed as Permission, so
  ''' callers must check their type before using record-level members.
  ''' </summary>
  Public Shared Function LoadByNodeIdAndType(ByVal provider As Provider, ByVal nodeId As Integer, ByVal nodeType As NodeType) As GartaNiaObjectList(Of Permission)
    If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
    Return provider.Permission.LoadByNodeIdAndType(nodeId, nodeType)
  End Function

  ''' <summary>
  ''' Applies the same guard and returns the user's role grants from
  ''' provider.Permission.GetUserRoles as a Permission list.
  ''' </summary>
  Public Shared Function GetUserRoles(ByVal provider As Provider, ByVal userId As Integer) As GartaNiaObjectList(Of Permission)
    If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
    Return provider.Permission.GetUserRoles(userId)
  End Function
#End Region

#Region "Allow/Disallow"
  ''' <summary>
  ''' Acts only when Allowed is False; a permission that is already allowed sends nothing. This
  ''' method does not set Allowed itself, so whether the local flag changes depends on
  ''' provider.Permission.Allow.
  ''' </summary>
  Public Sub Allow()
    If Not _Allowed Then
      If (Me.Provider Is Nothing) Then Throw New ArgumentNullException("provider")
      Me.Provider.Permission.Allow(Me)
    End If
  End Sub

  ''' <summary>
  ''' Mirrors Allow: it calls the provider only when Allowed is True, so a disallowed permission is
  ''' left untouched.
  ''' </summary>
  Public Sub Disallow()
    If _Allowed Then
      If (Me.Provider Is Nothing) Then Throw New ArgumentNullException("provider")
      Me.Provider.Permission.Disallow(Me)
    End If
  End Sub
#End Region

#Region "Public properties"
#Region "RecordId"
  Public Property RecordId() As Integer
    Get
      Return _RecordId
    End Get
    Set(ByVal value As Integer)
      _RecordId = value
    End Set
  End Property
#End Region

#Region "TableId"
  Public Property TableId() As TableId
    Get
      Return _TableId
    End Get
    Set(ByVal value As TableId)
      _TableId = value
    End Set
  End Property
#End Region

#Region "Explicit"
  ''' <summary>
  ''' The name is bracketed because Explicit is a Visual Basic keyword. Its setter is Friend, so
  ''' only this assembly can mark a grant as explicit.
  ''' </summary>
  Public Property [Explicit]() As Boolean
    Get
      Return _Explicit
    End Get
    Friend Set(ByVal value As Boolean)
      _Explicit = value
    End Set
  End Property
#End Region

#Region "Allowed"
  Public Property Allowed() As Boolean
    Get
      Return _Allowed
    End Get
    Set(ByVal value As Boolean)
      _Allowed = value
    End Set
  End Property
#End Region

#Region "NestedFromGroup"
  Public Property NestedFromGroup() As Boolean
    Get
      Return _NestedFromGroup
    End Get
    Set(ByVal value As Boolean)
      _NestedFromGroup = value
    End Set
  End Property
#End Region

#Region "InheritedFromId"
  Public Property InheritedFromId() As Integer
    Get
      Return _InheritedFromId
    End Get
    Set(ByVal value As Integer)
      _InheritedFromId = value
    End Set
  End Property
#End Region

#Region "InheritedType"
  Public Property InheritedType() As TableId Implements IShowAllowablePermissionOnUI.InheritedType
    Get
      Return _InheritedType
    End Get
    Set(ByVal value As TableId)
      _InheritedType = value
    End Set
  End Property
#End Region

#Region "InheritedName"
  Public Property InheritedName() As String
    Get
      Return _inheritedName
    End Get
    Set(ByVal value As String)
      _inheritedName = value
    End Set
  End Property
#End Region

#Region "IsInherited"
  Public Property IsInherited() As Boolean
    Get
      Return _isInherited
    End Get
    Set(ByVal value As Boolean)
      _isInherited = value
    End Set
  End Property
#End Region

#Region "Name"
  Public Property Name() As String
    Get
      Return _Name
    End Get
    Set(ByVal value As String)
      _Name = value
    End Set
  End Property
#End Region

#Region "RoleName"
  Public Property RoleName() As String
    Get
      Return _RoleName
    End Get
    Set(ByVal value As String)
      _RoleName = value
    End Set
  End Property
#End Region

#Region "Created"
  Public Property Created() As Date
    Get
      Return _Created
    End Get
    Set(ByVal value As Date)
      _Created = value
    End Set
  End Property

  ''' <summary>
  ''' Converts the stored Created value on every read. For example, at UTC+2 a stored 08:00 reads as
  ''' 10:00, and assigning 10:00 local stores 08:00. ToLocalTime treats a value of Unspecified Kind
  ''' as UTC, while ToUniversalTime treats it as local.
  ''' </summary>
  Public Property Created_LocalTime() As Date
    Get
      Return Created.ToLocalTime
    End Get
    Set(ByVal value As Date)
      Created = value.ToUniversalTime
    End Set
  End Property

#End Region

#Region "CreatedBy"
  Public Property CreatedBy() As Integer
    Get
      Return _CreatedBy
    End Get
    Set(ByVal value As Integer)
      _CreatedBy = value
    End Set
  End Property
#End Region

#Region "CreatedByUser"
  ''' <summary>
  ''' On first read, loads the creator from _CreatedBy and _CreatedBy_DisplayName and caches the
  ''' result. Later changes to CreatedBy do not reset this cache, so assign Nothing here to force a
  ''' fresh lookup.
  ''' </summary>
  Public Property CreatedByUser() As UserInformation
    Get
      If (_CreatedByUser Is Nothing) Then
        _CreatedByUser = UserInformation.LoadById(Me.Provider, _CreatedBy, _CreatedBy_DisplayName)
      End If
      Return _CreatedByUser
    End Get
    Set(ByVal value As UserInformation)
      _CreatedByUser = value
    End Set
  End Property
#End Region

#Region "CreatedBy_Name"
  Public Property CreatedBy_Name() As String
    Get
      Return _CreatedBy_Name
    End Get
    Set(ByVal value As String)
      _CreatedBy_Name = value
    End Set
  End Property
#End Region

#Region "CreatedBy_DisplayName"
  Public Property CreatedBy_DisplayName() As String
    Get
      Return _CreatedBy_DisplayName
    End Get
    Set(ByVal value As String)
      _CreatedBy_DisplayName = value
    End Set
  End Property
#End Region

#End Region

  Public Overrides ReadOnly Property PermissionType() As PermissionType
    Get
    End Get
  End Property

End Class
End Namespace
