' Stands in for the jobs of the GartaNia application server behind the client's other ribbon tabs:
' the tasks (notifications of the task type) and their task lists and types, the alerts
' of a user and the subscriptions (alerts set on a document or file) that make them, the agenda
' (committees, meetings, agenda items and the documents attached to them), the journal's items and
' the items filed under a journal item, the digital post shipments and their messages (sent through
' a stand-in of the post service the server hands them to), the envelopes sent for signing, the
' documents published on an external site (a file site stands in for the site's server), and the
' user information and groups these tabs ask for. Each answers from the data file in the element
' form the client's model writes and reads; what the client saves is stored and loaded back.
Partial Public Class JobHandler

    Private Const TASK_STATUS_COMPLETED As Integer = 2
    Private Const ALERT_EVENT_NOTIFICATION As Integer = 5
    Private Const NODETYPE_AGENDA_MEETING As Integer = 79
    Private Const NODETYPE_AGENDA_COMMITTEE As Integer = 91
    Private Const NODETYPE_AGENDA_FOLDER As Integer = 92
    Private Const NODETYPE_JOURNAL_ITEM As Integer = 49
    Private Const NODETYPE_JOURNAL_TOP As Integer = 380
    Private Const MEETING_ENDED As Integer = 4
    ' Message.StatusEnum and Shipment.StatusEnum of the digital post.
    Private Const MESSAGE_NOT_SUBSCRIBED As Integer = 4
    Private Const MESSAGE_SENT As Integer = 8
    Private Const MESSAGE_FAILED As Integer = 32
    Private Const SHIPMENT_RUNNING As Integer = 2
    Private Const SHIPMENT_COMPLETED As Integer = 4
    Private Const SHIPMENT_COMPLETED_WITH_ERRORS As Integer = 8

    ' Notification.FilterType, a flag each.
    Private Const FILTER_COMPLETED As Integer = 2
    Private Const FILTER_UNCOMPLETED As Integer = 4
    Private Const FILTER_OVERDUE As Integer = 8
    Private Const FILTER_SEVEN_DAYS As Integer = 16
    Private Const FILTER_ASSIGNED_TO_ME As Integer = 64
    Private Const FILTER_ASSIGNED_BY_ME As Integer = 128
    Private Const FILTER_UNASSIGNED As Integer = 256

    ''' <summary>
    ''' The jobs of the other tabs of RunJob's Select.
    ''' </summary>
    Private Function RunTabsJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Dim user As XElement = _Data.FindUser("account", caller.UserName)
        Dim userId As Integer = If(user Is Nothing, 0, CInt(user.Attribute("userId")))
        Select Case name
            ' ---- tasks ----
            Case "LoadAllNotificationsByType", "LoadAllNotificationsByTypeAndUser", "LoadAllNotificationsByList"
                Dim forUser As Integer = If(p.ContainsKey("userId") AndAlso CInt(p("userId")) > 0, CInt(p("userId")), userId)
                Dim tasks As IEnumerable(Of XElement) = Notifications().Where(Function(n) Attr(n, "type") = Argument(p, "type") AndAlso IsVisibleTo(n, forUser) AndAlso
                                                                                  MatchesFilter(n, CInt(Argument(p, "filterType")), forUser))
                If CInt(Argument(p, "recordId")) > 0 Then tasks = tasks.Where(Function(n) Attr(n, "referenceTableId") = Argument(p, "tableId") AndAlso Attr(n, "referenceId") = Argument(p, "recordId"))
                If p.ContainsKey("taskListId") AndAlso CInt(p("taskListId")) > 0 Then tasks = tasks.Where(Function(n) Attr(n, "taskListId") = p("taskListId"))
                If p.ContainsKey("taskListIdList") AndAlso p("taskListIdList") <> "" Then tasks = tasks.Where(Function(n) p("taskListIdList").Split(";"c).Contains(Attr(n, "taskListId")))
                Return ListAnswer(tasks)
            Case "LoadNotificationById"
                Return ObjectAnswer(Notifications().FirstOrDefault(Function(n) Attr(n, "notificationId") = Argument(p, "notificationId")))
            Case "SaveNotification"
                Return SaveNotification(FirstObject(Argument(p, "notification")), user).ToString()
            Case "DeleteNotification"
                Dim task As XElement = Notifications().FirstOrDefault(Function(n) Attr(n, "notificationId") = Argument(p, "notificationId"))
                If task IsNot Nothing Then
                    task.Remove()
                    _Data.Save()
                End If
                Return String.Empty
            Case "MoveTask"
                Dim task As XElement = Notifications().FirstOrDefault(Function(n) Attr(n, "notificationId") = Argument(p, "moveTaskId"))
                If task IsNot Nothing Then
                    task.SetAttributeValue("taskListId", Argument(p, "moveToId"))
                    _Data.Save()
                End If
                Return String.Empty
            Case "TaskList_LoadById"
                Return ObjectAnswer(_Data.FindRecord("TaskList", "taskListId", Argument(p, "taskListId")))
            Case "TaskList_Save"
                Return SaveRecord(FirstObject(Argument(p, "taskList")), "TaskList", "taskListId").ToString()
            Case "UserInformation_LoadById"
                ' Who a task is assigned to, who made it: the user's information.
                Dim found As XElement = _Data.FindUser("userId", Argument(p, "userId"))
                If found Is Nothing Then Return String.Empty
                Return ObjectAnswer(New XElement("UserInformation", New XAttribute("displayName", Attr(found, "userName")),
                    found.Attributes().Where(Function(a) {"userId", "account", "domain", "initials", "firstName", "lastName", "description", "title", "department", "company", "managerId", "office", "userType", "hasPassword", "language", "isDefinedBySetting"}.Contains(a.Name.LocalName))))
            Case "Group_LoadGroupsByUserIdWithParents"
                ' The user's groups (GroupMember records) and the groups above them (GroupRelation): the agenda asks them for a meeting's jobs.
                Dim groupIds As New HashSet(Of String)(_Data.Records("GroupMember").Where(Function(m) Attr(m, "userId") = Argument(p, "userId")).Select(Function(m) Attr(m, "groupId")))
                Dim added As Boolean = True
                While added
                    Dim parents = _Data.Records("GroupRelation").Where(Function(r) groupIds.Contains(Attr(r, "childId"))).Select(Function(r) Attr(r, "parentId")).ToList()
                    added = parents.Aggregate(False, Function(any, parentId) groupIds.Add(parentId) OrElse any)
                End While
                Return ListAnswer(_Data.Records("Group").Where(Function(g) groupIds.Contains(Attr(g, "groupId"))))
            Case "TaskType_LoadById"
                Return ObjectAnswer(_Data.FindRecord("TaskType", "taskTypeId", Argument(p, "taskTypeId")))

            ' ---- subscriptions: an alert set on a record for its users ----
            Case "JobSubscriptionSave"
                Return SaveSubscription(FirstObject(Argument(p, "subscription")), userId).ToString()
            Case "JobSubscriptionLoadByObject"
                Return ObjectAnswer(Subscriptions(Argument(p, "tableId"), Argument(p, "recordId")).FirstOrDefault(Function(s) Attr(s, "ownerId") = userId.ToString()))
            Case "JobSubscriptionGetAllByObject"
                Return ListAnswer(Subscriptions(Argument(p, "tableId"), Argument(p, "recordId")))
            Case "JobSubscriptionDelete"
                For Each subscription As XElement In _Data.Records("Subscription").Where(Function(s) Attr(s, "subscriptionId") = Argument(p, "subscriptionId")).ToList()
                    subscription.Remove()
                Next
                _Data.Save()
                Return String.Empty

            ' ---- the alerts of the current user ----
            Case "Alert_LoadActive", "Alert_LoadNew", "AlertLoadActiveDesktopAlerts", "Alert_LoadCompleted"
                Dim alerts As List(Of XElement) = _Data.Records("AlertNotification").Where(Function(a) Attr(a, "userId") = userId.ToString() AndAlso
                    (name = "Alert_LoadCompleted") = (a.Attribute("completed") IsNot Nothing) AndAlso
                    (name <> "Alert_LoadNew" OrElse Attr(a, "isRead") <> "1") AndAlso
                    (name <> "AlertLoadActiveDesktopAlerts" OrElse (Attr(a, "isDesktop") = "1" AndAlso Attr(a, "desktopViewed") = ""))).ToList()
                If name = "Alert_LoadActive" OrElse name = "Alert_LoadNew" Then
                    ' Listed to the user: no longer new.
                    For Each alert As XElement In alerts.Where(Function(a) a.Attribute("listedByUser") Is Nothing)
                        alert.SetAttributeValue("listedByUser", DateTime.UtcNow.ToString("u"))
                        alert.SetAttributeValue("isRead", "1")
                    Next
                    _Data.Save()
                End If
                Return ListAnswer(alerts)
            Case "Alert_LoadById"
                Return ObjectAnswer(_Data.FindRecord("AlertNotification", "alertId", Argument(p, "alertId")))
            Case "Alert_Save"
                Dim alert As XElement = FirstObject(Argument(p, "alert"))
                Dim saved As XElement = _Data.FindRecord("AlertNotification", "alertId", Attr(alert, "alertId"))
                If saved Is Nothing Then Return SaveRecord(New XElement("AlertNotification", alert.Attributes()), "AlertNotification", "alertId").ToString()
                For Each attribute As XAttribute In alert.Attributes()
                    saved.SetAttributeValue(attribute.Name, attribute.Value)
                Next
                _Data.Save()
                Return Attr(saved, "alertId")
            Case "Alert_Complete", "Alert_Delete"
                Dim alert As XElement = _Data.FindRecord("AlertNotification", "alertId", Argument(p, "alertId"))
                If alert IsNot Nothing AndAlso Attr(alert, "userId") = userId.ToString() Then
                    If name = "Alert_Delete" Then alert.Remove() Else alert.SetAttributeValue("completed", DateTime.UtcNow.ToString("u"))
                    _Data.Save()
                End If
                Return String.Empty

            ' ---- the agenda: committees and their meetings (tree nodes too), agenda items (documents of a meeting) and their attachments ----
            Case "Agenda_CommitteeSave"
                Return SaveCommittee(FirstObject(Argument(p, "committee"))).ToString()
            Case "Agenda_CommitteeLoadById"
                Return ObjectAnswer(_Data.FindRecord("Committee", "id", Argument(p, "id")))
            Case "Agenda_MeetingSave"
                Return SaveMeeting(FirstObject(Argument(p, "meeting")), userId).ToString()
            Case "Agenda_MeetingLoadById"
                Return ObjectAnswer(_Data.FindRecord("AgendaMeeting", "agendaMeetingId", Argument(p, "meetingId")))
            Case "Agenda_Meeting_LoadByCommitteeId", "Agenda_MeetingLoadUpcoming", "Agenda_MeetingLoadCompleted"
                ' Upcoming: not ended yet; completed: ended (MeetingEnded and later).
                Return ListAnswer(_Data.Records("AgendaMeeting").Where(Function(m) Attr(m, "agendaCommitteeId") = Argument(p, "committeeId") AndAlso
                    (name = "Agenda_Meeting_LoadByCommitteeId" OrElse (name = "Agenda_MeetingLoadCompleted") = (CInt(If(Attr(m, "status") = "", "0", Attr(m, "status"))) >= MEETING_ENDED))).
                    OrderBy(Function(m) Attr(m, "start")))
            Case "Agenda_FolderSave"
                Dim folder As XElement = FirstObject(Argument(p, "folder"))
                folder.Name = "AgendaFolder"
                Dim folderId As Integer = SaveRecord(folder, "AgendaFolder", "id")
                SetTreeNode("AgendaFolderNode", folderId, NODETYPE_AGENDA_FOLDER, Attr(folder, "name"), Attr(folder, "parentId"), Attr(folder, "parentType"), New XAttribute("hasContent", "0"))
                Return folderId.ToString()
            Case "Agenda_FolderLoadById"
                ' Kept as AgendaFolder beside the file folders, answered in the model's Folder form.
                Dim folder As XElement = _Data.FindRecord("AgendaFolder", "id", Argument(p, "id"))
                Return ObjectAnswer(If(folder Is Nothing, Nothing, New XElement("Folder", folder.Attributes())))
            Case "Agenda_FolderDelete"
                RemoveAgendaRecord("AgendaFolder", "id", Argument(p, "id"), NODETYPE_AGENDA_FOLDER)
                Return String.Empty
            Case "Agenda_MeetingSaveStatus"
                Dim meeting As XElement = _Data.FindRecord("AgendaMeeting", "agendaMeetingId", Argument(p, "meetingId"))
                If meeting Is Nothing Then Return String.Empty
                meeting.SetAttributeValue("status", Argument(p, "status"))
                SaveMeeting(meeting, userId)
                Return String.Empty
            Case "Agenda_MeetingDelete"
                RemoveAgendaRecord("AgendaMeeting", "agendaMeetingId", Argument(p, "meetingId"), NODETYPE_AGENDA_MEETING)
                Return String.Empty
            Case "Agenda_CommitteeDelete"
                ' The committee leaves with its meetings.
                For Each meeting As XElement In _Data.Records("AgendaMeeting").Where(Function(m) Attr(m, "agendaCommitteeId") = Argument(p, "id")).ToList()
                    RemoveAgendaRecord("AgendaMeeting", "agendaMeetingId", Attr(meeting, "agendaMeetingId"), NODETYPE_AGENDA_MEETING)
                Next
                RemoveAgendaRecord("Committee", "id", Argument(p, "id"), NODETYPE_AGENDA_COMMITTEE)
                Return String.Empty
            Case "Agenda_CommitteeMemberLoadByCommitteeId"
                Return ListAnswer(_Data.Records("CommitteeMember").Where(Function(m) Attr(m, "commiteeId") = Argument(p, "committeeId")))
            Case "AgendaItem_Save"
                Return SaveAgendaItem(FirstObject(Argument(p, "agendaItem"))).ToString()
            Case "AgendaItem_LoadById"
                Return ObjectAnswer(_Data.FindRecord("AgendaItem", "agendaItemId", Argument(p, "agendaItemId")))
            Case "GartaNia_Fundamentals_Provider_AgendaAttachment_Save"
                Dim attachment As XElement = FirstObject(Argument(p, "agendaAttachment"))
                Dim document As XElement = ReferencedRecord(TABLE_DOCUMENT.ToString(), Attr(attachment, "documentId"))
                If document IsNot Nothing Then attachment.SetAttributeValue("extension", Attr(document, "extension"))
                Return SaveRecord(attachment, "AgendaAttachment", "agendaAttachmentId").ToString()
            Case "GartaNia_Fundamentals_Provider_AgendaAttachment_LoadById"
                Return ObjectAnswer(_Data.FindRecord("AgendaAttachment", "agendaAttachmentId", Argument(p, "agendaAttachmentId")))
            Case "GartaNia_Fundamentals_Provider_AgendaAttachment_LoadByAgendaItemId"
                Return ListAnswer(_Data.Records("AgendaAttachment").Where(Function(a) Attr(a, "agendaItemId") = Argument(p, "agendaItemId")).OrderBy(Function(a) CInt(If(Attr(a, "sorting") = "", "0", Attr(a, "sorting")))))
            ' ---- the journal: the files and documents filed under a journal item ----
            Case "GetOrganizationHierachyByItemId"
                Return ListAnswer(_Data.Nodes.Where(Function(n) {"File", "Document"}.Contains(n.Name.LocalName) AndAlso
                    Attr(If(_Data.FindRecord(n.Name.LocalName, "id", Attr(n, "id")), New XElement("none")), "journalItemId") = Argument(p, "itemId")).
                    Select(Function(n) HierarchyItem(n)).Where(Function(i) i IsNot Nothing))

            ' ---- digital post: the shipments a search query finds (who made them, their status, when they started) ----
            Case "LoadSearchQuery"
                Dim query As XElement = FirstObject(Argument(p, "searchQuery"))
                Dim since As DateTime = If(query.Attribute("startedDateFrom") Is Nothing, DateTime.MinValue, DateTime.Parse(Attr(query, "startedDateFrom"), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal))
                Dim till As DateTime = If(query.Attribute("startedDateTo") Is Nothing, DateTime.MaxValue, DateTime.Parse(Attr(query, "startedDateTo"), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal))
                Return ListAnswer(_Data.Records("Shipment").Where(Function(s) (query.Attribute("userId") Is Nothing OrElse Attr(s, "cBy") = Attr(query, "userId")) AndAlso
                    (query.Attribute("shipmentStatusId") Is Nothing OrElse Attr(s, "s") = Attr(query, "shipmentStatusId")) AndAlso
                    DateTime.Parse(Attr(s, "c"), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal) >= since AndAlso
                    DateTime.Parse(Attr(s, "c"), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal) <= till))
            Case "LoadMessagesByShipmentId"
                Return ListAnswer(_Data.Records("Message").Where(Function(m) Attr(m, "shId") = Argument(p, "shI")))
            Case "LoadShipmentById"
                Return ObjectAnswer(_Data.FindRecord("Shipment", "id", Argument(p, "id")))
            Case "LoadMessageById"
                Return ObjectAnswer(_Data.FindRecord("Message", "id", Argument(p, "id")))
            Case "RetryShipmentMessages"
                ' The failed messages of the shipment go to the post service again.
                Dim failed As List(Of XElement) = _Data.Records("Message").Where(Function(m) Attr(m, "shId") = Argument(p, "shipmentId") AndAlso (MessageStatus(m) And MESSAGE_FAILED) <> 0).ToList()
                failed.ForEach(AddressOf SendByPost)
                Return String.Empty
            Case "RetryMessage"
                Dim message As XElement = _Data.FindRecord("Message", "id", Argument(p, "id"))
                If message IsNot Nothing Then SendByPost(message)
                Return String.Empty

            ' ---- the journal's items (taxonomy items: a topic may be chosen for a file or document, a folder holds topics) ----
            Case "Taxonomy_Save"
                Dim saved As New XElement("TaxonomyItem", New XAttribute("id", Argument(p, "id")), New XAttribute("parentId", Argument(p, "parentId")),
                    New XAttribute("alias", Argument(p, "sAlias")), New XAttribute("displayName", Argument(p, "displayName")), New XAttribute("description", Argument(p, "description")),
                    New XAttribute("selectionAllowed", Argument(p, "selectionAllowed")), New XAttribute("synchronizeSource", Argument(p, "synchronizeSource")),
                    New XAttribute("synchronizeIdentifier", Argument(p, "synchronizeIdentifier")))
                Return SaveRecord(saved, "TaxonomyItem", "id").ToString()
            Case "Taxonomy_LoadById"
                Return ObjectAnswer(_Data.FindRecord("TaxonomyItem", "id", Argument(p, "itemId")))
            Case "Taxonomy_CheckName"
                ' True when no other item under the same parent has the name or the alias.
                Return (Not _Data.Records("TaxonomyItem").Any(Function(i) Attr(i, "id") <> Argument(p, "itemId") AndAlso Attr(i, "parentId") = Argument(p, "parentId") AndAlso
                    (String.Equals(Attr(i, "displayName"), Argument(p, "name"), StringComparison.OrdinalIgnoreCase) OrElse (Argument(p, "alias") <> "" AndAlso Attr(i, "alias") = Argument(p, "alias"))))).ToString()
            Case "Taxonomy_Delete"
                ' The item and the items below it.
                Dim ids As New HashSet(Of String) From {Argument(p, "itemId")}
                Dim found As Integer
                Do
                    found = ids.Count
                    ids.UnionWith(_Data.Records("TaxonomyItem").Where(Function(i) ids.Contains(Attr(i, "parentId"))).Select(Function(i) Attr(i, "id")).ToList())
                Loop While ids.Count > found
                _Data.Records("TaxonomyItem").Where(Function(i) ids.Contains(Attr(i, "id"))).ToList().ForEach(Sub(i) i.Remove())
                _Data.Save()
                Return String.Empty

            ' ---- signing: the envelopes sent for signing (the signing service keeps their signers and documents) ----
            Case "Envelope_Save"
                Dim envelope As XElement = FirstObject(Argument(p, "envelope"))
                If Attr(envelope, "internalEnvelopeId") = "" OrElse Attr(envelope, "internalEnvelopeId") = "0" Then
                    envelope.SetAttributeValue("createdById", userId)
                    envelope.SetAttributeValue("created", DateTime.UtcNow.ToString("u"))
                End If
                Return SaveRecord(New XElement("Envelope", envelope.Attributes(), envelope.Elements()), "Envelope", "internalEnvelopeId").ToString()
            Case "Envelope_LoadById"
                Return ObjectAnswer(_Data.FindRecord("Envelope", "internalEnvelopeId", Argument(p, "internalEnvelopeId")))
            Case "Envelope_LoadActive"
                ' Created and running envelopes.
                Return ListAnswer(_Data.Records("Envelope").Where(Function(e) {"0", "1"}.Contains(Attr(e, "status"))))

            ' ---- external publishing: the sites, and the documents published on them ----
            Case "ExternalPublish_Sites_LoadAll"
                Return ListAnswer(_Data.Records("ExternalPublishSite"))
            Case "ExternalPublishSite_LoadById"
                Return ObjectAnswer(_Data.FindRecord("ExternalPublishSite", "externalPublishSiteId", Argument(p, "id")))
            Case "ExternalPublishedElement_Publish"
                Return ObjectAnswer(PublishOnSite(Argument(p, "itemId"), Argument(p, "itemTableId"), Argument(p, "externalPublishSiteId"), FirstObject(Argument(p, "externalPublishNode")), user))
            Case "ExternalPublishedElement_LoadAll", "ExternalPublishedElement_LoadFiltered"
                Return ListAnswer(_Data.Records("ExternalPublishedElement"))
            Case "ExternalPublishedElement_LoadByRecordId"
                Return ListAnswer(_Data.Records("ExternalPublishedElement").Where(Function(e) Attr(e, "recordId") = Argument(p, "recordId") AndAlso Attr(e, "tableId") = Argument(p, "tableId")))
            Case "ExternalPublishedElement_Republish"
                ' The document's current content replaces the file on the site; the element is published anew.
                Dim element As XElement = _Data.FindRecord("ExternalPublishedElement", "externalPublishedElementId", Argument(p, "id"))
                If element Is Nothing Then Return Nothing
                Dim node As New XElement("ExternalPublishNode", New XAttribute("path", Attr(element, "externalPublishNode")), New XAttribute("name", Attr(element, "remoteParentName")))
                Dim republished As XElement = PublishOnSite(Attr(element, "recordId"), Attr(element, "tableId"), Attr(element, "externalPublishSiteId"), node, user)
                element.Remove()
                _Data.Save()
                Return ObjectAnswer(republished)
            Case "ExternalPublishedElement_Unpublish"
                ' The file leaves the site, the element the list.
                Dim element As XElement = _Data.FindRecord("ExternalPublishedElement", "externalPublishedElementId", Argument(p, "id"))
                If element IsNot Nothing Then
                    IO.File.Delete(Attr(element, "location"))
                    element.Remove()
                    _Data.Save()
                End If
                Return String.Empty

        End Select
        Return Nothing
    End Function

#Region " Tasks "

    Private Function Notifications() As IEnumerable(Of XElement)
        Return _Data.Records("TaskNotification")
    End Function

    Private Shared Function Attr(ByVal element As XElement, ByVal name As String) As String
        Return If(CStr(element.Attribute(name)), String.Empty)
    End Function

    ''' <summary>
    ''' A task is the business of who made it and who it is assigned to.
    ''' </summary>
    Private Shared Function IsVisibleTo(ByVal task As XElement, ByVal userId As Integer) As Boolean
        Return Attr(task, "createdById") = userId.ToString() OrElse Attr(task, "assignedToId") = userId.ToString()
    End Function

    ''' <summary>
    ''' Notification.FilterType: the flags given each narrow the list; All alone narrows nothing.
    ''' </summary>
    Private Shared Function MatchesFilter(ByVal task As XElement, ByVal filter As Integer, ByVal userId As Integer) As Boolean
        Dim assignedTo As Integer = CInt(If(Attr(task, "assignedToId") = "", "0", Attr(task, "assignedToId")))
        Dim createdBy As Integer = CInt(If(Attr(task, "createdById") = "", "0", Attr(task, "createdById")))
        Dim completed As Boolean = Attr(task, "status") = TASK_STATUS_COMPLETED.ToString()
        Dim due As DateTime
        Dim hasDue As Boolean = DateTime.TryParse(Attr(task, "dueDate"), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal, due) AndAlso due.Year > 1
        If (filter And FILTER_COMPLETED) <> 0 AndAlso Not completed Then Return False
        If (filter And FILTER_UNCOMPLETED) <> 0 AndAlso completed Then Return False
        If (filter And FILTER_OVERDUE) <> 0 AndAlso (completed OrElse Not hasDue OrElse due >= DateTime.UtcNow) Then Return False
        If (filter And FILTER_SEVEN_DAYS) <> 0 AndAlso (Not hasDue OrElse due > DateTime.UtcNow.AddDays(7)) Then Return False
        If (filter And FILTER_ASSIGNED_TO_ME) <> 0 AndAlso Not (assignedTo = userId OrElse (assignedTo = 0 AndAlso createdBy = userId)) Then Return False
        If (filter And FILTER_ASSIGNED_BY_ME) <> 0 AndAlso Not (createdBy = userId AndAlso assignedTo <> 0 AndAlso assignedTo <> userId) Then Return False
        If (filter And FILTER_UNASSIGNED) <> 0 AndAlso assignedTo <> 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Stores the task as the client wrote it: a new one gets its id, creator and creation time;
    ''' either gets the editor, the title of the record it refers to and its task list's name.
    ''' A change to a document or file by one user fires the alerts others set on it.
    ''' </summary>
    Private Function SaveNotification(ByVal task As XElement, ByVal user As XElement) As Integer
        Dim now As String = DateTime.UtcNow.ToString("u")
        Dim id As Integer = CInt(If(Attr(task, "notificationId") = "", "0", Attr(task, "notificationId")))
        Dim saved As XElement = If(id > 0, Notifications().FirstOrDefault(Function(n) Attr(n, "notificationId") = id.ToString()), Nothing)
        If saved Is Nothing Then
            id = NextId(Notifications(), "notificationId")
            task.SetAttributeValue("notificationId", id)
            task.SetAttributeValue("created", now)
            task.SetAttributeValue("createdById", CStr(user.Attribute("userId")))
            task.SetAttributeValue("createdBy_DisplayName", CStr(user.Attribute("userName")))
        Else
            For Each kept As String In {"created", "createdById", "createdBy_DisplayName"}
                task.SetAttributeValue(kept, Attr(saved, kept))
            Next
        End If
        task.SetAttributeValue("lastEdited", now)
        task.SetAttributeValue("lastEditedBy", CStr(user.Attribute("userId")))
        task.SetAttributeValue("lastEditedByName", CStr(user.Attribute("userName")))
        Dim referenced As XElement = ReferencedRecord(Attr(task, "referenceTableId"), Attr(task, "referenceId"))
        If referenced IsNot Nothing Then
            task.SetAttributeValue("referenceTitle", Attr(referenced, "name"))
            If Attr(task, "referenceTableId") = TABLE_DOCUMENT.ToString() Then task.SetAttributeValue("referenceDocumentFileId", Attr(referenced, "FileID"))
        End If
        Dim taskList As XElement = _Data.FindRecord("TaskList", "taskListId", Attr(task, "taskListId"))
        task.SetAttributeValue("taskListName", If(taskList Is Nothing, "", Attr(taskList, "name")))
        If saved Is Nothing Then
            _Data.AddRecord(task)
        Else
            saved.ReplaceWith(task)
            _Data.Save()
        End If
        If referenced IsNot Nothing Then
            FireAlerts(Attr(task, "referenceTableId"), Attr(task, "referenceId"), Attr(referenced, "name"), user,
                       String.Format("Task ""{0}"" {1} by {2}", Attr(task, "subject"), If(saved Is Nothing, "added", "changed"), CStr(user.Attribute("userName"))))
        End If
        Return id
    End Function

    ''' <summary>
    ''' The tree node of the document or file (tableId) with that id; Nothing for other records.
    ''' </summary>
    Private Function ReferencedRecord(ByVal tableId As String, ByVal recordId As String) As XElement
        Dim nodeType As String = If(tableId = TABLE_DOCUMENT.ToString(), NODETYPE_DOCUMENT.ToString(), If(tableId = TABLE_FILE.ToString(), NODETYPE_FILE.ToString(), Nothing))
        If nodeType Is Nothing Then Return Nothing
        Return _Data.Nodes.FirstOrDefault(Function(n) Attr(n, "id") = recordId AndAlso Attr(n, "nodeType") = nodeType)
    End Function

    Private Shared Function NextId(ByVal records As IEnumerable(Of XElement), ByVal idAttribute As String) As Integer
        Return records.Select(Function(r) CInt(If(Attr(r, idAttribute) = "", "0", Attr(r, idAttribute)))).DefaultIfEmpty(0).Max() + 1
    End Function

    ''' <summary>
    ''' Stores record (element named elementName) under a new id when it has none, else in place of
    ''' the stored one; the id.
    ''' </summary>
    Private Function SaveRecord(ByVal record As XElement, ByVal elementName As String, ByVal idAttribute As String) As Integer
        Dim id As Integer = CInt(If(Attr(record, idAttribute) = "", "0", Attr(record, idAttribute)))
        Dim saved As XElement = If(id > 0, _Data.FindRecord(elementName, idAttribute, id.ToString()), Nothing)
        If saved IsNot Nothing Then
            saved.ReplaceWith(record)
            _Data.Save()
            Return id
        End If
        id = NextId(_Data.Records(elementName), idAttribute)
        record.SetAttributeValue(idAttribute, id)
        _Data.AddRecord(record)
        Return id
    End Function

#End Region

#Region " Agenda "

    ''' <summary>
    ''' Stores the committee and shows it in the agenda tree under the node it was made in.
    ''' </summary>
    Private Function SaveCommittee(ByVal committee As XElement) As Integer
        Dim id As Integer = SaveRecord(committee, "Committee", "id")
        SetTreeNode("AgendaCommitteeNode", id, NODETYPE_AGENDA_COMMITTEE, Attr(committee, "name"), Attr(committee, "parentId"), Attr(committee, "parentType"),
                    New XAttribute("hasContent", "0"))
        Return id
    End Function

    ''' <summary>
    ''' Stores the meeting (a new one with its creator and creation time) and shows it in the
    ''' agenda tree under its committee.
    ''' </summary>
    Private Function SaveMeeting(ByVal meeting As XElement, ByVal userId As Integer) As Integer
        If Attr(meeting, "agendaMeetingId") = "" OrElse Attr(meeting, "agendaMeetingId") = "0" Then
            meeting.SetAttributeValue("created", DateTime.UtcNow.ToString("u"))
            meeting.SetAttributeValue("createdBy", userId)
        End If
        Dim id As Integer = SaveRecord(meeting, "AgendaMeeting", "agendaMeetingId")
        SetTreeNode("AgendaMeetingNode", id, NODETYPE_AGENDA_MEETING, Attr(meeting, "title"), Attr(meeting, "agendaCommitteeId"), NODETYPE_AGENDA_COMMITTEE.ToString(),
                    New XAttribute("agendaCommitteeId", Attr(meeting, "agendaCommitteeId")), New XAttribute("location", Attr(meeting, "location")),
                    New XAttribute("start", Attr(meeting, "start")), New XAttribute("end", Attr(meeting, "end")), New XAttribute("ended", If(Attr(meeting, "ended") = "", Attr(meeting, "end"), Attr(meeting, "ended"))),
                    New XAttribute("info", Attr(meeting, "info")), New XAttribute("responsible", Attr(meeting, "responsible")), New XAttribute("status", Attr(meeting, "status")),
                    New XAttribute("createdBy", Attr(meeting, "createdBy")), New XAttribute("created", Attr(meeting, "created")))
        Return id
    End Function

    ''' <summary>
    ''' Stores the agenda item; a new one gets its document (made empty, to be written later)
    ''' under its meeting: the agenda item the explorer lists.
    ''' </summary>
    Private Function SaveAgendaItem(ByVal item As XElement) As Integer
        Dim isNew As Boolean = Attr(item, "agendaItemId") = "" OrElse Attr(item, "agendaItemId") = "0"
        If isNew Then item.SetAttributeValue("documentId", NextId(_Data.Nodes.Where(Function(n) Attr(n, "nodeType") = NODETYPE_DOCUMENT.ToString()), "id"))
        Dim id As Integer = SaveRecord(item, "AgendaItem", "agendaItemId")
        If isNew Then
            _Data.AddNode(New XElement("Document", New XAttribute("id", Attr(item, "documentId")), New XAttribute("name", Attr(item, "title")),
                New XAttribute("parent", Attr(item, "meetingId")), New XAttribute("parentNodeType", NODETYPE_AGENDA_MEETING), New XAttribute("nodeType", NODETYPE_DOCUMENT),
                New XAttribute("checkedoutto", "0"), New XAttribute("extension", "docx"), New XAttribute("isshortcut", "0"), New XAttribute("published", "0"),
                New XAttribute("documentTypeId", "1"), New XAttribute("FileID", "0"), New XAttribute("fileSize", "0"), New XAttribute("isOffline", "0"),
                New XAttribute("offlineState", "0"), New XAttribute("majorVersion", "0"), New XAttribute("minorVersion", "1"), New XAttribute("agendaItemId", id)))
        End If
        Return id
    End Function

    ''' <summary>The agenda record (element name, id attribute and id) leaves the data with its tree node.</summary>
    Private Sub RemoveAgendaRecord(ByVal elementName As String, ByVal idAttribute As String, ByVal id As String, ByVal nodeType As Integer)
        Dim record As XElement = _Data.FindRecord(elementName, idAttribute, id)
        If record IsNot Nothing Then record.Remove()
        Dim node As XElement = _Data.Nodes.FirstOrDefault(Function(n) Attr(n, "id") = id AndAlso Attr(n, "nodeType") = nodeType.ToString())
        If node IsNot Nothing Then node.Remove()
        _Data.Save()
    End Sub

    ''' <summary>
    ''' The tree node (element name, id and node type) with the given name and parent: added, or
    ''' the stored one changed.
    ''' </summary>
    Private Sub SetTreeNode(ByVal elementName As String, ByVal id As Integer, ByVal nodeType As Integer, ByVal nodeName As String, ByVal parent As String, ByVal parentNodeType As String, ByVal ParamArray more As XAttribute())
        Dim node As New XElement(elementName, New XAttribute("id", id), New XAttribute("name", nodeName), New XAttribute("parent", parent),
                                 New XAttribute("parentNodeType", parentNodeType), New XAttribute("nodeType", nodeType), more)
        Dim stored As XElement = _Data.Nodes.FirstOrDefault(Function(n) Attr(n, "id") = id.ToString() AndAlso Attr(n, "nodeType") = nodeType.ToString())
        If stored Is Nothing Then
            _Data.AddNode(node)
        Else
            stored.ReplaceWith(node)
            _Data.Save()
        End If
    End Sub

#End Region

#Region " Journal "

    ''' <summary>
    ''' The journal tree's level under a journal item (parentType JournalItem), or its top level
    ''' (parentType Item, parent 0): the journal items as JournalItemNode elements. Nothing for the
    ''' levels of other trees.
    ''' </summary>
    Private Function JournalTreeLevel(ByVal p As Dictionary(Of String, String)) As IEnumerable(Of XElement)
        Dim parentType As Integer = CInt(Argument(p, "parentType"))
        If parentType <> NODETYPE_JOURNAL_TOP AndAlso parentType <> NODETYPE_JOURNAL_ITEM Then Return Nothing
        Dim parentId As String = If(parentType = NODETYPE_JOURNAL_TOP, "0", Argument(p, "parentId"))
        Dim items As List(Of XElement) = _Data.Records("TaxonomyItem").ToList()
        Return items.Where(Function(i) Attr(i, "parentId") = parentId).Select(Function(i) New XElement("JournalItemNode",
            New XAttribute("id", Attr(i, "id")), New XAttribute("name", Attr(i, "displayName")), New XAttribute("alias", Attr(i, "alias")),
            New XAttribute("parent", parentId), New XAttribute("parentNodeType", If(parentId = "0", NODETYPE_JOURNAL_TOP, NODETYPE_JOURNAL_ITEM)),
            New XAttribute("nodeType", NODETYPE_JOURNAL_ITEM), New XAttribute("hasChildren", If(items.Any(Function(c) Attr(c, "parentId") = Attr(i, "id")), "1", "0")))).ToList()
    End Function

