' Holds the user side of an organizational permission, adding the user's id and object plus four
' display flags to the base data and reporting PermissionType.User. The base InheritedFrom loader
' tests for this type, so a user permission's source is loaded as a user permission. ToXml and
' ExtractDataFromXml extend the base versions by calling them first. FromXml here reads any
' element it is given, and the name check happens in OrganizationalPermission.FromXml.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Permission
Public NotInheritable Class OrganizationalUserPermission
    Inherits OrganizationalPermission
    Implements IShowUserPermissionOnUI


    Private _UserId As Integer
    Private _User As User
    ''' <summary>
    ''' These defaults survive XML loading when the matching attribute is absent, because
    ''' ExtractDataFromXml only assigns attributes that exist.
    ''' </summary>
    Private _UserType As UserType = UserType.GartaNia
    Private _IsUserHidden As Boolean = False
    Private _IsSynchronizedUser As Boolean = False
    Private _AccessRelation As UserAccessRelation = UserAccessRelation.Internal

    ''' <summary>
    ''' userValue must not be Nothing, since its UserId is read to fill _UserId.
    ''' </summary>
    Friend Sub New(currentProvider As Provider, orgRole As OrganizationalRole, userValue As User)
        MyBase.New(currentProvider, orgRole)
        _User = userValue
        _UserId = userValue.UserId
    End Sub
    ''' <summary>
    ''' Stores only the id. User stays Nothing because no property loads it on demand.
    ''' </summary>
    Friend Sub New(currentProvider As Provider, userIdValue As Integer)
        MyBase.New(currentProvider)
        _UserId = userIdValue
    End Sub
    Friend Sub New(currentProvider As Provider)
        MyBase.New(currentProvider)
    End Sub


    Public Overrides ReadOnly Property PermissionType As PermissionType
        Get
            Return PermissionType.User
        End Get
    End Property
    Public Property UserId As Integer
        Get
            Return _UserId
        End Get
        Friend Set(value As Integer)
            _UserId = value
        End Set
    End Property
    ''' <summary>
    ''' A plain field with no lazy load, unlike InheritedFrom and CreatedByUser in the base class.
    ''' It is non-Nothing only after the User-taking constructor or the Friend setter assigns it.
    ''' </summary>
    Public Property User As User
        Get
            Return _User
        End Get
        Friend Set(value As User)
            _User = value
        End Set
    End Property
    Public Property UserType As UserType Implements IShowUserPermissionOnUI.UserType
        Get
            Return _UserType
        End Get
        Set(value As UserType)
            _UserType = value
        End Set
    End Property
    Public Property IsUserHidden As Boolean Implements IShowUserPermissionOnUI.IsUserHidden
        Get
            Return _IsUserHidden
        End Get
        Set(value As Boolean)
            _IsUserHidden = value
        End Set
    End Property
    Public Property IsSynchronizedUser As Boolean Implements IShowUserPermissionOnUI.IsSynchronizedUser
        Get
            Return _IsSynchronizedUser
        End Get
        Set(value As Boolean)
            _IsSynchronizedUser = value
        End Set
    End Property
    Public Property AccessRelation As UserAccessRelation Implements IShowUserPermissionOnUI.AccessRelation
        Get
            Return _AccessRelation
        End Get
        Set(value As UserAccessRelation)
            _AccessRelation = value
        End Set
    End Property


    Public Shared Function Create(currentProvider As Provider) As OrganizationalUserPermission
        If currentProvider Is Nothing Then _
           Throw New ArgumentNullException("provider")
        Return New OrganizationalUserPermission(currentProvider)
    End Function
    ''' <summary>
    ''' Builds a permission from ids alone. The TableId argument is stored as its integer value in
    ''' ObjectTableId, and RoleId is the base Permission property.
    ''' </summary>
    Public Shared Function Create(currentProvider As Provider, roleIdValue As Integer, objectIdValue As Integer, objectTableIdValue As TableId, userIdValue As Integer) As OrganizationalUserPermission
        If currentProvider Is Nothing Then _
           Throw New ArgumentNullException("provider")
        Return New OrganizationalUserPermission(currentProvider, userIdValue) _
               With {.ObjectId = objectIdValue, .ObjectTableId = objectTableIdValue, .RoleId = roleIdValue}
    End Function
    Public Shared Function Create(currentProvider As Provider, orgRole As OrganizationalRole, userValue As User) As OrganizationalUserPermission
        If currentProvider Is Nothing Then _
           Throw New ArgumentNullException("provider")
        Return New OrganizationalUserPermission(currentProvider, orgRole, userValue)
    End Function
    ''' <summary>
    ''' Enum values are written with CInt so that ExtractDataFromXml can read them back with
    ''' GetInteger and cast them to their enum types.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim element As XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(element, "userId", UserId)
        SetAttribute(element, "userType", CInt(UserType))
        SetAttribute(element, "isUserHidden", IsUserHidden)
        SetAttribute(element, "isSynchronizedUser", IsSynchronizedUser)
        SetAttribute(element, "accessRelation", CInt(AccessRelation))

        Return element
    End Function
    ''' <summary>
    ''' Returns a new user permission for any element, even one of another type, since no name check
    ''' is made here.
    ''' </summary>
    Public Shared Shadows Function FromXml(currentProvider As Provider, currentElement As XmlElement) As OrganizationalUserPermission
        Dim result As OrganizationalUserPermission = New OrganizationalUserPermission(currentProvider)

        ExtractDataFromXml(currentElement, result)

        Return result
    End Function
    ''' <summary>
    ''' Runs the organizational and Permission extraction first, then reads the user attributes,
    ''' each only if present. userType and accessRelation accept any integer through the enum cast.
    ''' </summary>
    Public Shared Shadows Sub ExtractDataFromXml(currentElement As XmlElement, ByRef target As OrganizationalUserPermission)
        OrganizationalPermission.ExtractDataFromXml(currentElement, target)

        If currentElement.HasAttribute("userId") Then
            target.UserId = GetInteger(currentElement, "userId")
        End If
        If currentElement.HasAttribute("userType") Then
            target.UserType = CType(GetInteger(currentElement, "userType"), UserType)
        End If
        If currentElement.HasAttribute("isUserHidden") Then
            target.IsUserHidden = GetBoolean(currentElement, "isUserHidden")
        End If
        If currentElement.HasAttribute("isSynchronizedUser") Then
            target.IsSynchronizedUser = GetBoolean(currentElement, "isSynchronizedUser")
        End If
        If currentElement.HasAttribute("accessRelation") Then
            target.AccessRelation = CType(GetInteger(currentElement, "accessRelation"), UserAccessRelation)
        End If
    End Sub
End Class
End Namespace
