' Stands in for the job dispatcher of the GartaNia application server: reads the parameters of
' the request XML the client's WebService provider writes (&lt;params&gt;&lt;param name=".." value=".."/&gt;...),
' runs the job from the data file and returns the answer text in the form the provider parses:
' "" for Nothing, plain text for numbers and flags, &lt;object&gt;&lt;Element .../&gt;&lt;/object&gt; for one
' object, &lt;list&gt;...&lt;/list&gt; for a list, and &lt;exception&gt;&lt;ExceptionObject .../&gt;&lt;/exception&gt;
' for an error. Jobs it does not know get such an exception and are logged to the console.
Imports System.IO

Partial Public Class JobHandler

    ' A session not heard from for this long has ended (a client killed without logging out).
    Private Const ACTIVE_SESSION_MINUTES As Integer = 10
    Private Const LOG_ACTION_LOGGED_OUT As Integer = 26
    Private Const NODETYPE_DOCUMENT As Integer = 5

    Private ReadOnly _Data As DataStore
    ' The licence object a test's or a try's start handed on (Program.vb); Nothing on a plain start.
    Private ReadOnly _Licence As GartaNia.Fundamentals.Model.License.License
    ' Sessions seen, by the InstanceGUID of the header: who used it and when.
    Private ReadOnly _Sessions As New Dictionary(Of String, DateTime)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _SessionUsers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _LoggedOutUsers As New HashSet(Of String)

    Public Sub New(ByVal data As DataStore, ByVal licence As GartaNia.Fundamentals.Model.License.License)
        _Data = data
        _Licence = licence
    End Sub

    ''' <summary>Whether the licence holds the module (its own HasModule); without a licence none.</summary>
    Public Function HasModule(ByVal type As GartaNia.Fundamentals.Model.License.LicenseType) As Boolean
        Return _Licence IsNot Nothing AndAlso _Licence.HasModule(type)
    End Function

    ''' <summary>
    ''' AvailabilityResult.Available (0): the data file has been read.
    ''' </summary>
    Public ReadOnly Property Availability As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' The folder the server offers the client update in: the clientLocation of the web server's
    ''' configuration (a Configuration record of type WebServer, its settings in its xml), empty
    ''' where the data holds none, so that the client looks for no update.
    ''' </summary>
    Public ReadOnly Property ClientLocation As String
        Get
            Dim configuration As XElement = _Data.Records("Configuration").FirstOrDefault(Function(c) CStr(c.Attribute("type")) = CInt(GartaNia.Fundamentals.Model.Configuration.ConfigurationEnum.WebServer).ToString())
            If configuration Is Nothing OrElse String.IsNullOrEmpty(CStr(configuration.Attribute("xml"))) Then Return String.Empty
            Return If(CStr(FirstObject(CStr(configuration.Attribute("xml"))).Attribute("clientLocation")), String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' "n;m;" with, in request, &lt;root&gt;&lt;JobName&gt;params-text&lt;/JobName&gt;...&lt;/root&gt;. The answer
    ''' is &lt;response&gt;&lt;JobName&gt;answer-text&lt;/JobName&gt;...&lt;/response&gt;.
    ''' </summary>
    Public Function RunBatch(ByVal jobs As String, ByVal request As String, ByVal caller As CallContext) As String
        Dim root As XElement = If(String.IsNullOrEmpty(request), New XElement("root"), XElement.Parse(request))
        Dim response As New XElement("response")
        For Each part As String In jobs.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim job As Integer = CInt(part)
            ' The client names the elements as its Job.ToString gives them.
            Dim name As String = If([Enum].GetName(GetType(Job), job), part)
            Dim parameters As XElement = root.Element(name)
            response.Add(New XElement(name, Run(job, If(parameters Is Nothing, String.Empty, parameters.Value), caller)))
        Next
        Return response.ToString(SaveOptions.DisableFormatting)
    End Function

    Public Function Run(ByVal job As Integer, ByVal request As String, ByVal caller As CallContext) As String
        Dim name As String = JobName(job)
        Dim p As Dictionary(Of String, String) = ReadParameters(request)
        Dim answer As String
        Try
            If caller.WithAuthentication AndAlso _Data.FindUserByPassword(caller.UserName, String.Empty, caller.Password) Is Nothing Then
                ' The signed-in user's credentials travel with every call of the authenticated
                ' methods; a wrong or missing pair is the server's authentication failure.
                Dim refusal As String = String.Format("User '{0}' was not found or the password is wrong.", caller.UserName)
                answer = ExceptionAnswer("UserNotFoundException", refusal, refusal & " (WebService.PerformAuthentication)")
            Else
                ' A session is a signed-in user's: calls before a log-in (the log-in form's look-up of the
                ' Windows account) open none, nor do a user's calls after its log-out (the client's last
                ' saves) until it logs in again.
                If name = "User_Model_LoadByAccountAndDomain" Then _LoggedOutUsers.Remove(caller.UserName.ToLowerInvariant())
                If Not String.IsNullOrEmpty(caller.InstanceGuid) AndAlso Not String.IsNullOrEmpty(caller.UserName) AndAlso Not _LoggedOutUsers.Contains(caller.UserName.ToLowerInvariant()) Then
                    _Sessions(caller.InstanceGuid) = DateTime.Now
                    _SessionUsers(caller.InstanceGuid) = caller.UserName.ToLowerInvariant()
                End If
                answer = RunJob(name, p, caller)
                If name = "SaveLog" AndAlso IsLogOut(p) Then EndSessions(caller)
            End If
        Catch ex As Exception
            answer = ExceptionAnswer(ex.GetType().Name, ex.Message, ex.ToString())
        End Try
        Console.WriteLine("{0} {1} ({2}) {3} -> {4}", DateTime.Now.ToString("HH:mm:ss"), name, job, Brief(p), Brief(answer))
        Return answer
    End Function

    ''' <summary>
    ''' The client's log-out logs the user's LoggedOut action (LogEntry.ActionType 26): its sessions end.
    ''' </summary>
    Private Shared Function IsLogOut(ByVal p As Dictionary(Of String, String)) As Boolean
        Return CStr(FirstObject(Argument(p, "logEntry")).Attribute("actionId")) = LOG_ACTION_LOGGED_OUT.ToString()
    End Function

    Private Sub EndSessions(ByVal caller As CallContext)
        Dim user As String = caller.UserName.ToLowerInvariant()
        _LoggedOutUsers.Add(user)
        For Each session As String In _Sessions.Keys.Where(Function(k) k = caller.InstanceGuid OrElse (_SessionUsers.ContainsKey(k) AndAlso _SessionUsers(k) = user)).ToList()
            _Sessions.Remove(session)
            _SessionUsers.Remove(session)
        Next
    End Sub

    Private Shared _JobNames As Dictionary(Of Integer, String)

    ''' <summary>
    ''' The job's name as first declared. Where a caller's name is joined to the job it stands for,
    ''' both names share the number, and [Enum].GetName may give either; the declared job's name is
    ''' the one the Select of RunJob serves.
    ''' </summary>
    Private Shared Function JobName(ByVal job As Integer) As String
        If _JobNames Is Nothing Then
            Dim names As New Dictionary(Of Integer, String)
            For Each field As Reflection.FieldInfo In GetType(Job).GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
                Dim value As Integer = CInt(field.GetValue(Nothing))
                If Not names.ContainsKey(value) Then names.Add(value, field.Name)
            Next
            _JobNames = names
        End If
        Dim name As String = Nothing
        Return If(_JobNames.TryGetValue(job, name), name, job.ToString())
    End Function

    ''' <summary>
    ''' Returns Nothing for a job this stand-in does not serve; Run turns that into the exception
    ''' answer.
    ''' </summary>
    Private Function RunJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            ' ---- login and the current user ----
            Case "User_LoadByAccountAndDomainAndPassword"
                Return ObjectAnswer(_Data.FindUserByPassword(Argument(p, "userAccount"), Argument(p, "domain"), Argument(p, "password")))
            Case "User_LoadById"
                Return ObjectAnswer(_Data.FindUser("userId", Argument(p, "userId")))
            Case "User_LoadByAccount"
                Return ObjectAnswer(_Data.FindUser("account", Argument(p, "userAccount")))
            Case "User_Model_LoadByAccountAndDomain"
                ' By account and domain (JobHandler.Addin.vb).
                Return ObjectAnswer(FindUserByAccountAndDomain(Argument(p, "account"), Argument(p, "domain")))
            Case "User_LoadBySID"
                Return ObjectAnswer(_Data.FindUser("sid", Argument(p, "sid")))
            Case "User_SetPassword"
                Return If(_Data.SetPassword(Argument(p, "userId"), Argument(p, "password")), Argument(p, "userId"), "0")
            Case "User_UpdateUserLanguage"
                Dim user As XElement = _Data.FindUser("userId", Argument(p, "userId"))
                If user Is Nothing Then Return String.Empty
                user.SetAttributeValue("language", Argument(p, "language"))
                user.SetAttributeValue("isDefinedBySetting", Argument(p, "isDefinedBySetting"))
                _Data.Save()
                Return String.Empty
            Case "General_CheckUserLanguage"
                Dim user As XElement = _Data.FindUser("userId", Argument(p, "userId"))
                Return If(user Is Nothing, String.Empty, If(CStr(user.Attribute("language")), String.Empty))

            ' ---- settings, among them the licence record ----
            Case "Setting_LoadById"
                Return ObjectAnswer(_Data.FindSetting(CInt(Argument(p, "settingId"))))
            Case "Setting_GetValueStringsNew"
                Return "<object>" & ListAnswer(_Data.SettingValues) & "</object>"
            Case "Setting_Save"
                Return _Data.SaveSetting(FirstObject(Argument(p, "setting"))).ToString()

            ' ---- licence seats and the active users window: other users' sessions used within the last minutes ----
            Case "GetCountOtherActiveUser", "Invariant_GetCountOtherActiveUsers"
                Dim since As DateTime = DateTime.Now.AddMinutes(-ACTIVE_SESSION_MINUTES)
                ' A user counts once, however many sessions it holds (each clone of a client's
                ' provider opens a session of its own); the asking user's sessions count not at all.
                Return _Sessions.Where(Function(s) s.Value >= since AndAlso Not String.Equals(s.Key, Argument(p, "guid"), StringComparison.OrdinalIgnoreCase) AndAlso _SessionUsers(s.Key) <> caller.UserName.ToLowerInvariant()).
                    Select(Function(s) _SessionUsers(s.Key)).Distinct().Count().ToString()

            ' ---- the organisation tree, files and documents ----
            Case "NodeBase_LoadTreeLevel"
                Dim addressBookLevel As IEnumerable(Of XElement) = AddressBookTreeLevel(p)
                If addressBookLevel IsNot Nothing Then Return ListAnswer(addressBookLevel)
                Dim journalLevel As IEnumerable(Of XElement) = JournalTreeLevel(p)
                If journalLevel IsNot Nothing Then Return ListAnswer(journalLevel)
                Dim taskListLevel As IEnumerable(Of XElement) = TaskListTreeLevel(p)
                If taskListLevel IsNot Nothing Then Return ListAnswer(taskListLevel)
                Dim dailyMailLevel As IEnumerable(Of XElement) = DailyMailTreeLevel(p)
                If dailyMailLevel IsNot Nothing Then Return ListAnswer(dailyMailLevel)
                Dim addinRoots As IEnumerable(Of XElement) = AddinRootLevel(p, caller)
                If addinRoots IsNot Nothing Then Return ListAnswer(addinRoots)
                ' A level of the templates (nodeType Template) holds the template documents too.
                ' The favourites node holds the caller's favourite folders (JobHandler.Shortcuts.vb).
                ' The top level holds the daily mail root as the licence allows (JobHandler.DailyMail.vb).
                Return ListAnswer(WithDailyMailRoot(WithFavouriteFolders(TreeLevel(CInt(Argument(p, "parentId")), CInt(Argument(p, "parentType")), Argument(p, "showDocuments") = "1" OrElse Argument(p, "nodeType") = NODETYPE_TEMPLATE), p, caller)))
            Case "NodeBase_LoadByIdAndType"
                Return ObjectAnswer(WithHasChildren(_Data.Nodes.FirstOrDefault(Function(n) CStr(n.Attribute("id")) = Argument(p, "id") AndAlso CStr(n.Attribute("nodeType")) = Argument(p, "nodeType")), True))
            Case "OrganizationalUnitLoadById"
                Return ObjectAnswer(_Data.FindRecord("OrganizationalUnit", "id", Argument(p, "organizationalUnitId")))
            Case "LoadByIdOUFolder"
                Return ObjectAnswer(_Data.FindRecord("OUFolder", "id", Argument(p, "ouFolderId")))
            Case "LoadFileById"
                Return ObjectAnswer(_Data.FindRecord("File", "id", Argument(p, "id")))
            Case "LoadDocumentById"
                Return ObjectAnswer(_Data.FindRecord("Document", "id", Argument(p, "id")))
            Case "DocumentVersion_LoadLatest"
                Return ObjectAnswer(_Data.Records("DocumentVersion").Where(Function(v) CStr(v.Attribute("documentId")) = Argument(p, "documentId")).
                                    OrderByDescending(Function(v) CInt(If(CStr(v.Attribute("majorVersion")), "0"))).
                                    ThenByDescending(Function(v) CInt(If(CStr(v.Attribute("minorVersion")), "0"))).FirstOrDefault())

            ' ---- lists loaded whole ----
            Case "FileType_LoadAll"
                Return ListAnswer(_Data.Records("FileType"))
            Case "LocalizationLabelLoadAll"
                Return ListAnswer(_Data.Records("Label"))
            Case "ModificationLog_LoadAll"
                Return ListAnswer(_Data.Records("ModificationLog"))
            Case "LoadAllView"
                Return ListAnswer(_Data.Records("View"))
            Case "MetaForm_FieldLoadAll"
                Return ListAnswer(_Data.Records("Field"))

            ' ---- workflows, their versions and the versions' properties and methods (JobHandler.Workflow.vb) ----
            Case "Workflow_LoadAll", "Workflow_LoadByTableId", "Workflow_LoadById", "Workflow_Save",
                 "GetWorkflowVersionsByWorkflowId", "GetLatestWorkflowVersionByIdWorkflowId", "GetLatestWorkflowPublishVersionByIdWorkflowId",
                 "GetWorkflowVersionById", "SaveWorkflowVersion",
                 "WorkflowVersionProperty_LoadByWrokflowVersion", "WorkflowVersionProperty_Save", "WorkflowVersionProperty_Delete",
                 "GetWorkflowVersionMethodListByWorkflowVersionId", "SaveWorkflowVersionMethod", "DeleteWorkflowVersionMethod"
                Return RunWorkflowJob(name, p, caller)

            ' ---- the activity edit dialogs: database connections, attachment types (JobHandler.ActivityEditors.vb) ----
            Case "Load_DatabaseConnections_10611002", "Save_DatabaseConnection_10611001", "AttachmentType_LoadAll"
                Return RunActivityEditorJob(name, p)

            ' ---- an import: content uploaded in packages, the documents made from it (JobHandler.Import.vb) ----
            Case "UploadDocumentContentPackageContent", "GetDocumentContentPackageContent", "DocumentImportCreateFromEmailAttachment",
                 "MetaForm_Field_Model_LoadResponsibleField", "GetPathPathElement", "SaveEmailDestinationLog", "GetAllOutlookExclusion", "DocumentType_LoadAll", "GetDocumentDirectionList", "LoadPreferencesByUserIdNew"
                Return RunImportJob(name, p, caller)

            ' ---- the client's password change and home directory (JobHandler.CurrentUser.vb) ----
            Case "User_PasswordHistory_AlreadyUsed", "User_SetHomeDirectory"
                Return RunCurrentUserJob(name, p, caller)

            ' ---- the main window as it opens: users, pictures, post systems (JobHandler.Explorer.vb) ----
            Case "User_LoadAll", "LoadThumbLinkedPictureByRecordId", "Load_DigitalPostSenderSystems_10716001", "LoadAllByUserId",
                 "CustomSendTo_Command_LoadAllByCurrentUserId", "SearchCriteria_LoadByType",
                 "Feature_LoadShownFeatures", "Feature_MarkFeatureShown", "AlertGetAlerts", "Alert_GetActiveDesktopAlertsCount",
                 "LoadMostRecentlyUsedDocumentsAndFiles", "LoadMostRecentlyUsedDocuments", "UserDefinedMenu_LoadGlobalMenu", "UserDefinedMenu_LoadByTypeIdAndType"
                Return RunExplorerJob(name, p, caller)

            ' ---- the items of the explorer grid under a tree node (JobHandler.Items.vb) ----
            Case "GetOrganizationHierachyByParent", "GetOrganizationHierachyById"
                Return RunItemsJob(name, p, caller)

            ' ---- the search: quick search, search tab, saved searches, contacts (JobHandler.Search.vb) ----
            Case "GetOrganizationHierachySearch", "LoadDtSearchQueryValidationRuleAll", "Save_PreferencesPerUser", "NodeBase_GetTreePath",
                 "LogUsageString", "ExplorerView_LoadByNodeType", "Search_PerformSearch", "Search_Criteria_LoadAllSharedForCurrentUser",
                 "ExplorerView_LoadById", "Contact_Search", "LoadFilesByNumber"
                Return RunSearchJob(name, p, caller)
            ' ---- the client's document jobs: files, folders, documents and their versions (JobHandler.Documents.vb) ----
            Case "Save", "FileFolder_Save", "CreateDocumentFromUploadFileServer", "ServerCacheDocumentSave", "ShowActive", "DocumentVersion_LoadActive", "DocumentVersion_LoadAll",
                 "DoCheckOut", "ServerDoCheckIn", "UndoCheckOut", "FileFolder_InUse", "IsFileCheckOut", "LoadByIdNumberSeries", "DeleteDocument", "WebServiceRestoreDocument", "FileFolder_LoadById"
                Return RunDocumentJob(name, p, caller)
            ' ---- the task lists: names, in use (JobHandler.TaskLists.vb) ----
            Case "TaskList_CheckName", "TaskList_InUse"
                Return RunTaskListJob(name, p)
            ' ---- the address book: contact types, contacts, groups, letter mailing lists (JobHandler.AddressBook.vb) ----
            Case "ExplorerView_LoadByType", "ExplorerViewUserRelation_GetRelationForUserAndNode", "ExplorerViewUserRelation_Save", "LoadAllContactType", "LoadAllInUseContactType", "Contact_LoadByContactTypeId", "Contact_LoadById", "Contact_LoadPersonsByCompanyId",
                 "Contact_LoadPrimaryPersonByCompanyId", "Contact_InUse", "Contact_Save", "Contact_Delete", "Contact_MultipleDelete", "DisableContact", "EnableContact",
                 "Address_Model_LoadByParent", "Phone_Model_LoadByParent", "EmailAddress_Model_LoadByParent",
                 "AttachPersonToCompany", "DeleteCompanyPersonRelation", "EnablePrimaryContact", "DisablePrimaryContact", "Contact_Move",
                 "Group_Model_LoadById", "User_LoadUsersByGroupId", "User_LoadByGroupId", "Group_CheckName", "Group_Save", "Group_AddUser", "Group_RemoveUser", "Group_Delete",
                 "Group_Model_LoadAll", "Group_InUse", "Group_InsertRelation", "Group_DeleteRelation",
                 "LetterMailingList_LoadByUserId", "LetterMailingList_LoadById", "LetterMailingList_CheckName", "LetterMailingList_InUse", "LetterMailingList_Save", "LetterMailingList_Delete",
                 "LoadLetterMailingListEntryByLetterMailingListId", "LoadLetterMailingListEntryById", "DeleteLetterMailingListEntry"
                Return RunAddressBookJob(name, p, caller)
            ' ---- the other tabs: tasks, alerts and subscriptions, agenda, journal, digital post, mail lists, publishing (JobHandler.Tabs.vb) ----
            Case "LoadAllNotificationsByType", "LoadAllNotificationsByTypeAndUser", "LoadAllNotificationsByList", "LoadNotificationById", "SaveNotification",
                 "DeleteNotification", "MoveTask", "TaskList_LoadById", "TaskList_Save", "TaskType_LoadById", "UserInformation_LoadById", "Group_LoadGroupsByUserIdWithParents",
                 "JobSubscriptionSave", "JobSubscriptionLoadByObject", "JobSubscriptionGetAllByObject", "JobSubscriptionDelete",
                 "Alert_LoadActive", "Alert_LoadNew", "AlertLoadActiveDesktopAlerts", "Alert_LoadCompleted", "Alert_LoadById", "Alert_Save", "Alert_Complete", "Alert_Delete",
                 "Agenda_CommitteeSave", "Agenda_CommitteeLoadById", "Agenda_MeetingSave", "Agenda_MeetingLoadById", "Agenda_Meeting_LoadByCommitteeId",
                 "Agenda_MeetingLoadUpcoming", "Agenda_MeetingLoadCompleted", "Agenda_CommitteeMemberLoadByCommitteeId", "AgendaItem_Save", "AgendaItem_LoadById", "GartaNia_Fundamentals_Provider_AgendaAttachment_Save",
                 "GartaNia_Fundamentals_Provider_AgendaAttachment_LoadById", "GartaNia_Fundamentals_Provider_AgendaAttachment_LoadByAgendaItemId",
                 "GetOrganizationHierachyByItemId", "LoadSearchQuery", "LoadMessagesByShipmentId",
                 "LoadShipmentById", "LoadMessageById", "RetryShipmentMessages", "RetryMessage",
                 "Taxonomy_Save", "Taxonomy_LoadById", "Taxonomy_CheckName", "Taxonomy_Delete", "Envelope_Save", "Envelope_LoadById", "Envelope_LoadActive",
                 "ExternalPublish_Sites_LoadAll", "ExternalPublishSite_LoadById", "ExternalPublishedElement_Publish", "ExternalPublishedElement_LoadAll",
                 "ExternalPublishedElement_LoadFiltered", "ExternalPublishedElement_LoadByRecordId", "ExternalPublishedElement_Unpublish"
                Return RunTabsJob(name, p, caller)
            ' ---- the administration windows: users, units, types, currencies, labels, menus, logs ... (JobHandler.Administration.vb) ----
            Case "User_Save", "OrganizationalUnitLoadLevel", "OrganizationalUnitSave", "DocumentType_Save", "Currency_Command_LoadAll", "Currency_Command_Save",
                 "LocalizationLabelSaveAllManualLabel", "LocalizationLabelSaveByAlias", "UserDefinedMenu_LoadByType", "UserDefinedMenu_Save",
                 "LoadAllReports", "SaveReport", "WebHook_Save", "APIApplication_Save", "LoadAllCaseArchiveMappings", "SaveCaseArchiveMapping",
                 "SearchCriteria_Save", "UserMobile_LoadAll", "UserMobile_Expire", "LoadLog", "SaveLog", "Log_Search_LoadLog", "PermissionLogLoadPermissionLog",
                 "Save_PreferencesPerUser", "EmailAddress_Model_SaveList", "LoadLinkedPictureByRecordId",
                 "SaveLinkedPicture", "SaveThumbLinkedPicture", "DeleteLinkedPictureByRecordId", "TemplateFolder_Save", "TemplateFolder_LoadById",
                 "LoadDtSearchNoiseListAll", "SaveDtSearchNoiseList", "LoadAllPropertyChangeRule", "Save_PropertyChangeRule", "Load_Diagnostics_10076001"
                Return RunAdministrationJob(name, p, caller)

            ' ---- the forms explorer: the form designer's forms (JobHandler.Forms.vb) ----
            Case "MetaForm_FormLoadByParentId", "MetaForm_FieldLoadByType", "MetaForm_InUse", "FormFolder_Save",
                 "MetaForm_FormLoadByTypeWithTitle", "MetaForm_FormLoadByFormId", "MetaForm_FieldLoadFieldsByFormId", "FormData_Save", "FormDataLoad",
                 "FormFolderLoad", "FormFolder_InUse", "FormFolder_Delete", "Designer_Model_DeleteForm",
                 "MetaForm_SetFormAsDefault"
                Return RunFormsJob(name, p, caller)
            ' ---- the Workflow Studio: names, copies, deletion, related types, permissions; event links; instances (JobHandler.Studio.vb) ----
            Case "Workflow_CheckName", "Workflow_Copy", "Workflow_Disable", "Workflow_Delete", "Workflow_LoadRelatedObjectTypeIds",
                 "Workflow_SaveRelatedObjectTypeIds", "WorkflowCopyPermissionAndTypes", "LoadPermissionByNodeIdAndType",
                 "GetAllWorkflowSystemEvents", "SaveWorkflowSystemEvent", "DeleteWorkflowSystemEvent", "MetaForm_FormLoadByType", "LoadAllWorkflowInstanceNodes", "GetWorkflowInstanceById", "SaveWorkflowInstance", "GetWorkflowSendEventList", "GetSendEventsByInstanceId", "AddEventToWorkflowSendEventQueue"
                Return RunStudioJob(name, p, caller)
            ' ---- the Office add-in's ribbon: usage logged, check-in and check-out, number series, states, merge fields, documents to attach (JobHandler.Addin.vb) ----
            Case "LogUsage", "MetaForm_LoadFieldsForDocumentDistribution",
                 "GetIsDocumentDeleted", "LoadAllDocumentStatus", "SaveCheckOutInfo", "GetDocumentListFromIdList"
                Return RunAddinJob(name, p, caller)

            ' ---- offline work: a file's documents, those marked offline (JobHandler.Offline.vb) ----
            Case "LoadAllOnlineDocumentsInFile", "LoadAllMarkedOfflineInFile"
                Return RunOfflineJob(name, p, caller)

            ' ---- the client's shortcuts to files and documents, favourites (JobHandler.Shortcuts.vb) ----
            Case "ShortCut_Save", "ShortCut_Exists", "ShortCut_LoadShortCutId", "ShortCut_Delete",
                 "FavouriteContent_Save", "FavouriteFolder_Save", "FavouriteFolder_LoadById", "FavouriteFolder_Delete"
                Return RunShortcutsJob(name, p, caller)

            ' ---- the other tabs' further jobs: meeting stages, agenda folders, deleting agenda objects, republishing (JobHandler.Tabs.vb) ----
            Case "Agenda_MeetingSaveStatus", "Agenda_MeetingDelete", "Agenda_CommitteeDelete", "ExternalPublishedElement_Republish",
                 "Agenda_FolderSave", "Agenda_FolderLoadById", "Agenda_FolderDelete"
                Return RunTabsJob(name, p, caller)

            ' ---- the documents of a mail list type in a period (JobHandler.MailList.vb) ----
            Case "DocumentMailList_LoadBySearchArgs", "DocumentMailListLoadBySearchArgs"
                Return RunMailListJob(name, p)

            ' ---- publishing workflows, desktop alerts shown, journal items in use, a user's SID (JobHandler.TabsMore.vb) ----
            Case "Workflow_LoadForExternalPublish", "AlertMarkDesktopAsViewed", "Taxonomy_InUse", "User_SaveSID"
                Return RunTabsMoreJob(name, p, caller)

            ' ---- moves, copies, OU folders and units, documents from templates (JobHandler.Move.vb) ----
            Case "WebServiceDocumentMove", "ExecuteMoveFile", "FileFolder_Move", "MoveOUFolder", "WebServiceCopy", "SaveOUFolder", "OrganizationalUnitFolder_InUse", "DeleteOUFolder",
                 "OrganizationalUnitDelete", "LoadAllRelatedTemplates", "CreateDocumentFromTemplateServer"
                Return RunMoveJob(name, p, caller)

            ' ---- whether the user may see a document of the daily mail (JobHandler.DailyMailOpen.vb) ----
            Case "CanViewDailyMailDocument"
                Return RunDailyMailOpenJob(name, p)

            ' ---- what the user may do on a record (JobHandler.Permission.vb) ----
            Case "LoadPermission", "HasPermission"
                Return RunPermissionJob(name, p, caller)

            ' ---- the Office add-in's save wizard: where a mail was filed before (JobHandler.MailDestination.vb) ----
            Case "LoadEmailDestinationLogByEmailKey"
                Return RunMailDestinationJob(name, p, caller)

            ' ---- the Office add-in: checked-out documents, configurations, integrations (JobHandler.Addin.vb) ----
            Case "LoadCheckedOutDocuments", "WebService_Configuration_LoadConfigurationByType", "IntegrationAutomaticFileCreationLoadAll",
                 "JobSignerRoleTypeLoadAll"
                Return RunAddinJob(name, p, caller)

            ' ---- the client's command-line starts: a document by its number, files by their identity, the administrator's logon (JobHandler.CommandLine.vb) ----
            Case "LoadDocumentsByNumber", "LoadFilesByRegardingIdentity", "User_Authenticate"
                Return RunCommandLineJob(name, p, caller)

            ' ---- the unused database indexes the client reports to the licence service (JobHandler.LicenseService.vb) ----
            Case "Indexing_UnusedIndexes_RunAnalyzer"
                Return RunUnusedIndexesJob(name)

            ' ---- the daily mail's count (JobHandler.DailyMail.vb) ----
            Case "GetDailyMailDocumentsCount"
                Return DailyMailDocuments().Count().ToString()

            ' ---- the server's general data: its version, and the session's admin mode ----
            Case "Invariant_Check_ServerVersion"
                Return _Data.General("version")
            Case "Invariant_Check_ServerFileVersion"
                Return _Data.General("versionFile")
            Case "WebServiceProviderGeneral_ResetAdminMode"
                ' The stand-in grants no administrator mode, so no session holds one to reset.
                Return String.Empty

            ' ---- the licence: read again from the data file ----
            Case "ReloadLicense"
                _Data.Reload()
                Return String.Empty

            ' ---- the client's exception log ----
            Case "LogException_Save"
                Dim entry As XElement = FirstObject(Argument(p, "logException"))
                Dim id As Integer = _Data.Records(entry.Name.LocalName).Count() + 1
                entry.SetAttributeValue("id", id)
                _Data.AddRecord(entry)
                Console.WriteLine("    client exception: {0}", Brief(CStr(entry.Attribute("message"))))
                Return id.ToString()
        End Select

        Dim records As String = LoadAllRecords(name)
        If records IsNot Nothing Then Return records
        Console.WriteLine("UNHANDLED JOB {0} params: {1}", name, String.Join(", ", p.Select(Function(kv) kv.Key & "=" & kv.Value)))
        Return ExceptionAnswer("NotImplementedException", String.Format("The GartaNia server stand-in does not serve the job {0}.", name), String.Empty)
    End Function

#Region " Tree "

    ''' <summary>
    ''' The children of the parent node: parentId 0 (or less) gives the top level. Documents come
    ''' only when the caller asks for them.
    ''' </summary>
    Private Function TreeLevel(ByVal parentId As Integer, ByVal parentType As Integer, ByVal showDocuments As Boolean) As IEnumerable(Of XElement)
        Return _Data.Nodes.Where(Function(n) IsChildOf(n, parentId, parentType) AndAlso (showDocuments OrElse CStr(n.Attribute("nodeType")) <> NODETYPE_DOCUMENT.ToString())).
                           Select(Function(n) WithHasChildren(n, showDocuments)).ToList()
    End Function

    Private Shared Function IsChildOf(ByVal node As XElement, ByVal parentId As Integer, ByVal parentType As Integer) As Boolean
        Dim nodeParent As Integer = CInt(If(CStr(node.Attribute("parent")), "0"))
        If parentId <= 0 Then Return nodeParent <= 0
        Return nodeParent = parentId AndAlso CInt(If(CStr(node.Attribute("parentNodeType")), "0")) = parentType
    End Function

    ''' <summary>
    ''' A copy of the node whose hasChildren says whether the data holds nodes below it.
    ''' </summary>
    Private Function WithHasChildren(ByVal node As XElement, ByVal countDocuments As Boolean) As XElement
        If node Is Nothing Then Return Nothing
        Dim id As Integer = CInt(node.Attribute("id"))
        Dim nodeType As Integer = CInt(node.Attribute("nodeType"))
        Dim result As New XElement(node)
        Dim hasChildren As Boolean = _Data.Nodes.Any(Function(n) IsChildOf(n, id, nodeType) AndAlso (countDocuments OrElse CStr(n.Attribute("nodeType")) <> NODETYPE_DOCUMENT.ToString()))
        result.SetAttributeValue("hasChildren", If(hasChildren, "1", "0"))
        Return result
    End Function

