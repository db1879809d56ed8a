' Represents a user group and the operations on it, from plain data to membership and hierarchy
' queries. Many shared methods check the provider argument and forward to provider.Group. Users
' and DepartmentManager fetch related users lazily through provider.User and cache them. GroupType
' and SynchronizeSource together decide whether Save reaches the provider and which icon Image
' returns. ToXml and FromXml round-trip the listed fields as attributes, and GroupToGroupPart and
' ConvertPartToGroup map between groups and GroupPart values.
Namespace Model.Users

Public Class Group
    Inherits GartaNiaObject
    Implements GartaNia.Fundamentals.Interfaces.Designer.ICustomData

    ''' <summary>
    ''' Stored as integers: FromXml assigns the isLocal attribute's integer straight to GroupType,
    ''' so these numeric values must stay stable. EntraId has no explicit value and takes 3,
    ''' following Virtual = 2.
    ''' </summary>
    Public Enum GroupTypes
        AD = 0
        Local = 1
        Virtual = 2
        EntraId
        EVERYBODY = 4
    End Enum


    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Property GroupId As Integer
    Public Property Name As String
    Public Property Description As String
    Public Property Notes As String
    Public Property Email As String
    Public Property Deleted As Boolean

    Public Property SynchronizeSource As GartaNia.Fundamentals.Enums.SynchronizeSource
    ''' <summary>
    ''' True when the numeric SynchronizeSource exceeds 1. Image applies the same threshold to
    ''' choose the EntraId icons, so the two must change together.
    ''' </summary>
    ReadOnly Property IsExternalGroup As Boolean
        Get
            Return CInt(SynchronizeSource) > 1
        End Get
    End Property
    ''' <summary>
    ''' Defaults to the literal "Local group", which SidIsLocal compares against. A newly built
    ''' group reports SidIsLocal as True until a real Sid is assigned.
    ''' </summary>
    Public Property Sid As String = "Local group"
    Public Property DistinguishedName As String = "Local group"
    Public Property SynchronizeFlag As Integer
    Public Property Disabled As Boolean

    ''' <summary>
    ''' Cache for Users; Nothing means not yet loaded.
    ''' </summary>
    Private _Users As GartaNiaObjectList(Of User)

    Public Property Users As GartaNiaObjectList(Of User)
        Get
            ' Loads on the first read using the current GroupId and keeps the list afterwards, so
            ' changing GroupId later does not refresh it. Assigning Nothing through the setter
            ' makes the next read load again.
            If (_Users Is Nothing) Then
                _Users = Provider.User.LoadUsersByGroupId(_GroupId, False)
            End If
            Return _Users
        End Get
        Set(ByVal value As GartaNiaObjectList(Of User))
            _Users = value
        End Set
    End Property

    ReadOnly Property IsLocalGroup As Boolean
        Get
            Return _GroupType = GroupTypes.Local
        End Get
    End Property

    ''' <summary>
    ''' On its own, the AD default does not let Save reach the provider; Save needs Local, or an
    ''' EntraId source with GroupId 0.
    ''' </summary>
    Property GroupType As GroupTypes = GroupTypes.AD

    Public Function Image() As GartaNia.Fundamentals.Enums.Images
        Return Image(Disabled, _GroupType, SynchronizeSource)
    End Function

    ''' <summary>
    ''' Picks the icon by sync source first, then by group type; despite its name, isLocal carries
    ''' the full GroupTypes value. Example: disabled True, type Local and a source whose number is 1
    ''' give DisabledLocalUserGroupIcon. The same group with a source above 1 gives
    ''' EntraIdGroupDisabled whatever its type.
    ''' </summary>
    Public Shared Function Image(ByVal disabled As Boolean, ByVal isLocal As GroupTypes, ByVal synchronizeSource As GartaNia.Fundamentals.Enums.SynchronizeSource) As GartaNia.Fundamentals.Enums.Images
        Dim result As GartaNia.Fundamentals.Enums.Images

        If (CInt(synchronizeSource) > 1) Then
            If (disabled = True) Then
                result = GartaNia.Fundamentals.Enums.Images.EntraIdGroupDisabled
            Else
                result = GartaNia.Fundamentals.Enums.Images.EntraIdGroup
            End If
        Else
            Select Case isLocal
                Case GroupTypes.AD
                    If (disabled = True) Then
                        result = GartaNia.Fundamentals.Enums.Images.DisabledGroupIcon
                    Else
                        result = GartaNia.Fundamentals.Enums.Images.GroupIcon
                    End If
                Case GroupTypes.Local
                    If (disabled = True) Then
                        result = GartaNia.Fundamentals.Enums.Images.DisabledLocalUserGroupIcon
                    Else
                        result = GartaNia.Fundamentals.Enums.Images.UserGroupIcon
                    End If

                ' Virtual groups ignore the disabled flag. EntraId and EVERYBODY have no case
                ' here, so with a source of 1 or below, result keeps the default value of the
                ' Images enum.
                Case GroupTypes.Virtual
                    result = GartaNia.Fundamentals.Enums.Images.VirtualUserGroupIcon
            End Select
        End If


        Return result
    End Function

    ' Organizational unit
    Public Property OrganizationalUnit() As Boolean
    ' Security group 
    Public Property SecurityGroup() As Boolean
    ' Mail group
    Public Property MailGroup() As Boolean

    Public Property DepartmentGroup() As Boolean
    Public Property DepartmentManagerId() As Integer
    Private _DepartmentManager As User
    ''' <summary>
    ''' Returns the cached manager and loads only when loadIfNotLoaded is True and
    ''' DepartmentManagerId is positive, so a plain read of an unloaded manager returns Nothing. The
    ''' setter does not update DepartmentManagerId.
    ''' </summary>
    Public Property DepartmentManager(Optional ByVal loadIfNotLoaded As Boolean = False) As User
        Get
            If (_DepartmentManager Is Nothing) Then
                If (loadIfNotLoaded = True AndAlso DepartmentManagerId > 0) Then
                    _DepartmentManager = Provider.User.LoadById(_DepartmentManagerId, False, False)
                End If
            End If
            Return _DepartmentManager
        End Get
        Set(ByVal value As User)
            _DepartmentManager = value
        End Set
    End Property

    Public Property ApplicationName As String

    Public ReadOnly Property SidIsLocal As Boolean
        Get
            ' Compares the Sid backing field, so an empty or Nothing Sid yields False.
            Return _Sid = "Local group"
        End Get
    End Property

    ''' <summary>
    ''' Like the shared wrappers below it, throws ArgumentNullException for a Nothing provider and
    ''' otherwise returns the provider's result unchanged.
    ''' </summary>
    Public Shared Function LoadGroupsByUserId(ByVal provider As Provider, ByVal userId As Integer) As GartaNiaObjectList(Of Group)
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Return provider.Group.LoadGroupsByUserId(userId)
    End Function

    Public Shared Function LoadGroupsByUserIdWithParents(ByVal provider As Provider, ByVal userId As Integer) As GartaNiaObjectList(Of Group)
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Return provider.Group.LoadGroupsByUserIdWithParents(userId)
    End Function

    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of Group)
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Return provider.Group.LoadAll()
    End Function

    Public Shared Function EntraIdLoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of Group)
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Return provider.Group.EntraIdLoadAll()
    End Function


    Public Shared Function LoadGroupsNeedsIndexing(ByVal provider As Provider) As GartaNiaObjectList(Of Group)
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Return provider.Group.LoadGroupsNeedsIndexing()
    End Function

    ''' <summary>
    ''' parentGroupId defaults to -1 and is passed on as is.
    ''' </summary>
    Public Shared Function SearchLike(ByVal provider As Provider, ByVal searchString As String, Optional ByVal parentGroupId As Integer = -1) As GartaNiaObjectList(Of Group)
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Return provider.Group.SearchLike(searchString, parentGroupId)
    End Function

    Public Shared Function CheckUserIsMemberGoupOrSubGroup(ByVal provider As Provider, ByVal userId As Integer, ByVal groupId As Integer) As Boolean
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Return provider.Group.CheckUserIsMemberGoupOrSubGroup(userId, groupId)
    End Function

    ''' <summary>
    ''' groupIds is handed to the provider as one string without any parsing here.
    ''' </summary>
    Public Shared Function CheckUserIsGroupsMember(ByVal provider As Provider, ByVal userId As Integer, ByVal groupIds As String) As Boolean
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Return provider.Group.CheckUserIsGroupsMember(userId, groupIds)
    End Function

    Public Overrides Sub Reload()

    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

        ' Deleted, ApplicationName, CustomData and the cached Users and DepartmentManager are not
        ' written, so FromXml cannot restore them.
        Dim xmlElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)


        SetAttribute(xmlElement, "groupId", GroupId)
        SetAttribute(xmlElement, "name", Name)
        SetAttribute(xmlElement, "description", Description)
        SetAttribute(xmlElement, "notes", Notes)
        SetAttribute(xmlElement, "email", Email)
        ' The key spelling "syncronizesource" must match the one FromXml reads.
        SetAttribute(xmlElement, "syncronizesource", SynchronizeSource)
        SetAttribute(xmlElement, "synchronizeflag", SynchronizeFlag)
        SetAttribute(xmlElement, "sid", Sid)
        SetAttribute(xmlElement, "distinguishedname", DistinguishedName)
        ' VB treats True as -1, so the negation gives 1 and Abs keeps it at 1, while False gives
        ' 0. The attribute therefore holds 1 or 0 rather than a Boolean word.
        SetAttribute(xmlElement, "disabled", System.Math.Abs(-(_Disabled <> False)))
        ' GroupType is written under the key isLocal, which FromXml reads back into GroupType.
        SetAttribute(xmlElement, "isLocal", GroupType)
        SetAttribute(xmlElement, "organizationalUnit", OrganizationalUnit)
        SetAttribute(xmlElement, "securityGroup", SecurityGroup)
        SetAttribute(xmlElement, "mailGroup", MailGroup)
        SetAttribute(xmlElement, "departmentGroup", DepartmentGroup)
        SetAttribute(xmlElement, "departmentManagerId", DepartmentManagerId)
        Return xmlElement
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As Group
        ' Rejects any element whose tag is not exactly "Group".
        If (currentElement.Name <> GetType(Group).Name) Then Throw New System.ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Group).Name, currentElement.Name))
        Dim result As New Group(provider)

        result.GroupId = GetInteger(currentElement, "groupId")
        result.Name = GetString(currentElement, "name")
        result.Description = GetString(currentElement, "description")
        result.Notes = GetString(currentElement, "notes")
        result.Email = GetString(currentElement, "email")
        result.SynchronizeSource = GetInteger(currentElement, "syncronizesource")
        result.SynchronizeFlag = GetInteger(currentElement, "synchronizeflag")
        result.Sid = GetString(currentElement, "sid")
        result.DistinguishedName = GetString(currentElement, "distinguishedname")
        result.Disabled = GetBoolean(currentElement, "disabled")
        ' From isLocal onward the attributes are optional. When one is missing, its property keeps
        ' its default: GroupType stays AD, the flags stay False and DepartmentManagerId stays 0.
        If (currentElement.Attributes("isLocal") IsNot Nothing) Then
            result.GroupType = GetInteger(currentElement, "isLocal")
        End If
        If (currentElement.Attributes("organizationalUnit") IsNot Nothing) Then
            result.OrganizationalUnit = GetBoolean(currentElement, "organizationalUnit")
        End If
        If (currentElement.Attributes("securityGroup") IsNot Nothing) Then
            result.SecurityGroup = GetBoolean(currentElement, "securityGroup")
        End If
        If (currentElement.Attributes("mailGroup") IsNot Nothing) Then
            result.MailGroup = GetBoolean(currentElement, "mailGroup")
        End If
        If (currentElement.Attributes("departmentGroup") IsNot Nothing) Then
            result.DepartmentGroup = GetBoolean(currentElement, "departmentGroup")
        End If
        If (currentElement.Attributes("departmentManagerId") IsNot Nothing) Then
            result.DepartmentManagerId = GetInteger(currentElement, "departmentManagerId")
        End If

        Return result
    End Function

    ''' <summary>
    ''' Save cannot be used to save AD groups or existing EntraId groups with this function. If the object contains such a group, the return value will be -1.
    ''' </summary>
    ''' <returns>-1 transaction failed or AD or existing EntraId group, otherwise the object was saved</returns>
    Public Function Save(Optional ByVal parentId As Integer = -1, Optional callerSource As GartaNia.Fundamentals.Enums.CallerSource = GartaNia.Fundamentals.Enums.CallerSource.General) As Integer
        Dim result As Integer = -1
        ' Only Local groups, or EntraId-sourced groups not yet stored (GroupId 0), reach the
        ' provider; anything else returns -1 without a call. Example: a new EntraId group saves
        ' and gets GroupId 57. A second Save then returns -1, because GroupId is no longer 0.
        If (GroupType = GroupTypes.Local) OrElse (SynchronizeSource = Enums.SynchronizeSource.EntraId AndAlso GroupId = 0) Then
            result = Provider.Group.Save(Me, parentId, callerSource)
            ' The returned key becomes GroupId, so later saves of a Local group act on the stored
            ' record.
            If (result <> -1) Then
                GroupId = result
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Saves the Groups that the current Group belongs to.
    ''' </summary>
    Public Function SaveBelongingToGroups() As Integer
        Dim result As Integer = -1
        ' Virtual groups are skipped and return -1 with no provider call.
        If (GroupType <> GroupTypes.Virtual) Then
            result = Provider.Group.SaveBelongingToGroups(Me)
        End If
        Return result
    End Function

    Public Shared Sub Delete(ByVal provider As Provider, ByVal groupId As Integer)
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        provider.Group.Delete(groupId)
    End Sub

    Public Sub Delete()
        ' Uses the inherited Provider with no null check, unlike the shared Delete.
        Provider.Group.Delete(GroupId)
    End Sub

    Public Shared Function AddUser(ByVal provider As Provider, ByVal groupId As Integer, ByVal userId As Integer) As Boolean
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Dim result As Boolean = False
        ' Non-positive ids return False without contacting the provider.
        If (groupId > 0 AndAlso userId > 0) Then
            result = provider.Group.AddUser(groupId, userId)
        End If
        Return result
    End Function

    Public Shared Function RemoveUser(ByVal provider As Provider, ByVal groupId As Integer, ByVal userId As Integer) As Boolean
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Dim result As Boolean = False
        ' Returns True whenever both ids are positive; the outcome of the provider call does not
        ' affect the result.
        If (groupId > 0 AndAlso userId > 0) Then
            provider.Group.RemoveUser(groupId, userId)
            result = True
        End If
        Return result
    End Function

    Public Shared Function InUse(ByVal provider As Provider, ByVal groupId As Integer) As GartaNia.Fundamentals.Enums.UseStatus
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Return provider.Group.InUse(groupId)
    End Function

    Public Shared Function CheckName(ByVal provider As Provider, ByVal id As Integer, ByVal name As String) As Boolean
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Return provider.Group.CheckName(id, name)
    End Function

    Public Shared Sub InsertRelation(ByVal provider As Provider, ByVal parentId As Integer, ByVal childId As Integer)
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        provider.Group.InsertRelation(parentId, childId)
    End Sub

    Public Shared Sub DeleteRelation(ByVal provider As Provider, ByVal parentId As Integer, ByVal childId As Integer)
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        provider.Group.DeleteRelation(parentId, childId)
    End Sub

    Public Shared Function LoadLoadAllUsersPrimaryEmails(ByVal provider As Provider, ByVal groupId As Integer) As GartaNiaObjectList(Of String)
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Return provider.Group.LoadLoadAllUsersPrimaryEmails(groupId)
    End Function

    Public Shared Sub RemoveADGroup(ByVal provider As Provider, ByVal groupId As Integer)
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        provider.Group.RemoveADGroup(groupId)
    End Sub

    Public Shared Function LoadOrganizationalUnitsForCurrentUser(ByVal provider As Provider) As GartaNiaObjectList(Of Group)
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Return provider.Group.LoadOrganizationalUnitsForCurrentUser()
    End Function

    Public Shared Function LoadAllDepartmentGroups(ByVal provider As Provider) As GartaNiaObjectList(Of Group)
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Return provider.Group.LoadAllDepartmentGroups
    End Function

    Public Shared Function LoadDepartmentGroupsByUserId(ByVal provider As Provider, ByVal userId As Integer) As GartaNiaObjectList(Of Group)
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Return provider.Group.LoadDepartmentGroupsByUserId(userId)
    End Function

    ''' <summary>
    ''' Returns Nothing for a Nothing group. GroupType is stored in the part's Local member, and
    ''' ConvertPartToGroup reverses this mapping.
    ''' </summary>
    Public Shared Function GroupToGroupPart(group As Group) As GartaNia.Fundamentals.Model.Part.GroupPart
        If (group Is Nothing) Then
            Return Nothing
        End If
        Dim part As Model.Part.GroupPart = Model.Part.GroupPart.Create(group.Provider)
        part.PartRecordId = group.GroupId
        part.PartTableId = Enums.TableId.Groups
        part.DisplayName = group.Name
        part.Disabled = group.Disabled
        part.Local = group.GroupType
        part.SynchronizeSource = group.SynchronizeSource
        Return part
    End Function
    Public Shared Function Create(ByVal provider As Provider) As Group
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Return New Group(provider)
    End Function

    Public Shared Function CreateEmptyGroup(provider As Provider) As Group
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        ' Name and Description are empty strings rather than Nothing, so callers can use them
        ' without null checks.
        Return New Group(provider) With {.GroupId = 0, .Name = "", .Description = ""}
    End Function

    Public Shared Function LoadById(ByVal provider As Provider, ByVal groupId As Integer) As Group
        ' A groupId of 0 returns Nothing before the provider check, so a Nothing provider only
        ' throws for other ids. Negative ids still go to the provider.
        If (groupId = 0) Then
            Return Nothing
        Else
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Return provider.Group.LoadById(groupId)
        End If
    End Function

    Public Shared Function LoadAllUsersGroup(ByVal provider As Provider) As Group
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Return provider.Group.LoadAllUsersGroup()
    End Function

    Public Shared Function LoadByIdList(provider As Provider, groupIdList As String) As GartaNiaObjectList(Of Group)
        ' A Nothing or empty id list returns Nothing, not an empty list, and is checked before the
        ' provider.
        If (String.IsNullOrEmpty(groupIdList)) Then
            Return Nothing
        End If

        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

        Dim result As New GartaNiaObjectList(Of Group)

        result = provider.Group.LoadByIdList(groupIdList)

        Return result
    End Function

    Public Shared Function LoadWithChildrenByIdList(provider As Provider, groupIdList As String) As GartaNiaObjectList(Of Group)
        ' Same empty-input and provider rules as LoadByIdList.
        If (String.IsNullOrEmpty(groupIdList)) Then
            Return Nothing
        End If

        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

        Dim result As New GartaNiaObjectList(Of Group)

        result = provider.Group.LoadWithChildrenByIdList(groupIdList)

        Return result
    End Function


