' Defines the abstract base for every kind of permission role: it holds a role's id, display name,
' description, lock flag and a lazily loaded list of functions, and maps the subclass's RoleType
' to a display label and an image. Loading, saving, deleting and name or dependence checks are
' handed to provider.Role. Shared methods take a Provider argument and reject Nothing, while
' instance methods use the provider the role was constructed with. A concrete subclass is chosen
' in one of two ways: CreateByRoleType picks it from a RoleType value, and FromXml picks it from
' an XML element's name and then lets ParseXmlElement fill the common fields. ToXml and
' ParseXmlElement must agree on the attribute names and on the functions child element for a role
' to survive a round trip.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Providers
Imports System.Drawing
Imports System.Xml

Namespace Model.Permission
    ''' <summary>
    ''' The debugger shows each role as its display name followed by its id and its type, so
    ''' instances of the many Role subclasses can be told apart in watch windows.
    ''' </summary>
    <DebuggerDisplay("{DisplayName}; RoleId-{RoleId}; RoleType-{RoleType}")>
    Public MustInherit Class Role
        Inherits GartaNiaObject


        ''' <summary>
        ''' Each concrete subclass returns its own fixed value. RoleTypeString and RoleTypeImage
        ''' branch on it, and the lazy Functions load passes it to the provider, so a subclass
        ''' missing from those Select Case blocks gets no label and the Empty image.
        ''' </summary>
        Public MustOverride ReadOnly Property RoleType As RoleType

#Region "Instance variables/properties"
        ''' <summary>
        ''' Upper bound for DisplayName length. The setter below stores a string of any length, so
        ''' the limit applies only where this constant is read.
        ''' </summary>
        Public Const DisplayNameMaxLength As Integer = 50

        Private _RoleId As Integer
        Private _DisplayName As String

        ''' <summary>
        ''' Upper bound for Description length. As with the display name, the Description setter
        ''' stores any length without checking this value.
        ''' </summary>
        Public Const DescriptionMaxLength As Integer = 50
        Private _Description As String

        ''' <summary>
        ''' Zero marks a role with no stored id. The Functions getter then builds an empty list
        ''' instead of asking the provider, and the instance methods pass this value straight
        ''' through to provider.Role.
        ''' </summary>
        Public Property RoleId() As Integer
            <DebuggerStepThrough()>
            Get
                Return _RoleId
            End Get
            <DebuggerStepThrough()>
            Set(ByVal value As Integer)
                _RoleId = value
            End Set
        End Property

        Public Property DisplayName As String
            <DebuggerStepThrough()>
            Get
                Return _DisplayName
            End Get
            <DebuggerStepThrough()>
            Set(ByVal value As String)
                _DisplayName = value
            End Set
        End Property

        Public Property Description As String
            <DebuggerStepThrough()>
            Get
                Return _Description
            End Get
            <DebuggerStepThrough()>
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property

        ''' <summary>
        ''' Backing field for a bitmap that callers set and read directly. It is not derived from
        ''' RoleType, unlike RoleTypeImage, so it stays Nothing until something assigns it.
        ''' </summary>
        Private _RoleType_Image16x16 As Bitmap

        ''' <summary>
        ''' Turns the subclass's RoleType into a localized label by looking up a fixed label key for
        ''' each supported type.
        ''' </summary>
        Public ReadOnly Property RoleTypeString As String
            <DebuggerStepThrough()>
            Get
                Dim roleTypeString_ As String
                ' Only six role types have a label here. For any other RoleType no branch runs,
                ' roleTypeString_ keeps its default of Nothing, and Nothing is returned.
                Select Case RoleType
                    Case RoleType.OrganizationalRole
                        roleTypeString_ = Label.GetLabel("@Role_Organizational")
                    Case RoleType.AdministrativeRole
                        roleTypeString_ = Label.GetLabel("@Role_Administrative")
                    Case RoleType.TemplateRole
                        ' The template role's label comes from an EditRole key, whereas the other
                        ' cases use Role_ or General_ keys.
                        roleTypeString_ = Label.GetLabel("@EditRole_TemplateRole")
                    Case RoleType.AddressBookRole
                        roleTypeString_ = Label.GetLabel("@Role_AddressBookRole")
                    Case RoleType.AgendaRole
                        roleTypeString_ = Label.GetLabel("@Role_AgendaRole")
                    Case RoleType.MetaformFieldRole
                        roleTypeString_ = Label.GetLabel("@General_MetaformFieldRole")
                End Select
                Return roleTypeString_
            End Get
        End Property

        ''' <summary>
        ''' Computed on every read from the subclass's RoleType through the shared GetRoleTypeImage,
        ''' so it never disagrees with RoleType and holds no state.
        ''' </summary>
        Public ReadOnly Property RoleTypeImage As Images
            <DebuggerStepThrough()>
            Get
                Return GetRoleTypeImage(RoleType)
            End Get
        End Property

        ''' <summary>
        ''' Independent of RoleTypeImage: this property only returns whatever bitmap was last
        ''' assigned.
        ''' </summary>
        Public Property RoleType_Image16x16() As Bitmap
            <DebuggerStepThrough()>
            Get
                Return _RoleType_Image16x16
            End Get
            <DebuggerStepThrough()>
            Set(ByVal value As Bitmap)
                _RoleType_Image16x16 = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing here means the list has not been loaded yet. ToXml and ParseXmlElement read and
        ''' write this field directly, so serializing a role never triggers a provider call.
        ''' </summary>
        Private _Functions As GartaNiaObjectList(Of [Function])

        Public Property Functions As GartaNiaObjectList(Of [Function])
            <DebuggerStepThrough()>
            Get
                ' Lazy load on first read. For example, with RoleId 12 and nothing cached,
                ' LoadFunctionsInRole(12, RoleType) is called once, and later reads return that
                ' cached list.
                If _Functions Is Nothing And RoleId > 0 Then
                    _Functions = LoadFunctionsInRole(RoleId, RoleType)
                ElseIf _Functions Is Nothing And RoleId = 0 Then
                    _Functions = New GartaNiaObjectList(Of [Function])
                End If

                ' The same list instance is returned on every later read, so changes made to it
                ' stay visible through this property until the setter replaces it.
                Return _Functions
            End Get
            <DebuggerStepThrough()>
            Set(ByVal value As GartaNiaObjectList(Of [Function]))
                ' Assigning Nothing clears the cache. The next read then loads again from the
                ' provider when RoleId is positive.
                _Functions = value
            End Set
        End Property

        Private _IsPermissionLocked As Boolean
        ''' <summary>
        ''' This value is true if the role may not 
        ''' be modified by mapping
        ''' </summary>
        Public Property IsPermissionLocked As Boolean
            <DebuggerStepThrough()>
            Get
                Return _IsPermissionLocked
            End Get
            <DebuggerStepThrough()>
            Set(ByVal value As Boolean)
                _IsPermissionLocked = value
            End Set
        End Property
