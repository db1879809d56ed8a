' Defines the abstract base for permission records, which link a role to a user or group subject.
' The role is held as an id, with the Role object loaded lazily on first read. Shared entry points
' check the provider and hand loading, saving and deleting to provider.Permission. ToXml writes
' the common attributes and then extra attributes chosen by runtime type and by UI interface.
' FromXml reverses this: it picks the subclass from the element name, builds it with its
' constructor arguments, and then runs ExtractDataFromXml to fill the fields every permission
' shares.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Permission
  Partial Public MustInherit Class Permission
    Inherits GartaNiaObject
    Implements IShowPermissionOnUI

#Region " Constructors "

    ''' <summary>
    ''' Stores both the id and the object, so a later read of Role returns this instance without
    ''' going to the provider.
    ''' </summary>
    Friend Sub New(provider As Provider, role As Role)
      MyBase.New(provider)

      _RoleId = role.RoleId
      _Role = role
    End Sub

    ''' <summary>
    ''' Stores only the id; the Role object is fetched on the first read of Role that allows
    ''' loading.
    ''' </summary>
    Friend Sub New(provider As Provider, roleId As Integer)
      MyBase.New(provider)

      _RoleId = roleId
    End Sub

    ''' <summary>
    ''' Leaves RoleId at 0 until something assigns it, for example ExtractDataFromXml.
    ''' </summary>
    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

    ''' <summary>
    ''' Each concrete subclass reports its own fixed kind here; ToXml does not write this value.
    ''' </summary>
    Public MustOverride ReadOnly Property PermissionType As Enums.PermissionType

#Region " PermissionId - Integer "

    Public Property PermissionId As Integer

#End Region

#Region " RoleId "

    ''' <summary>
    ''' Its backing field _RoleId is the id that the Role getter loads by. Assigning RoleId directly
    ''' does not clear a Role that is already cached.
    ''' </summary>
    Public Property RoleId As Integer

#End Region
#Region " Role - Role "

    Private _Role As Role

    ''' <summary>
    ''' The getter loads through provider.Role.LoadByRoleId only when nothing is cached and
    ''' loadIfNotLoaded is True, then keeps the result for later reads. Passing False returns the
    ''' cached role, or Nothing when none is loaded. If the load returns Nothing, the next read
    ''' tries again.
    ''' </summary>
    Public Property Role(Optional loadIfNotLoaded As Boolean = True) As Role
      Get
        If (_Role Is Nothing) Then
          If (loadIfNotLoaded = True) Then
            _Role = Provider.Role.LoadByRoleId(_RoleId, False)
          End If
        End If
        Return _Role
      End Get
      Set(value As Role)
        ' Setting Nothing clears the cached object but keeps _RoleId, so the next loading read
        ' fetches the role again by the old id.
        _Role = value
        If (value IsNot Nothing) Then
          _RoleId = value.RoleId
        End If
      End Set
    End Property

#End Region
#Region " DisabledGroupOrUser - Boolean "

    Public Property DisabledGroupOrUser As Boolean Implements IShowPermissionOnUI.DisabledGroupOrUser

#End Region

#Region " LoadPermission "

    ''' <summary>
    ''' Loads the permissions of the given user on one record of one table as a function-to-Boolean
    ''' table.
    ''' </summary>
    Public Shared Function LoadPermission(provider As Provider, tableId As Enums.TableId, recordId As Integer, UserId As Integer) As PermissionHashTable
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.Permission.LoadPermission(tableId, recordId, UserId)
    End Function

    ''' <summary>
    ''' Same as the overload above, but for the user the provider currently holds in
    ''' provider.UserId.
    ''' </summary>
    Public Shared Function LoadPermission(provider As Provider, tableId As Enums.TableId, recordId As Integer) As PermissionHashTable
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.Permission.LoadPermission(tableId, recordId, provider.UserId)
    End Function

    ''' <summary>
    ''' Root variant for the provider's current user; the lookup itself is done by
    ''' provider.Permission.LoadPermissionOnRoot.
    ''' </summary>
    Public Shared Function LoadPermissionOnRoot(provider As Provider, tableId As Enums.TableId, recordId As Integer) As PermissionHashTable
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.Permission.LoadPermissionOnRoot(tableId, recordId, provider.UserId)
    End Function
