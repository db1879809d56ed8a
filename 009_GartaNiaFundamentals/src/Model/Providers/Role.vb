Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers
    ''' <summary>
    ''' Roles are collection of functions. A role is assigned to users or groups to give access to utilize the functions stored within.
    ''' <para>There exist two different roletypes; organizational and administrative. All roles have one, and only one, roletype.</para>
    ''' </summary>
    ''' <remarks></remarks>
    Public MustInherit Class Role
        Inherits ProviderBase(Of Model.Permission.Role)

        ''' <summary>
        ''' Functions are not loaded unless loadFunctions is True; callers that read the role's
        ''' functions must pass it.
        ''' </summary>
        Public MustOverride Function LoadByRoleId(roleId As Integer, Optional loadFunctions As Boolean = False) As Model.Permission.Role

        ''' <summary>
        ''' Saves role, including bindings to permissions.
        ''' </summary>
        ''' <param name="role"></param>
        ''' <remarks></remarks>
        Public MustOverride Function Save(ByVal role As Model.Permission.Role) As Integer

        Public MustOverride Sub Delete(ByVal roleId As Integer)

        ''' <summary>
        ''' Returns all roles.
        ''' </summary>
        ''' <remarks>Will contain system roles.</remarks>
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.Permission.Role)


        ''' <summary>
        ''' Returns all roles assignable to organizational permissions.
        ''' </summary>
        ''' <remarks>System roles are not included.</remarks>
        Public MustOverride Function LoadAllOrganizationalRoles() As GartaNiaObjectList(Of OrganizationalRole)

        ''' <summary>
        ''' Distinct from LoadAllOrganizationalRoles; which roles count as allowed is decided by the
        ''' implementation.
        ''' </summary>
        Public MustOverride Function LoadAllAllowedOrganizationalRoles() As GartaNiaObjectList(Of OrganizationalRole)

        ''' <summary>
        ''' Returns all roles assignable to administrative permissions.
        ''' </summary>
        ''' <remarks>System roles are not included.</remarks>
        Public MustOverride Function LoadAllAdministrativeRoles() As GartaNiaObjectList(Of AdministrativeRole)

        ''' <summary>
        ''' Return all roles with allow template functions.
        ''' </summary>
        ''' <remarks></remarks>
        Public MustOverride Function LoadAllTemplateRoles() As GartaNiaObjectList(Of TemplateRole)

        Public MustOverride Function LoadFunctionsInRole(roleId As Integer, type As Enums.RoleType) As GartaNiaObjectList(Of Model.Permission.Function)


        ''' <summary>
        ''' Both arguments are Integer with the function id first, so swapped arguments still
        ''' compile and act on the wrong pair; the same holds for RemoveFunction.
        ''' </summary>
        Public MustOverride Sub SaveFunction(functionId As Integer, roleId As Integer)

        Public MustOverride Sub RemoveFunction(functionId As Integer, roleId As Integer)

        ''' <summary>
        ''' Checks to see if the role is used anywhere before deletion.
        ''' </summary>
        ''' <param name="roleId"></param>
        ''' <remarks></remarks> 
        Public MustOverride Function CheckDependence(roleId As Int32) As Boolean

        ''' <summary>
        ''' Returns all roles allowable to be SendTo.
        ''' </summary>
        ''' <remarks>System roles are not included.</remarks>
        Public MustOverride Function LoadAllCustomSendToRoles() As GartaNiaObjectList(Of CustomSendToRole)

        ''' <summary>
        ''' Each LoadAll member returns a list typed to its own role subclass; generic lists are
        ''' invariant, so these results cannot be assigned to one another.
        ''' </summary>
        Public MustOverride Function LoadAllProjectTypeRoles() As GartaNiaObjectList(Of ProjectTypeRole)

        Public MustOverride Function LoadAllDocumentTypeRoles() As GartaNiaObjectList(Of DocumentTypeRole)
        Public MustOverride Function LoadAllDocumentFlowTypeRoles() As GartaNiaObjectList(Of DocumentFlowTypeRole)

        Public MustOverride Function LoadAllMailListNotificationAtArrivalRoles() As GartaNiaObjectList(Of MailListNotificationAtArrivalRole)

        Public MustOverride Function LoadAllSavedSearchRoles() As GartaNiaObjectList(Of SavedSearchRole)

        Public MustOverride Function LoadAllSearchResultViewRoles() As GartaNiaObjectList(Of SearchResultViewRole)

        Public MustOverride Function LoadAllABRoles() As GartaNiaObjectList(Of ABRole)

        Public MustOverride Function LoadAllExternalPublishSiteRoles() As GartaNiaObjectList(Of ExternalPublishSiteRole)

        Public MustOverride Function LoadAllWorkflowRoles() As GartaNiaObjectList(Of WorkflowRole)

        Public MustOverride Function LoadAllFavouriteTabRoles() As GartaNiaObjectList(Of FavouriteTabRole)

        Public MustOverride Function LoadAllFavouriteRoles() As GartaNiaObjectList(Of FavouriteRole)

        Public MustOverride Function LoadAllAutomaticFileCreationRoles() As GartaNiaObjectList(Of AutomaticFileCreationRole)

        Public MustOverride Function LoadAllNoteProfileRoles() As GartaNiaObjectList(Of NoteProfileRole)

        Public MustOverride Function LoadAllExplorerViewRoles() As GartaNiaObjectList(Of ExplorerViewRole)

        Public MustOverride Function LoadAllSharedLMLRoles() As GartaNiaObjectList(Of SharedLMLRole)
        
        Public MustOverride Function LoadAllSubjectRoles() As GartaNiaObjectList(Of SubjectRole)

        Public MustOverride Function LoadAllAccountRoles() As GartaNiaObjectList(Of AccountRole)

        Public MustOverride Function LoadAllOrganizationalRoleRoles() As GartaNiaObjectList(Of OrganizationalRoleRole)

        Public MustOverride Function LoadAllAgendaRoles() As GartaNiaObjectList(Of AgendaRole)

        ''' <summary>
        ''' The only role loader here filtered by committee and user; the LoadAll members take no
        ''' arguments.
        ''' </summary>
        Public MustOverride Function LoadAllowedAgendaRoles(commiteeId As Integer, userId As Integer) As GartaNiaObjectList(Of AgendaRole)

        Public MustOverride Function LoadAllFavouriteTabViewRoles() As GartaNiaObjectList(Of FavouriteTabViewRole)

        Public MustOverride Function LoadAllReportRoles() As GartaNiaObjectList(Of ReportRole)

        Public MustOverride Function LoadAllDocumentBoxSenderSystemRoles() As GartaNiaObjectList(Of DocumentBoxSenderSystemRole)

        Public MustOverride Function LoadAllDigitalPostSenderSystemRoles() As GartaNiaObjectList(Of DigitalPostSenderSystemRole)

        Public MustOverride Function LoadAllDigitalPostReceiverSystemRoles() As GartaNiaObjectList(Of DigitalPostReceiverSystemRole)

        Public MustOverride Function LoadAllMailingListRoles() As GartaNiaObjectList(Of MailingListRole)

        Public MustOverride Function LoadAllMailingListDistributeRoles() As GartaNiaObjectList(Of MailingListDistributeRole)

        Public MustOverride Function LoadAllMetaformFieldRoles() As GartaNiaObjectList(Of MetaformFieldRole)

        ''' <summary>
        ''' Takes a search query object and returns search entries rather than Role objects.
        ''' </summary>
        Public MustOverride Function LoadRolesForItem(ByVal searchQuery As Model.Permission.RoleForItemSearchQuery) As GartaNiaObjectList(Of Model.Permission.RoleForItemSearchEntry)

        Public MustOverride Function CheckName(roleId As Integer, name As String) As Boolean

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Passes this provider to Model.Permission.Role.FromXml; the base element-name check is
        ''' not applied.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.Permission.Role
            Return Model.Permission.Role.FromXml(Provider, currentElement)
        End Function
    End Class

End Namespace