#End Region

#Region "Create new role object"
        ''' <summary>
        ''' Friend scope limits construction to this assembly. Subclasses pass their provider up to
        ''' GartaNiaObject, and CreateByRoleType and FromXml choose which subclass to build.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)

        End Sub
#End Region

#Region "Load data"
        ''' <summary>
        ''' Loads all functions which currentUser has access 
        ''' to and which is in role 
        ''' </summary>
        ''' <param name="roleId">roleId</param>
        ''' <remarks>Use the return value to change functions in role</remarks>
        Public Function LoadFunctionsInRole(ByVal roleId As Integer, ByVal type As RoleType) As GartaNiaObjectList(Of [Function])

            ' Uses this role's own Provider, but takes the role id and type as arguments rather
            ' than reading this role's fields. The Functions getter calls it with this role's
            ' RoleId and RoleType.
            Return Provider.Role.LoadFunctionsInRole(roleId, type)

        End Function

        ''' <summary>
        ''' Loads all functions which currentUser has access 
        ''' to and which is in role 
        ''' </summary>
        ''' <param name="provider">provider</param>
        ''' <param name="roleId">roleId</param>
        ''' <remarks>Use the return value to change functionsInRole</remarks>
        Public Shared Function LoadFunctionsInRole(ByVal provider As Provider,
                                                   ByVal roleId As Integer, ByVal type As RoleType) As GartaNiaObjectList(Of [Function])
            ' Makes the same provider.Role call as the instance overload, for callers that hold a
            ' provider but no Role object. A Nothing provider fails at once with
            ' ArgumentNullException naming the parameter.
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadFunctionsInRole(roleId, type)
        End Function

        ''' <summary>
        ''' Loads all roles. This is for admin-users
        ''' </summary>
        ''' <returns>GartaNiaObjectList(Of Role).
        ''' Does not load the functions inside the role.
        ''' </returns>
        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of Role)
            ' Like every shared loader that follows, it rejects a Nothing provider before touching
            ' provider.Role. Otherwise it returns the provider's list as it comes, without
            ' functions per the summary.
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Dim selfFilledRet As New GartaNiaObjectList(Of Role)
            Return provider.Role.LoadAll()
        End Function

        ''' <summary>
        ''' Each typed loader returns a list of one concrete subclass, so callers can use subclass
        ''' members without casting from Role.
        ''' </summary>
        Public Shared Function LoadAllOrganizationalRoles(ByVal provider As Provider) As GartaNiaObjectList(Of OrganizationalRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllOrganizationalRoles()
        End Function

        ''' <summary>
        ''' Differs from LoadAllOrganizationalRoles only in which provider method it calls. Which
        ''' roles count as allowed is decided inside provider.Role.
        ''' </summary>
        Public Shared Function LoadAllAllowedOrganizationalRoles(ByVal provider As Provider) As GartaNiaObjectList(Of OrganizationalRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllAllowedOrganizationalRoles()
        End Function

        Public Shared Function LoadAllAdministrativeRoles(ByVal provider As Provider) As GartaNiaObjectList(Of AdministrativeRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllAdministrativeRoles()
        End Function

        Public Shared Function LoadAllTemplateRoles(ByVal provider As Provider) As GartaNiaObjectList(Of TemplateRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllTemplateRoles()
        End Function

        ''' <summary>
        ''' ABRole is the class that CreateByRoleType builds for RoleType.AddressBookRole.
        ''' </summary>
        Public Shared Function LoadAllABRoles(ByVal provider As Provider) As GartaNiaObjectList(Of ABRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllABRoles()
        End Function

        Public Shared Function LoadAllCustomSendToRoles(ByVal provider As Provider) As GartaNiaObjectList(Of CustomSendToRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllCustomSendToRoles()
        End Function

        Public Shared Function LoadAllProjectTypeRoles(ByVal provider As Provider) As GartaNiaObjectList(Of ProjectTypeRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllProjectTypeRoles()
        End Function

        Public Shared Function LoadAllDocumentTypeRoles(ByVal provider As Provider) As GartaNiaObjectList(Of DocumentTypeRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllDocumentTypeRoles()
        End Function

        Public Shared Function LoadAllDocumentFlowTypeRoles(ByVal provider As Provider) As GartaNiaObjectList(Of DocumentFlowTypeRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllDocumentFlowTypeRoles()
        End Function

        Public Shared Function LoadAllMailListNotificaitonAtArrivalRoles(ByVal provider As Provider) As GartaNiaObjectList(Of MailListNotificationAtArrivalRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllMailListNotificationAtArrivalRoles()
        End Function

        Public Shared Function LoadAllExternalPublishSiteRoles(ByVal provider As Provider) As GartaNiaObjectList(Of ExternalPublishSiteRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllExternalPublishSiteRoles()
        End Function

        Public Shared Function LoadAllNoteProfileRoles(ByVal provider As Provider) As GartaNiaObjectList(Of NoteProfileRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllNoteProfileRoles()
        End Function

        Public Shared Function LoadAllAutomaticFileCreationRoles(ByVal provider As Provider) As GartaNiaObjectList(Of AutomaticFileCreationRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllAutomaticFileCreationRoles()
        End Function

        Public Shared Function LoadAllFavouriteRoles(ByVal provider As Provider) As GartaNiaObjectList(Of FavouriteRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllFavouriteRoles()
        End Function

        Public Shared Function LoadAllSubjectRoles(ByVal provider As Provider) As GartaNiaObjectList(Of SubjectRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllSubjectRoles()
        End Function

        Public Shared Function LoadAllAccountRoles(ByVal provider As Provider) As GartaNiaObjectList(Of AccountRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllAccountRoles()
        End Function

        Public Shared Function LoadAllAgendaRoles(ByVal provider As Provider) As GartaNiaObjectList(Of AgendaRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllAgendaRoles()
        End Function

        Public Shared Function LoadAllMetaformFieldRoles(ByVal provider As Provider) As GartaNiaObjectList(Of MetaformFieldRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllMetaformFieldRoles()
        End Function

        ''' <summary>
        ''' Unlike the other loaders, the result depends on a committee id and a user id, both
        ''' passed to the provider unchanged.
        ''' </summary>
        Public Shared Function LoadAllowedAgendaRoles(ByVal provider As Provider, commiteeId As Integer, userId As Integer) As GartaNiaObjectList(Of AgendaRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Role.LoadAllowedAgendaRoles(commiteeId, userId)
        End Function

        Public Shared Function LoadAllDocumentBoxSenderSystemRoles(ByVal provider As Provider) As GartaNiaObjectList(Of DocumentBoxSenderSystemRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllDocumentBoxSenderSystemRoles()
        End Function
#End Region

#Region "Save data"
        ''' <summary>
        ''' Hands the whole object to provider.Role.Save. The integer result is returned unchanged,
        ''' and RoleId is not updated here, so a caller that needs the stored value must read it
        ''' from the return.
        ''' </summary>
        Public Function Save() As Integer
            Return Provider.Role.Save(Me)
        End Function

        ''' <summary>
        ''' Saves a function in a role
        ''' </summary>
        ''' <param name="functionId">functionId</param>
        Public Sub SaveFunction(ByVal functionId As Integer)
            ' Writes the link through the provider using the current RoleId. A cached Functions
            ' list is not touched, so it keeps whatever it held before this call.
            Provider.Role.SaveFunction(functionId, RoleId)
        End Sub

        ''' <summary>
        ''' Removes a function from a role
        ''' </summary>
        ''' <param name="functionId">functionId</param>
        Public Sub RemoveFunction(ByVal functionId As Integer)
            ' Removes the link through the provider for the current RoleId. As with SaveFunction,
            ' the cached Functions list is left as it was.
            Provider.Role.RemoveFunction(functionId, RoleId)
        End Sub

        Public Sub Delete()
            ' Deletes by RoleId only. This object keeps its fields and cached functions after the
            ' call.
            Provider.Role.Delete(RoleId)
        End Sub

        ''' <summary>
        ''' Deletes by id without needing a loaded Role object, after the same provider null check
        ''' used by the other shared methods.
        ''' </summary>
        Public Shared Sub Delete(ByVal provider As Provider, ByVal roleId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            provider.Role.Delete(roleId)
        End Sub
#End Region

#Region "Reload data"
        ''' <summary>
        ''' The override has an empty body, so calling Reload leaves the fields and any cached
        ''' function list exactly as they were.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub
#End Region

#Region "Load data"
        ''' <summary>
        ''' loadFunctions defaults to False and is passed to the provider, which decides whether the
        ''' returned role arrives with its functions filled in.
        ''' </summary>
        Public Shared Function LoadByRoleId(ByVal provider As Provider, ByVal roleId As Integer,
                                            Optional ByVal loadFunctions As Boolean = False) As Role

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadByRoleId(roleId, loadFunctions)

        End Function

        ''' <summary>
        ''' Check if a role is bound to an organizational role
        ''' </summary>
        ''' <param name="provider">provider</param>
        ''' <param name="roleId">roleId</param>
        ''' <returns>False if not, true if yes</returns>
        Public Shared Overloads Function CheckDependence(ByVal provider As Provider,
                                                         ByVal roleId As Integer) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' The dependence lookup is done entirely by provider.Role for the given id. Nothing on
            ' a Role instance is read or changed.
            Return provider.Role.CheckDependence(roleId)
        End Function
#End Region

#Region "Check name and dependence"
        ''' <summary>
        ''' Checks a rolename excluding this
        ''' role. Call this when editing a 
        ''' role name
        ''' </summary>
        ''' <param name="provider">provider</param>
        ''' <param name="roleId">roleId. When creating a new role this is 0</param>
        ''' <param name="name">Role name</param>
        ''' <returns>True if name already exists</returns>
        Public Shared Overloads Function CheckName(ByVal provider As Provider, ByVal roleId As Integer, ByVal name As String) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' The provider compares the name against stored roles while excluding roleId. A True
            ' result therefore means another role already uses the name.
            Return provider.Role.CheckName(roleId, name)
        End Function
#End Region

#Region "Load OrganizationalRoleRole"
        ''' <summary>
        ''' Returns the OrganizationalRoleRole list from the provider method
        ''' LoadAllOrganizationalRoleRoles, after the usual null check.
        ''' </summary>
        Public Shared Function LoadAllOrganizationalRoletRoles(ByVal provider As Provider) As GartaNiaObjectList(Of OrganizationalRoleRole)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Role.LoadAllOrganizationalRoleRoles()
        End Function
#End Region

#Region "Role type images"

        ''' <summary>
        ''' Maps six role types to fixed 16x16 or other images. Shared, so callers can get an icon
        ''' from a bare RoleType without building a role.
        ''' </summary>
        Public Shared Function GetRoleTypeImage(ByVal roleType As RoleType) As Images
            ' Starts from Images.Empty, so any type not listed below, for example FavouriteRole,
            ' yields Empty rather than Nothing or an error.
            Dim image As Images = Images.Empty
            Select Case roleType
                Case RoleType.AddressBookRole
                    image = Images.AddressBook_16x16
                Case RoleType.AdministrativeRole
                    image = Images.AdministrativeRole_16x16
                Case RoleType.OrganizationalRole
                    image = Images.OrganizationalRole_16x16
                Case RoleType.TemplateRole
                    image = Images.TemplateRole_16x16
                Case RoleType.AgendaRole
                    image = Images.Committee_Role
                Case RoleType.MetaformFieldRole
                    image = Images.MetaForm
            End Select

            Return image
        End Function
#End Region

#Region "Xml methods"

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            ' The base class supplies the element, and this override only adds the Role attributes
            ' to it. FromXml later relies on that element's name to choose the subclass.
            Dim elem As XmlElement = MyBase.ToXml(parentElement)

            ' These attribute names must match the ones read back in ParseXmlElement; renaming one
            ' on either side alone loses that value on reload.
            SetAttribute(elem, "roleId", RoleId)
            SetAttribute(elem, "displayName", DisplayName)
            SetAttribute(elem, "description", Description)
            SetAttribute(elem, "isPermissionLocked", IsPermissionLocked)

            ' Functions are written only when already loaded, using the field rather than the
            ' property to avoid a provider call. A role read back without a functions child keeps
            ' _Functions as Nothing and loads lazily later.
            If _Functions IsNot Nothing Then
                _Functions.ToXml(elem, "functions")
            End If


            Return elem
        End Function

        ''' <summary>
        ''' Rebuilds a role from XML by matching the element name to a subclass type name, then
        ''' copying the common fields through ParseXmlElement.
        ''' </summary>
        Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As Role
            ' currentElement must not be Nothing, since its Name is read before anything else. For
            ' example, an element named AgendaRole creates an AgendaRole.
            Dim objectType As String = currentElement.Name

            Dim ret As Role
            Select Case objectType
                Case GetType(OrganizationalRole).Name
                    ret = New OrganizationalRole(provider)
                Case GetType(AdministrativeRole).Name
                    ret = New AdministrativeRole(provider)
                Case GetType(TemplateRole).Name
                    ret = New TemplateRole(provider)
                Case GetType(CustomSendToRole).Name
                    ret = New CustomSendToRole(provider)
                Case GetType(ProjectTypeRole).Name
                    ret = New ProjectTypeRole(provider)
                Case GetType(SavedSearchRole).Name
                    ret = New SavedSearchRole(provider)
                Case GetType(SearchResultViewRole).Name
                    ret = New SearchResultViewRole(provider)
                ' An address book role's element is matched by the class name ABRole, not by the
                ' RoleType member name AddressBookRole.
                Case GetType(ABRole).Name
                    ret = New ABRole(provider)
                Case GetType(ExternalPublishSiteRole).Name
                    ret = New ExternalPublishSiteRole(provider)
                Case GetType(WorkflowRole).Name
                    ret = New WorkflowRole(provider)
                Case GetType(FavouriteTabRole).Name
                    ret = New FavouriteTabRole(provider)
                Case GetType(AutomaticFileCreationRole).Name
                    ret = New AutomaticFileCreationRole(provider)
                Case GetType(ExtendedOverwriteRole).Name
                    ret = New ExtendedOverwriteRole(provider)
                Case GetType(NoteProfileRole).Name
                    ret = New NoteProfileRole(provider)
                Case GetType(DocumentTypeRole).Name
                    ret = New DocumentTypeRole(provider)
                Case GetType(DocumentFlowTypeRole).Name
                    ret = New DocumentFlowTypeRole(provider)
                Case GetType(ExplorerViewRole).Name
                    ret = New ExplorerViewRole(provider)
                Case GetType(SharedLMLRole).Name
                    ret = New SharedLMLRole(provider)
                Case GetType(FavouriteRole).Name
                    ret = New FavouriteRole(provider)
                Case GetType(SubjectRole).Name
                    ret = New SubjectRole(provider)
                Case GetType(AccountRole).Name
                    ret = New AccountRole(provider)
                Case GetType(OrganizationalRoleRole).Name
                    ret = New OrganizationalRoleRole(provider)
                Case GetType(AgendaRole).Name
                    ret = New AgendaRole(provider)
                Case GetType(FavouriteTabViewRole).Name
                    ret = New FavouriteTabViewRole(provider)
                Case GetType(ReportRole).Name
                    ret = New ReportRole(provider)
                Case GetType(WebNavigationRole).Name
                    ret = New WebNavigationRole(provider)
                Case GetType(DocumentBoxSenderSystemRole).Name
                    ret = New DocumentBoxSenderSystemRole(provider)
                Case GetType(DigitalPostSenderSystemRole).Name
                    ret = New DigitalPostSenderSystemRole(provider)
                Case GetType(DigitalPostReceiverSystemRole).Name
                    ret = New DigitalPostReceiverSystemRole(provider)
                Case GetType(MailingListRole).Name
                    ret = New MailingListRole(provider)
                Case GetType(MailingListDistributeRole).Name
                    ret = New MailingListDistributeRole(provider)
                Case GetType(MetaformFieldRole).Name
                    ret = New MetaformFieldRole(provider)
                Case GetType(MailListNotificationAtArrivalRole).Name
                    ret = New MailListNotificationAtArrivalRole(provider)
                ' An unrecognized element name is reported through LogException. If that call
                ' returns, FromXml returns Nothing and skips ParseXmlElement.
                Case Else
                    Const MSG = "Not implemented case in method Role.FromXml"
                    LogException.ThrowDebugExceptionFromClient(provider, MSG, False)
                    Return Nothing
            End Select

            ' Runs only after a concrete subclass exists, so the common fields are filled the same
            ' way for every role type.
            ParseXmlElement(provider, currentElement, ret)
            Return ret
        End Function

        ''' <summary>
        ''' Copies the common attributes onto an already created role and does nothing when role is
        ''' Nothing. The reference is never reassigned, so ByRef has no effect on the caller's
        ''' variable.
        ''' </summary>
        Protected Overloads Shared Sub ParseXmlElement(provider As Provider, currentElement As XmlElement, ByRef role As Role)
            If role IsNot Nothing Then
                ' Reads the same attribute names that ToXml writes. How a missing attribute is
                ' turned into a value is left to the inherited GetInteger, GetString and
                ' GetBoolean helpers.
                role.RoleId = GetInteger(currentElement, "roleId")
                role.DisplayName = GetString(currentElement, "displayName")
                role.Description = GetString(currentElement, "description")
                role.IsPermissionLocked = GetBoolean(currentElement, "isPermissionLocked")

                ' The functions child is optional. When it is absent, _Functions is left as
                ' Nothing so the Functions getter can load it from the provider on first read.
                If currentElement("functions") IsNot Nothing Then
                    ' The list is rebuilt through provider.Function, not provider.Role, so
                    ' provider must be non-Nothing whenever a functions child is present.
                    role._Functions = GartaNiaObjectList(Of [Function]).FromXml(provider.Function, currentElement, "functions")
                End If


            End If

        End Sub
#End Region

#Region "CreateByRoleType"

        ''' <summary>
        ''' Factory that creates an empty role of the concrete class for a RoleType. It is the
        ''' counterpart of FromXml for callers that start from an enum value instead of XML.
        ''' </summary>
        Public Shared Function CreateByRoleType(ByVal provider As Provider, ByVal roleType As RoleType) As Role
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Dim roleTypeObject As Role
            Select Case roleType
                Case RoleType.OrganizationalRole
                    roleTypeObject = New OrganizationalRole(provider)
                Case RoleType.AdministrativeRole
                    roleTypeObject = New AdministrativeRole(provider)
                ' The enum member AddressBookRole maps to the class ABRole, the same class FromXml
                ' matches by name.
                Case RoleType.AddressBookRole
                    roleTypeObject = New ABRole(provider)
                Case RoleType.TemplateRole
                    roleTypeObject = New TemplateRole(provider)
                Case RoleType.CustomSendToRole
                    roleTypeObject = New CustomSendToRole(provider)
                Case RoleType.ProjectTypeRole
                    roleTypeObject = New ProjectTypeRole(provider)
                Case RoleType.SavedSearchRole
                    roleTypeObject = New SavedSearchRole(provider)
                Case RoleType.SearchResultViewRole
                    roleTypeObject = New SearchResultViewRole(provider)
                Case RoleType.ExternalPublishSiteRole
                    roleTypeObject = New ExternalPublishSiteRole(provider)
                Case RoleType.WorkflowRole
                    roleTypeObject = New WorkflowRole(provider)
                Case RoleType.FavouriteTabRole
                    roleTypeObject = New FavouriteTabRole(provider)
                Case RoleType.AutomaticFileCreationRole
                    roleTypeObject = New AutomaticFileCreationRole(provider)
                Case RoleType.ExtendedOverwriteRole
                    roleTypeObject = New ExtendedOverwriteRole(provider)
                Case RoleType.NoteProfileRole
                    roleTypeObject = New NoteProfileRole(provider)
                Case RoleType.DocumentTypeRole
                    roleTypeObject = New DocumentTypeRole(provider)
                Case RoleType.DocumentFlowTypeRole
                    roleTypeObject = New DocumentFlowTypeRole(provider)
                Case RoleType.ExplorerViewRole
                    roleTypeObject = New ExplorerViewRole(provider)
                Case RoleType.SharedLMLRole
                    roleTypeObject = New SharedLMLRole(provider)
                Case RoleType.FavouriteRole
                    roleTypeObject = New FavouriteRole(provider)
                Case RoleType.SubjectRole
                    roleTypeObject = New SubjectRole(provider)
                Case RoleType.AccountRole
                    roleTypeObject = New AccountRole(provider)
                Case RoleType.OrganizationalRoleRole
                    roleTypeObject = New OrganizationalRoleRole(provider)
                Case RoleType.AgendaRole
                    roleTypeObject = New AgendaRole(provider)
                Case RoleType.FavouriteTabViewRole
                    roleTypeObject = New FavouriteTabViewRole(provider)
                Case RoleType.ReportRole
                    roleTypeObject = New ReportRole(provider)
                Case RoleType.WebNavigationRole
                    roleTypeObject = New WebNavigationRole(provider)
                Case RoleType.DocumentBoxSenderSystemRole
                    roleTypeObject = New DocumentBoxSenderSystemRole(provider)
                Case RoleType.DigitalPostSenderSystemRole
                    roleTypeObject = New DigitalPostSenderSystemRole(provider)
                Case RoleType.DigitalPostReceiverSystemRole
                    roleTypeObject = New DigitalPostReceiverSystemRole(provider)
                Case RoleType.MetaformFieldRole
                    roleTypeObject = New MetaformFieldRole(provider)
                Case RoleType.MailingListRole
                    roleTypeObject = New MailingListRole(provider)
                Case RoleType.MailListNotificationAtArrivalRole
                    roleTypeObject = New MailListNotificationAtArrivalRole(provider)
                ' The enum member here is MailingListDistribute, without the Role suffix, yet it
                ' still produces a MailingListDistributeRole.
                Case RoleType.MailingListDistribute
                    roleTypeObject = New MailingListDistributeRole(provider)
                Case Else
                    Const MSG = "Debug exception (XYZ): Not implemented case in method CreateByRoleType for roleType {0}"
                    ' The message includes the numeric value of roleType, for example 99, because
                    ' CInt is applied before formatting. If this call returns, roleTypeObject was
                    ' never assigned and Nothing is returned.
                    LogException.ThrowDebugExceptionFromClient(provider, String.Format(MSG, CInt(roleType)) & vbNewLine & "See ..\GartaNia\Fundamentals\Model\Permission\Role.vb", False)
            End Select

            Return roleTypeObject
        End Function
#End Region

    End Class
End Namespace