#End Region
#Region " LoadGroupPermissionById "

    ''' <summary>
    ''' Only checks the provider; finding the row and choosing the concrete subclass are left to
    ''' provider.Permission.
    ''' </summary>
    Public Shared Function LoadGroupPermissionById(Provider As Provider, permissionId As Integer) As Permission
      If (Provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return Provider.Permission.LoadGroupPermissionById(permissionId)
    End Function

#End Region
#Region " LoadUserPermissionById "

    Public Shared Function LoadUserPermissionById(Provider As Provider, permissionId As Integer) As Permission
      If (Provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return Provider.Permission.LoadUserPermissionById(permissionId)
    End Function

#End Region
#Region " Reload "

    ''' <summary>
    ''' Permissions override Reload with an empty body, so calling it leaves every field as it is.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub

#End Region
#Region " LoadByUserTableAndRecordId "

    Public Shared Function LoadByUserTableAndRecordId(Provider As Provider, tableId As Integer, recordId As Integer, userId As Integer) As GartaNiaObjectList(Of Permission)
      If (Provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return Provider.Permission.LoadByUserTableAndRecordId(tableId, recordId, userId)
    End Function

#End Region

#Region " Save "

    ''' <summary>
    ''' Hands the whole object to the provider's permission store for writing.
    ''' </summary>
    Public Sub Save()
      Me.Provider.Permission.Save(Me)
    End Sub
#End Region
#Region " Delete "

    ''' <summary>
    ''' Hands the whole object to the provider's permission store for deletion.
    ''' </summary>
    Public Sub Delete()
      Me.Provider.Permission.Delete(Me)
    End Sub

#End Region

#Region " ToXml "

    ''' <summary>
    ''' Each type test below is a separate If, so an object gets every block it matches. Enum values
    ''' are written as integers so that FromXml can cast them back. Permission itself implements
    ''' IShowPermissionOnUI, so disabledGroupOrUser is written for every instance.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "roleId", Me.RoleId)
      SetAttribute(currentElement, "permissionId", Me.PermissionId)

      If TypeOf Me Is AdministrativeGroupPermission Then
        Dim Administrative = CType(Me, AdministrativeGroupPermission)

        SetAttribute(currentElement, "groupId", Administrative.GroupId)
      End If

      If TypeOf Me Is AdministrativeUserPermission Then
        Dim Administrative = CType(Me, AdministrativeUserPermission)

        SetAttribute(currentElement, "userId", Administrative.UserId)
      End If

      ' These attribute names must stay in step with the With block for AllowableGroupPermission
      ' in FromXml. tableId and recordId go to the constructor there, and the rest go to
      ' properties.
      If TypeOf Me Is AllowableGroupPermission Then
        Dim Allowable = CType(Me, AllowableGroupPermission)

        SetAttribute(currentElement, "groupId", Allowable.GroupId)
        SetAttribute(currentElement, "allowed", Allowable.Allowed)
        SetAttribute(currentElement, "inheritedFromId", Allowable.InheritedFromId)
        SetAttribute(currentElement, "created", Allowable.Created)
        SetAttribute(currentElement, "createdBy", Allowable.CreatedBy)
        SetAttribute(currentElement, "explicit", Allowable.Explicit)
        SetAttribute(currentElement, "inheritedName", Allowable.InheritedName)
        SetAttribute(currentElement, "inheritedType", CInt(Allowable.InheritedType))
        SetAttribute(currentElement, "isInherited", Allowable.IsInherited)
        SetAttribute(currentElement, "name", Allowable.Name)
        SetAttribute(currentElement, "roleName", Allowable.RoleName)
        SetAttribute(currentElement, "createdByDisplayName", Allowable.CreatedBy_DisplayName)
        SetAttribute(currentElement, "createdByName", Allowable.CreatedBy_Name)
        SetAttribute(currentElement, "tableId", CInt(Allowable.TableId))
        SetAttribute(currentElement, "recordId", Allowable.RecordId)
      End If

      ' Matches the group block but writes userId instead of groupId and adds nestedFromGroup,
      ' which FromXml reads back only for AllowableUserPermission.
      If TypeOf Me Is AllowableUserPermission Then
        Dim Allowable = CType(Me, AllowableUserPermission)


        SetAttribute(currentElement, "userId", Allowable.UserId)
        SetAttribute(currentElement, "allowed", Allowable.Allowed)
        SetAttribute(currentElement, "inheritedFromId", Allowable.InheritedFromId)
        SetAttribute(currentElement, "created", Allowable.Created)
        SetAttribute(currentElement, "createdBy", Allowable.CreatedBy)
        SetAttribute(currentElement, "explicit", Allowable.Explicit)
        SetAttribute(currentElement, "inheritedName", Allowable.InheritedName)
        SetAttribute(currentElement, "inheritedType", CInt(Allowable.InheritedType))
        SetAttribute(currentElement, "isInherited", Allowable.IsInherited)
        SetAttribute(currentElement, "name", Allowable.Name)
        SetAttribute(currentElement, "roleName", Allowable.RoleName)
        SetAttribute(currentElement, "createdByDisplayName", Allowable.CreatedBy_DisplayName)
        SetAttribute(currentElement, "createdByName", Allowable.CreatedBy_Name)
        SetAttribute(currentElement, "tableId", CInt(Allowable.TableId))
        SetAttribute(currentElement, "recordId", Allowable.RecordId)
        SetAttribute(currentElement, "nestedFromGroup", Allowable.NestedFromGroup)
      End If

      If TypeOf Me Is IShowPermissionOnUI Then
        Dim info = CType(Me, IShowPermissionOnUI)

        SetAttribute(currentElement, "disabledGroupOrUser", info.DisabledGroupOrUser)
      End If

      ' These four values are read back by ExtractDataFromXml for user-type element names;
      ' userType and accessRelation are written as integers.
      If TypeOf Me Is IShowUserPermissionOnUI Then
        Dim showUser = CType(Me, IShowUserPermissionOnUI)

        SetAttribute(currentElement, "isUserHidden", showUser.IsUserHidden)
        SetAttribute(currentElement, "isSynchronizedUser", showUser.IsSynchronizedUser)
        SetAttribute(currentElement, "userType", CInt(showUser.UserType))
        SetAttribute(currentElement, "accessRelation", CInt(showUser.AccessRelation))
      End If

      ' IsLocal is written as an integer here; ExtractDataFromXml casts it back to
      ' Group.GroupTypes.
      If TypeOf Me Is IShowGroupPermissionOnUI Then
        Dim showGroup = CType(Me, IShowGroupPermissionOnUI)

        SetAttribute(currentElement, "isLocal", CInt(showGroup.IsLocal))
      End If

      If TypeOf Me Is IShowGroupPermissionOnUI Then
        Dim showGroup = CType(Me, IShowGroupPermissionOnUI)

        SetAttribute(currentElement, "synchronizeSource", CInt(showGroup.SynchronizeSource))
      End If

      Return currentElement
    End Function

#End Region
#Region " FromXml "

    ''' <summary>
    ''' The element name is compared with the short type names of the subclasses, so renaming a
    ''' subclass breaks reading XML that was written before the rename. roleId is read once here for
    ''' the constructors; the organizational types parse themselves through their own FromXml.
    ''' </summary>
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As Permission
      Dim roleId = GetInteger(currentElement, "roleId")

      Dim newPermission As Permission

      Select Case currentElement.Name
        Case GetType(OrganizationalUserPermission).Name
          newPermission = OrganizationalUserPermission.FromXml(provider, currentElement)
        Case GetType(OrganizationalGroupPermission).Name
          newPermission = OrganizationalGroupPermission.FromXml(provider, currentElement)
        Case GetType(AdministrativeGroupPermission).Name
          Dim groupId = GetInteger(currentElement, "groupId")
          newPermission = New AdministrativeGroupPermission(provider, roleId, groupId)
        Case GetType(AdministrativeUserPermission).Name
          Dim userId = GetInteger(currentElement, "userId")
          newPermission = New AdministrativeUserPermission(provider, roleId, userId)
        Case GetType(AllowableGroupPermission).Name
          Dim groupId = GetInteger(currentElement, "groupId")
          Dim recordId = GetInteger(currentElement, "recordId")
          Dim recordTableId = CType(GetInteger(currentElement, "tableId"), Enums.TableId)
          newPermission = New AllowableGroupPermission(provider, roleId, recordTableId, recordId, groupId)
          ' These properties are not constructor arguments, so they are restored one by one from
          ' the attributes that ToXml wrote.
          With CType(newPermission, AllowableGroupPermission)
            .Allowed = GetBoolean(currentElement, "allowed")
            .InheritedFromId = GetInteger(currentElement, "inheritedFromId")
            .IsInherited = GetBoolean(currentElement, "isInherited")
            .InheritedType = CType(GetInteger(currentElement, "inheritedType"), TableId)
            .InheritedName = GetString(currentElement, "inheritedName")
            .Created = GetDate(currentElement, "created")
            .CreatedBy = GetInteger(currentElement, "createdBy")
            .Explicit = GetBoolean(currentElement, "explicit")
            .Name = GetString(currentElement, "name")
            .RoleName = GetString(currentElement, "roleName")
            .CreatedBy_DisplayName = GetString(currentElement, "createdByDisplayName")
            .CreatedBy_Name = GetString(currentElement, "createdByName")
          End With
        Case GetType(AllowableUserPermission).Name
          Dim userId = GetInteger(currentElement, "userId")
          Dim recordId = GetInteger(currentElement, "recordId")
          Dim recordTableId = CType(GetInteger(currentElement, "tableId"), Enums.TableId)
          newPermission = New AllowableUserPermission(provider, roleId, recordTableId, recordId, userId)
          With CType(newPermission, AllowableUserPermission)
            .Allowed = GetBoolean(currentElement, "allowed")
            .InheritedFromId = GetInteger(currentElement, "inheritedFromId")
            .IsInherited = GetBoolean(currentElement, "isInherited")
            .InheritedType = CType(GetInteger(currentElement, "inheritedType"), TableId)
            .InheritedName = GetString(currentElement, "inheritedName")
            .Created = GetDate(currentElement, "created")
            .CreatedBy = GetInteger(currentElement, "createdBy")
            .Explicit = GetBoolean(currentElement, "explicit")
            .Name = GetString(currentElement, "name")
            .RoleName = GetString(currentElement, "roleName")
            .CreatedBy_DisplayName = GetString(currentElement, "createdByDisplayName")
            .CreatedBy_Name = GetString(currentElement, "createdByName")
            .NestedFromGroup = GetBoolean(currentElement, "nestedFromGroup")
          End With
      End Select

      ' Runs after the type-specific step, so RoleId is set again from the same attribute and
      ' PermissionId, which no constructor takes, is filled here.
      ExtractDataFromXml(currentElement, newPermission)

      Return newPermission
    End Function

    ''' <summary>
    ''' Sets RoleId, PermissionId and DisabledGroupOrUser on every permission, user UI fields for
    ''' the three user element names, and group UI fields for the four group element names. The
    ''' casts assume that the object's class implements the matching interface.
    ''' </summary>
    Public Shared Sub ExtractDataFromXml(currentElement As System.Xml.XmlElement, ByRef permission As Permission)
      permission.RoleId = GetInteger(currentElement, "roleId")
      permission.PermissionId = GetInteger(currentElement, "permissionId")

      If (currentElement.Name() = GetType(OrganizationalUserPermission).Name OrElse
          currentElement.Name() = GetType(AdministrativeUserPermission).Name OrElse
          currentElement.Name() = GetType(AllowableUserPermission).Name) Then

        Dim userPermission As IShowUserPermissionOnUI = CType(permission, IShowUserPermissionOnUI)

        ' userType and accessRelation are assigned only when their attribute exists; when it is
        ' absent, the object keeps the value it already had.
        If currentElement.Attributes("userType") IsNot Nothing Then
          userPermission.UserType = CType(GetInteger(currentElement, "userType"), Enums.UserType)
        End If

        userPermission.IsUserHidden = GetBoolean(currentElement, "isUserHidden")
        userPermission.IsSynchronizedUser = GetBoolean(currentElement, "isSynchronizedUser")

        If currentElement.Attributes("accessRelation") IsNot Nothing Then
          userPermission.AccessRelation = CType(GetInteger(currentElement, "accessRelation"), Enums.UserAccessRelation)
        End If

        userPermission = Nothing
      End If

      ' The group name list also includes ABGroupPermission, which the Select Case in FromXml
      ' never constructs.
      Dim isGroupPermission As Boolean = (currentElement.Name = GetType(ABGroupPermission).Name OrElse
          currentElement.Name = GetType(OrganizationalGroupPermission).Name OrElse
          currentElement.Name = GetType(AdministrativeGroupPermission).Name OrElse
          currentElement.Name = GetType(AllowableGroupPermission).Name)

      If isGroupPermission Then
        ' isLocal is stored as an integer and turned back into Group.GroupTypes here.
        DirectCast(permission, GartaNia.Fundamentals.Model.Permission.IShowGroupPermissionOnUI).IsLocal = CType(GetInteger(currentElement, "isLocal"), Group.GroupTypes)
      End If

      If isGroupPermission Then
        DirectCast(permission, GartaNia.Fundamentals.Model.Permission.IShowGroupPermissionOnUI).SynchronizeSource = CType(GetInteger(currentElement, "synchronizeSource"), Enums.SynchronizeSource)
      End If

      permission.DisabledGroupOrUser = GetBoolean(currentElement, "disabledGroupOrUser")

    End Sub

#End Region
  End Class
End Namespace