#End Region

#Region " Request and answer forms "

    ''' <summary>
    ''' The param elements of the request (names as sent, compared without case).
    ''' </summary>
    Private Shared Function ReadParameters(ByVal request As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        If String.IsNullOrWhiteSpace(request) Then Return result
        ' Values may hold the control characters the client's log entries are joined with.
        Dim root As XElement
        Using reader As Xml.XmlReader = Xml.XmlReader.Create(New StringReader(request), New Xml.XmlReaderSettings() With {.CheckCharacters = False})
            root = XElement.Load(reader)
        End Using
        For Each param As XElement In root.DescendantsAndSelf("param")
            result(CStr(param.Attribute("name"))) = If(CStr(param.Attribute("value")), String.Empty)
        Next
        Return result
    End Function

    ''' <summary>
    ''' A parameter the job needs; missing, it is the same error the server's own request reader
    ''' gives.
    ''' </summary>
    Private Shared Function Argument(ByVal p As Dictionary(Of String, String), ByVal name As String) As String
        Dim value As String = Nothing
        If Not p.TryGetValue(name, value) Then Throw New ArgumentException("Missing argument in web service call.", name)
        Return value
    End Function

    ''' <summary>
    ''' The element an object's ToXmlString wrote: the first child of &lt;object&gt;, else the root.
    ''' </summary>
    Private Shared Function FirstObject(ByVal xml As String) As XElement
        Dim root As XElement
        Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(New StringReader(xml), New System.Xml.XmlReaderSettings() With {.CheckCharacters = False})
            root = XElement.Load(reader)
        End Using
        If root.Name.LocalName = "object" AndAlso root.Elements().Any() Then Return New XElement(root.Elements().First())
        Return root
    End Function

    Private Shared Function ObjectAnswer(ByVal element As XElement) As String
        If element Is Nothing Then Return String.Empty
        Return "<object>" & element.ToString(SaveOptions.DisableFormatting) & "</object>"
    End Function

    Private Shared Function ListAnswer(ByVal elements As IEnumerable(Of XElement)) As String
        Return New XElement("list", elements.Select(Function(e) New XElement(e))).ToString(SaveOptions.DisableFormatting)
    End Function

    ''' <summary>
    ''' The form ExceptionObject reads: the provider raises the matching event or throws
    ''' ServerException/ExceptionOnServer with the message.
    ''' </summary>
    Private Shared Function ExceptionAnswer(ByVal exceptionType As String, ByVal message As String, ByVal messageLong As String) As String
        Return New XElement("exception",
                            New XElement("ExceptionObject",
                                         New XAttribute("message", message),
                                         New XAttribute("messagelong", If(messageLong, String.Empty)),
                                         New XAttribute("exceptiontype", exceptionType))).ToString(SaveOptions.DisableFormatting)
    End Function

    Private Shared Function Brief(ByVal text As String) As String
        If text Is Nothing Then Return "(null)"
        If text.Length = 0 Then Return "(empty)"
        Return If(text.Length > 160, text.Substring(0, 160) & "...", text)
    End Function

    Private Shared Function Brief(ByVal p As Dictionary(Of String, String)) As String
        Return Brief(String.Join(" ", p.Where(Function(kv) Not kv.Key.Equals("password", StringComparison.OrdinalIgnoreCase)).Select(Function(kv) kv.Key & "=" & kv.Value)))
    End Function

#End Region

End Class
