' Carries out the role data operations of the base Providers.Role class by sending each one to a
' remote service through the provider given at construction. Each overriding method builds a
' Provider.Request, adds named parameters, and calls Execute with the Job value that names the
' operation. It then turns the Response into its result. Reads test ServerReturnedNull first and
' return Nothing; otherwise they parse the reply XML. Subtype list loaders parse into base Role
' objects and copy them into a list of the requested subtype. Save and the two checks convert the
' reply text with CInt or CBool. The class keeps no state of its own besides that provider.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Permission

Namespace Model.Providers.WebService
''' <summary>
''' Declares no fields and reaches the service only through the provider reference held by its base
''' class, so every call makes a new round trip and nothing is cached between calls.
''' </summary>
Public Class Role
    Inherits Providers.Role
    ''' <summary>
    ''' The provider is stored by the base constructor and read back through the inherited Provider
    ''' member. WebServiceProvider depends on that stored reference being of the type it casts to.
    ''' </summary>
    Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Gives typed access to Execute, which the inherited reference does not expose by itself.
    ''' Every operation below goes through this property rather than touching the base member
    ''' directly.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider() As Provider
        Get
            ' CType is a checked conversion: if the stored reference is of another type, it raises
            ' InvalidCastException at the first service call.
            Return CType(Provider, Provider)
        End Get
    End Property
    ''' <summary>
    ''' Fetches a single role by id. loadFunctions defaults to False and is forwarded unchanged as a
    ''' request parameter of the same name.
    ''' </summary>
    Public Overrides Function LoadByRoleId(ByVal roleId As Integer, Optional ByVal loadFunctions As Boolean = False) As GartaNia.Fundamentals.Model.Permission.Role
        Dim request As New Provider.Request
        ' Both values are added as their native Integer and Boolean, whereas Delete and the
        ' function methods call ToString on their ids before adding them under the same keys.
        request.Parameters.Add("roleId", roleId)
        request.Parameters.Add("loadFunctions", loadFunctions)

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadByRoleId, request)

        ' A null reply reaches the caller as Nothing, so callers must test the result before they
        ' read any member of it.
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        ' Unlike the list loaders, this method builds the role from the reply as an XmlElement,
        ' and FromXml receives the provider itself rather than Provider.Role.
        Return Fundamentals.Model.Permission.Role.FromXml(Me.Provider, response.ToXmlElement())
    End Function

    ''' <summary>
    ''' Sends the whole role serialised by ToXmlString under the single key "role", and returns the
    ''' integer the service answers with.
    ''' </summary>
    Public Overrides Function Save(ByVal role As GartaNia.Fundamentals.Model.Permission.Role) As Integer
        Dim request As New Provider.Request
        request.Parameters.Add("role", role.ToXmlString)

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_Save, request)
        ' CInt parses the reply text: "42" gives 42, "42.6" rounds to 43, and non-numeric text
        ' raises InvalidCastException. This method makes no ServerReturnedNull test, so the reply
        ' is expected to hold a number.
        Return CInt(response.ToString())
    End Function

    ''' <summary>
    ''' The reply is not read at all, so the caller learns of a failed delete only if Execute itself
    ''' raises an exception.
    ''' </summary>
    Public Overrides Sub Delete(ByVal roleId As Integer)
        Dim request As New Provider.Request
        ' The id is sent as text here, while LoadByRoleId sends it as an Integer under the same
        ' key.
        request.Parameters.Add("roleId", roleId.ToString)

        WebServiceProvider.Execute(Enums.Job.Role_Delete, request)
    End Sub

    ''' <summary>
    ''' Returns every organizational role as a list typed to OrganizationalRole, or Nothing when the
    ''' server replies with null.
    ''' </summary>
    Public Overrides Function LoadAllOrganizationalRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.OrganizationalRole)
        ' No parameters are added. The Job value alone selects the query, a pattern shared by
        ' every parameterless LoadAll method in this class.
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllOrganizationalRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        ' The two lists have different element types: the reply is always parsed as base Role
        ' objects, and the typed list is what the caller receives.
        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.OrganizationalRole)
        ' The parse uses the generic Role parser and Me.Provider.Role, the same call every subtype
        ' loader makes. The subtype list therefore only ever receives what that parser produced.
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        ' Copies the items in the order FromXmlString yields them, so the caller sees the reply's
        ' order. The loop needs FromXmlString to return a list, because enumerating Nothing raises
        ' NullReferenceException.
        For Each item As Fundamentals.Model.Permission.Role In list
            ' Each item is passed, still typed as the base Role, to the Add method of the
            ' OrganizationalRole list.
            olist.Add(item)
        Next
        Return olist
    End Function
    ''' <summary>
    ''' Uses the same parsing and copying as LoadAllOrganizationalRoles but a separate Job, so which
    ''' roles count as allowed is settled by the service; no user or other context is sent from
    ''' here.
    ''' </summary>
    Public Overrides Function LoadAllAllowedOrganizationalRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.OrganizationalRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllAllowedOrganizationalRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If
        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.OrganizationalRole)
        ' Parsing runs only after the null test above, so FromXmlString never receives the text of
        ' a null reply.
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function

    ''' <summary>
    ''' Returns Nothing on a null reply. Otherwise it returns a new AdministrativeRole list, not the
    ''' parsed list itself; the items are the same objects in both.
    ''' </summary>
    Public Overrides Function LoadAllAdministrativeRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.AdministrativeRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllAdministrativeRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If
        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        ' Here the target list is created after parsing rather than before, which makes no
        ' difference because copying starts only once both lists exist.
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.AdministrativeRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function
    ''' <summary>
    ''' Nothing means the server replied with null. A non-null reply yields a new TemplateRole list,
    ''' which may hold no items.
    ''' </summary>
    Public Overrides Function LoadAllTemplateRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.TemplateRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllTemplateRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If
        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.TemplateRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function
    ''' <summary>
    ''' Loads roles of the ABRole subtype through the Role_LoadAllABRoles job, with no request
    ''' parameters.
    ''' </summary>
    Public Overrides Function LoadAllABRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.ABRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllABRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.ABRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function

    ''' <summary>
    ''' The request carries no parameters, so this Job enum value is the only thing that tells the
    ''' service to answer with custom send-to roles.
    ''' </summary>
    Public Overrides Function LoadAllCustomSendToRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.CustomSendToRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllCustomSendToRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.CustomSendToRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function
    ''' <summary>
    ''' Project type roles, in the same order as the reply XML, since the typed list is filled item
    ''' by item from the parsed base list.
    ''' </summary>
    Public Overrides Function LoadAllProjectTypeRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.ProjectTypeRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllProjectTypeRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.ProjectTypeRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function
    ''' <summary>
    ''' Document type roles. The returned list holds the same objects the parser created, not
    ''' copies, so changes to an item are visible through both lists.
    ''' </summary>
    Public Overrides Function LoadAllDocumentTypeRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.DocumentTypeRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllDocumentTypeRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.DocumentTypeRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function
    ''' <summary>
    ''' The compiler cannot catch a wrong Job constant here: every role reply goes through the same
    ''' Role parser, and the declared result type does not depend on which Job was sent.
    ''' </summary>
    Public Overrides Function LoadAllDocumentFlowTypeRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.DocumentFlowTypeRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllDocumentFlowTypeRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.DocumentFlowTypeRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function
    ''' <summary>
    ''' Saved search roles, loaded without arguments. Nothing is cached, so repeated calls each
    ''' contact the service again.
    ''' </summary>
    Public Overrides Function LoadAllSavedSearchRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.SavedSearchRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllSavedSearchRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.SavedSearchRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function
    ''' <summary>
    ''' Search result view roles. Both lists are local to the call, so calls on one instance share
    ''' nothing except the provider.
    ''' </summary>
    Public Overrides Function LoadAllSearchResultViewRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.SearchResultViewRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllSearchResultViewRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.SearchResultViewRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function
    ''' <summary>
    ''' Workflow roles under the same null contract as the other loaders: callers that iterate the
    ''' result directly need to test it for Nothing first.
    ''' </summary>
    Public Overrides Function LoadAllWorkflowRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.WorkflowRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllWorkflowRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.WorkflowRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function
    ''' <summary>
    ''' Favourite tab roles. LoadAllFavouriteTabViewRoles further down uses a different Job and list
    ''' type, so the two results are not interchangeable.
    ''' </summary>
    Public Overrides Function LoadAllFavouriteTabRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.FavouriteTabRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllFavouriteTabRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.FavouriteTabRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function
    ''' <summary>
    ''' Report roles. The reply is passed to FromXmlString as a string, whereas LoadByRoleId reads
    ''' it through ToXmlElement.
    ''' </summary>
    Public Overrides Function LoadAllReportRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.ReportRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllReportRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.ReportRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function

    ''' <summary>
    ''' The return type is written without a namespace and resolves through the Permission import at
    ''' the top, while the list built inside uses the full name. The method compiles only because
    ''' both name the same type.
    ''' </summary>
    Public Overrides Function LoadAllFavouriteTabViewRoles() As GartaNiaObjectList(Of FavouriteTabViewRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllFavouriteTabViewRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.FavouriteTabViewRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function

    ''' <summary>
    ''' External publish site roles, with the short type name in the signature resolved the same way
    ''' as in the method above.
    ''' </summary>
    Public Overrides Function LoadAllExternalPublishSiteRoles() As GartaNiaObjectList(Of ExternalPublishSiteRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllExternalPublishSiteRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.ExternalPublishSiteRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function

    ''' <summary>
    ''' Note profile roles through the Role_LoadAllNoteProfileRoles job. A null reply gives Nothing;
    ''' otherwise a fresh NoteProfileRole list is returned.
    ''' </summary>
    Public Overrides Function LoadAllNoteProfileRoles() As GartaNiaObjectList(Of NoteProfileRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllNoteProfileRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.NoteProfileRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function

    ''' <summary>
    ''' Automatic file creation roles. Only the Job constant and the target list type distinguish
    ''' this loader from its neighbours.
    ''' </summary>
    Public Overrides Function LoadAllAutomaticFileCreationRoles() As GartaNiaObjectList(Of AutomaticFileCreationRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllAutomaticFileCreationRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.AutomaticFileCreationRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function
    ''' <summary>
    ''' Explorer view roles, built from the same Role parser output as every other subtype loader.
    ''' </summary>
    Public Overrides Function LoadAllExplorerViewRoles() As GartaNiaObjectList(Of ExplorerViewRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllExplorerViewRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.ExplorerViewRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function

    ''' <summary>
    ''' Loads SharedLMLRole objects through the Role_LoadAllSharedLMLRoles job and copies them from
    ''' the parsed base list.
    ''' </summary>
    Public Overrides Function LoadAllSharedLMLRoles() As GartaNiaObjectList(Of SharedLMLRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllSharedLMLRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.SharedLMLRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function

    ''' <summary>
    ''' Lists the functions attached to one role. The role kind travels alongside the id, so the
    ''' same id can be queried under different RoleType values.
    ''' </summary>
    Public Overrides Function LoadFunctionsInRole(ByVal roleId As Integer, ByVal type As RoleType) As GartaNiaObjectList(Of Fundamentals.Model.Permission.Function)
        Dim request As New Provider.Request
        request.Parameters.Add("roleId", roleId)
        ' RoleType is sent as its underlying integer, so renumbering the enum members would change
        ' what the service receives for the same member name.
        request.Parameters.Add("type", CInt(type))

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadFunctionsInRole, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim [function] As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Function)
        ' Parsed with Me.Provider.Function instead of the role provider. The result is returned as
        ' parsed, with no subtype copy.
        [function] = GartaNiaObjectList(Of Fundamentals.Model.Permission.Function).FromXmlString(Me.Provider.Function, response.ToString)
        Return [function]
    End Function
    ''' <summary>
    ''' Links a function to a role. Both ids are sent as text, and the reply is ignored, so the
    ''' caller learns of a failure only if Execute raises one.
    ''' </summary>
    Public Overrides Sub SaveFunction(ByVal functionId As Integer, ByVal roleId As Integer)
        Dim request As New Provider.Request
        request.Parameters.Add("functionId", functionId.ToString)
        request.Parameters.Add("roleId", roleId.ToString)

        WebServiceProvider.Execute(Enums.Job.Role_SaveFunction, request)
    End Sub

    ''' <summary>
    ''' Takes the same two parameters as SaveFunction; only the Job constant decides that the link
    ''' is removed rather than added.
    ''' </summary>
    Public Overrides Sub RemoveFunction(ByVal functionId As Integer, ByVal roleId As Integer)
        Dim request As New Provider.Request
        request.Parameters.Add("functionId", functionId.ToString)
        request.Parameters.Add("roleId", roleId.ToString)

        WebServiceProvider.Execute(Enums.Job.Role_RemoveFunction, request)
    End Sub

    ''' <summary>
    ''' Sends the id as text and converts the reply to a Boolean; what True signifies is defined by
    ''' the service.
    ''' </summary>
    Public Overrides Function CheckDependence(roleId As Integer) As Boolean
        Dim request As New Provider.Request
        request.Parameters.Add("roleId", roleId.ToString)

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_CheckDependence, request)

        ' CBool accepts "True" or "False" in any letter case, as well as numeric text, where "0"
        ' gives False and "1" gives True. Any other non-numeric text raises InvalidCastException,
        ' and no ServerReturnedNull test is made first.
        Return CBool(response.ToString)
    End Function

    ''' <summary>
    ''' The whole search query is serialised with ToXmlString, so every criterion the query object
    ''' writes into its XML reaches the service in one parameter.
    ''' </summary>
    Public Overrides Function LoadRolesForItem(ByVal searchQuery As Fundamentals.Model.Permission.RoleForItemSearchQuery) As GartaNiaObjectList(Of Fundamentals.Model.Permission.RoleForItemSearchEntry)
        Dim request As New Provider.Request
        request.Parameters.Add("searchQuery", searchQuery.ToXmlString)

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadRolesForItem, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        ' Entries are parsed with Me.Provider.RoleForItemSearchEntry and returned directly as
        ' search entries, not as Role objects.
        Return GartaNiaObjectList(Of Fundamentals.Model.Permission.RoleForItemSearchEntry).FromXmlString(Me.Provider.RoleForItemSearchEntry, response.ToString())
    End Function
    ''' <summary>
    ''' Sends the candidate name together with the role id and converts the reply with CBool, under
    ''' the same text rules as CheckDependence.
    ''' </summary>
    Public Overrides Function CheckName(roleId As Integer, name As String) As Boolean
        Dim request As New Provider.Request
        request.Parameters.Add("roleId", roleId.ToString)
        ' Unlike roleId, the name is added as a String without conversion.
        request.Parameters.Add("name", name)

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_CheckName, request)

        Return CBool(response.ToString)
    End Function

    ''' <summary>
    ''' Favourite roles via the Role_LoadAllFavouriteRoles job, parsed as base roles and copied into
    ''' a FavouriteRole list.
    ''' </summary>
    Public Overrides Function LoadAllFavouriteRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.FavouriteRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllFavouriteRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.FavouriteRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function

    ''' <summary>
    ''' Subject roles. As with every subtype loader, Nothing is returned only for a null reply,
    ''' never for a reply that lists no roles.
    ''' </summary>
    Public Overrides Function LoadAllSubjectRoles() As GartaNiaObjectList(Of SubjectRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllSubjectRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.SubjectRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function

    ''' <summary>
    ''' Account roles, loaded without parameters through Role_LoadAllAccountRoles.
    ''' </summary>
    Public Overrides Function LoadAllAccountRoles() As GartaNiaObjectList(Of AccountRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllAccountRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.AccountRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function

    ''' <summary>
    ''' Has its own Job and its own list type, separate from LoadAllOrganizationalRoles, even though
    ''' both results come from the same parser.
    ''' </summary>
    Public Overrides Function LoadAllOrganizationalRoleRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.OrganizationalRoleRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllOrganizationalRoleRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.OrganizationalRoleRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function

    ''' <summary>
    ''' Returns the parsed Role list directly without copying into a subtype list, so the items keep
    ''' whatever concrete type the parser gave them.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Permission.Role)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAll, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Return list
    End Function

    ''' <summary>
    ''' All agenda roles, with no parameters. LoadAllowedAgendaRoles below narrows the result by
    ''' committee and user.
    ''' </summary>
    Public Overrides Function LoadAllAgendaRoles() As GartaNiaObjectList(Of AgendaRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllAgendaRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.AgendaRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function

    ''' <summary>
    ''' Both ids are sent as Integers. The committee id goes under the key "committeeId", spelled
    ''' differently from the parameter name; the key is what the service receives, so it must keep
    ''' that spelling.
    ''' </summary>
    Public Overrides Function LoadAllowedAgendaRoles(commiteeId As Integer, userId As Integer) As GartaNiaObjectList(Of AgendaRole)
        Dim request As New Provider.Request
        request.Parameters.Add("committeeId", commiteeId)
        request.Parameters.Add("userId", userId)

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllowedAgendaRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.AgendaRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function

    ''' <summary>
    ''' Document box sender system roles. The null test runs before parsing, so FromXmlString only
    ''' sees non-null replies.
    ''' </summary>
    Public Overrides Function LoadAllDocumentBoxSenderSystemRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.DocumentBoxSenderSystemRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllDocumentBoxSenderSystemRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.DocumentBoxSenderSystemRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function
    ''' <summary>
    ''' Digital post sender system roles. The result has the same shape as
    ''' LoadAllDigitalPostReceiverSystemRoles but comes from a separate Job and has its own list
    ''' type.
    ''' </summary>
    Public Overrides Function LoadAllDigitalPostSenderSystemRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.DigitalPostSenderSystemRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllDigitalPostSenderSystemRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.DigitalPostSenderSystemRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function

    ''' <summary>
    ''' Digital post receiver system roles, copied from the parsed base list in reply order.
    ''' </summary>
    Public Overrides Function LoadAllDigitalPostReceiverSystemRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.DigitalPostReceiverSystemRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllDigitalPostReceiverSystemRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.DigitalPostReceiverSystemRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function

    ''' <summary>
    ''' Mail list notification-at-arrival roles, loaded without any request parameters.
    ''' </summary>
    Public Overrides Function LoadAllMailListNotificationAtArrivalRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.MailListNotificationAtArrivalRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllMailListNotificationAtArrivalRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.MailListNotificationAtArrivalRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function

    ''' <summary>
    ''' Mailing list roles. LoadAllMailingListDistributeRoles below sends a different Job and
    ''' returns a different list type.
    ''' </summary>
    Public Overrides Function LoadAllMailingListRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.MailingListRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllMailingListRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.MailingListRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function
    ''' <summary>
    ''' Mailing list distribute roles, converted into a MailingListDistributeRole list from base
    ''' Role objects.
    ''' </summary>
    Public Overrides Function LoadAllMailingListDistributeRoles() As GartaNiaObjectList(Of Fundamentals.Model.Permission.MailingListDistributeRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllMailingListDistributeRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.MailingListDistributeRole)
        For Each item As Fundamentals.Model.Permission.Role In list
            olist.Add(item)
        Next
        Return olist
    End Function

    ''' <summary>
    ''' The only subtype loader that tolerates FromXmlString returning Nothing: it then returns an
    ''' empty MetaformFieldRole list rather than Nothing. Nothing still signals a null server reply.
    ''' </summary>
    Public Overrides Function LoadAllMetaformFieldRoles() As GartaNiaObjectList(Of MetaformFieldRole)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Role_LoadAllMetaformFieldRoles, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Permission.Role)
        list = GartaNiaObjectList(Of Fundamentals.Model.Permission.Role).FromXmlString(Me.Provider.Role, response.ToString)
        Dim olist As New GartaNiaObjectList(Of Fundamentals.Model.Permission.MetaformFieldRole)
        ' This guard skips the loop when parsing gave Nothing, so the caller receives the empty
        ' list created just above.
        If Not list Is Nothing Then
            ' The loop variable is typed as MetaformFieldRole, so each element is converted while
            ' it is enumerated. An element of another role type raises InvalidCastException at
            ' this line.
            For Each item As Fundamentals.Model.Permission.MetaformFieldRole In list
                olist.Add(item)
            Next
        End If

        Return olist
    End Function

End Class
End Namespace