#End Region

#Region " External publishing: the publishing site "

    ''' <summary>
    ''' The publishing site (a server of its own in production) as the application server uses it,
    ''' here a file site: the document's current content is written as "title.extension" into the
    ''' folder the node names, and the published element records where it went and who published it.
    ''' </summary>
    Private Function PublishOnSite(ByVal itemId As String, ByVal tableId As String, ByVal siteId As String, ByVal node As XElement, ByVal user As XElement) As XElement
        Dim site As XElement = _Data.FindRecord("ExternalPublishSite", "externalPublishSiteId", siteId)
        Dim document As XElement = _Data.Nodes.FirstOrDefault(Function(n) Attr(n, "id") = itemId AndAlso Attr(n, "nodeType") = NODETYPE_DOCUMENT.ToString())
        If site Is Nothing OrElse document Is Nothing Then Return Nothing
        Dim content As XElement = ReadPackage(New XElement("DocumentContent", New XAttribute("documentId", itemId), New XAttribute("versionId", "0")))
        IO.Directory.CreateDirectory(Attr(node, "path"))
        Dim location As String = IO.Path.Combine(Attr(node, "path"), Attr(document, "name") & "." & Attr(document, "extension"))
        IO.File.WriteAllBytes(location, Convert.FromBase64String(Attr(content, "content")))
        Dim now As String = DateTime.UtcNow.ToString("u")
        Dim element As New XElement("ExternalPublishedElement", New XAttribute("recordId", itemId), New XAttribute("tableId", tableId),
            New XAttribute("externalPublishSiteId", siteId), New XAttribute("externalPublishSiteName", Attr(site, "name")), New XAttribute("remoteRecordId", "0"),
            New XAttribute("remoteParentId", "0"), New XAttribute("externalPublishNode", Attr(node, "path")), New XAttribute("destinationGuid", Guid.NewGuid().ToString()),
            New XAttribute("remoteParentName", Attr(node, "name")), New XAttribute("publishDate", now), New XAttribute("publishVersion", Attr(document, "majorVersion")),
            New XAttribute("publishName", IO.Path.GetFileName(location)), New XAttribute("publishedBy", Attr(user, "userId")), New XAttribute("publishedByName", Attr(user, "userName")),
            New XAttribute("lastEdited", now), New XAttribute("lastEditedBy", Attr(user, "userId")), New XAttribute("lastEditedBy_DisplayName", Attr(user, "userName")),
            New XAttribute("majorVersion", Attr(document, "majorVersion")), New XAttribute("title", Attr(document, "name")), New XAttribute("extension", Attr(document, "extension")),
            New XAttribute("location", location))
        SaveRecord(element, "ExternalPublishedElement", "externalPublishedElementId")
        Return element
    End Function

#End Region

#Region " Digital post: the post service "

    ''' <summary>
    ''' The post service (a server of its own in production) as the application server uses it: a
    ''' message whose recipient has a digital post address (a company's CVR number, a person's CPR
    ''' number) is delivered into the recipient's post box (a DigitalPostDelivery record) and gets
    ''' the technical receipt; a recipient without one is not subscribed (the message is processed
    ''' without sending, to be printed); an unknown recipient fails. The shipment then is completed,
    ''' completed with errors, or still running.
    ''' </summary>
    Private Sub SendByPost(ByVal message As XElement)
        Dim contact As XElement = _Data.Records("Company").Concat(_Data.Records("Person")).FirstOrDefault(Function(c) Attr(c, "contactId") = Attr(message, "cId"))
        Dim shipment As XElement = _Data.FindRecord("Shipment", "id", Attr(message, "shId"))
        Dim status As Integer = MessageStatus(message) And Not (MESSAGE_FAILED Or MESSAGE_SENT Or MESSAGE_NOT_SUBSCRIBED)
        message.SetAttributeValue("err", Nothing)
        If contact Is Nothing Then
            status = status Or MESSAGE_FAILED
            message.SetAttributeValue("err", "Unknown recipient " & Attr(message, "cId"))
        Else
            Dim address As String = If(contact.Name.LocalName = "Company", Attr(contact, "cVR"), Attr(contact, "cpr"))
            message.SetAttributeValue("cDN", Attr(contact, "displayName"))
            message.SetAttributeValue("recipientSubscribed", address <> "")
            If address = "" Then
                status = status Or MESSAGE_NOT_SUBSCRIBED
            Else
                Dim uuid As String = Guid.NewGuid().ToString()
                _Data.AddRecord(New XElement("DigitalPostDelivery", New XAttribute("messageId", Attr(message, "id")), New XAttribute("address", address),
                    New XAttribute("documentId", If(shipment Is Nothing, "", Attr(shipment, "dId"))), New XAttribute("title", If(shipment Is Nothing, "", Attr(shipment, "m"))),
                    New XAttribute("messageUUID", uuid), New XAttribute("delivered", DateTime.UtcNow.ToString("u"))))
                status = status Or MESSAGE_SENT
                message.SetAttributeValue("msgUID", uuid)
                message.SetAttributeValue("tR", "Delivered to " & address & " as " & uuid)
            End If
        End If
        message.SetAttributeValue("s", status)
        message.SetAttributeValue("lastEdited", DateTime.UtcNow.ToString("u"))
        If shipment IsNot Nothing Then
            Dim messages As List(Of XElement) = _Data.Records("Message").Where(Function(m) Attr(m, "shId") = Attr(message, "shId")).ToList()
            shipment.SetAttributeValue("s", If(messages.Any(Function(m) (MessageStatus(m) And MESSAGE_FAILED) <> 0), SHIPMENT_COMPLETED_WITH_ERRORS,
                If(messages.All(Function(m) (MessageStatus(m) And (MESSAGE_SENT Or MESSAGE_NOT_SUBSCRIBED)) <> 0), SHIPMENT_COMPLETED, SHIPMENT_RUNNING)))
        End If
        _Data.Save()
    End Sub

    Private Shared Function MessageStatus(ByVal message As XElement) As Integer
        Return CInt(If(Attr(message, "s") = "", "1", Attr(message, "s")))
    End Function

#End Region

#Region " Subscriptions and alerts "

    Private Function Subscriptions(ByVal tableId As String, ByVal recordId As String) As IEnumerable(Of XElement)
        Return _Data.Records("Subscription").Where(Function(s) Attr(s, "tableId") = tableId AndAlso Attr(s, "recordId") = recordId)
    End Function

    ''' <summary>
    ''' Stores the subscription; a new one belongs to the user who saves it and, when it names no
    ''' users, is that user's own.
    ''' </summary>
    Private Function SaveSubscription(ByVal subscription As XElement, ByVal userId As Integer) As Integer
        If Attr(subscription, "ownerId") = "" OrElse Attr(subscription, "ownerId") = "0" Then subscription.SetAttributeValue("ownerId", userId)
        Dim users As XElement = subscription.Element("subscriptionUsers")
        If users Is Nothing OrElse Not users.Elements().Any() Then
            subscription.SetElementValue("subscriptionUsers", Nothing)
            subscription.Add(New XElement("subscriptionUsers", New XElement("SubscriptionUser", New XAttribute("userId", Attr(subscription, "ownerId")))))
        End If
        Return SaveRecord(subscription, "Subscription", "subscriptionId")
    End Function

    ''' <summary>
    ''' The alerts set on the record (its subscriptions) fire for their users, except for the user
    ''' who made the change: a new AlertNotification (event type Notification, shown on the desktop)
    ''' that tells what was changed and leads to the record.
    ''' </summary>
    Private Sub FireAlerts(ByVal tableId As String, ByVal recordId As String, ByVal title As String, ByVal changedBy As XElement, ByVal change As String)
        Dim nodeType As String = If(tableId = TABLE_DOCUMENT.ToString(), NODETYPE_DOCUMENT.ToString(), NODETYPE_FILE.ToString())
        Dim changedById As String = CStr(changedBy.Attribute("userId"))
        Dim alerted As New HashSet(Of String)
        For Each subscription As XElement In Subscriptions(tableId, recordId).ToList()
            For Each subscribed As XElement In subscription.Descendants("SubscriptionUser")
                Dim alertUser As String = Attr(subscribed, "userId")
                If alertUser = changedById OrElse Not alerted.Add(alertUser) Then Continue For
                Dim message As New XElement("AlertNotification", New XAttribute("alertMessage", title & ": " & change), New XAttribute("isFolowTypeLocate", "true"))
                SaveRecord(New XElement("AlertNotification",
                    New XAttribute("userId", alertUser), New XAttribute("eventNodeType", nodeType), New XAttribute("eventRecordId", recordId),
                    New XAttribute("eventType", ALERT_EVENT_NOTIFICATION), New XAttribute("eventUserId", changedById),
                    New XAttribute("occurred", DateTime.UtcNow.ToString("u")), New XAttribute("pinned", "false"), New XAttribute("deskTopAlert", "true"),
                    New XAttribute("mobileAlert", "false"), New XAttribute("isFromConversationControl", "false"), New XAttribute("reactivateAlert", "false"),
                    New XAttribute("firstChildAlertId", "0"), New XAttribute("childItemsCount", "0"), New XAttribute("isRead", "0"), New XAttribute("isDesktop", "1"),
                    New XAttribute("customData", New XElement("object", message).ToString(SaveOptions.DisableFormatting))), "AlertNotification", "alertId")
            Next
        Next
    End Sub

#End Region

End Class