#Region "ICustomData"
    Private _CustomData As String = String.Empty
    Public Property CustomData As String Implements Interfaces.Designer.ICustomData.CustomData
        Get
            Return _CustomData
        End Get
        Set(value As String)
            _CustomData = value
        End Set
    End Property

    Public Sub CustomDataObjectSave() Implements Interfaces.Designer.ICustomData.CustomDataObjectSave
        ' Calls Save with parentId -1 and CallerSource.General and discards the result. A group
        ' that Save refuses, such as an AD group, is skipped without any signal to the caller.
        Save()
    End Sub

    Public Sub CustomDataObjectSaveByUserId(ByVal userId As Integer) Implements Interfaces.Designer.ICustomData.CustomDataObjectSaveByUserId
        ' Always throws, so callers going through ICustomData must not use this path for groups.
        Throw New NotImplementedException("CustomDataObjectSaveByUserId")
    End Sub

#End Region


#Region "help functions"

    ''' <summary>
    ''' Returns User.DisabledColor for disabled groups and Nothing otherwise, which lets the caller
    ''' keep its own background.
    ''' </summary>
    Public Shared Function GetBackColor(isDisabled As Boolean) As Nullable(Of System.Drawing.Color)
        Dim color As Nullable(Of System.Drawing.Color)
        If (isDisabled = True) Then
            color = User.DisabledColor
        Else
            color = Nothing
        End If
        Return color
    End Function

    Public Shared Function ConvertPartToGroup(ByVal part As Model.Part.Part) As Group
        Dim result As New Group(part.Provider)

        With result
            .GroupId = part.PartRecordId
            .Name = part.DisplayName
            ' Only GroupPart inputs carry Disabled, GroupType and SynchronizeSource. For other
            ' Part types those keep their defaults, so GroupType stays AD.
            If (TypeOf part Is Model.Part.GroupPart) Then
                .Disabled = DirectCast(part, Model.Part.GroupPart).Disabled
                .GroupType = DirectCast(part, Model.Part.GroupPart).Local
                .SynchronizeSource = DirectCast(part, Model.Part.GroupPart).SynchronizeSource
            End If
        End With
        Return result
    End Function

    Public Overrides Function ToString() As String
        ' Returns Name, which stays Nothing for a group made by Create until a name is set.
        Return Name
    End Function

#End Region

End Class


End Namespace
