' Stands in for the jobs of the GartaNia application server behind the client's other ribbon tabs
' (issue 20): the tasks (notifications of the task type) and their task lists and types, the alerts
' of a user and the subscriptions (alerts set on a document or file) that make them, the agenda
' (committees, meetings, agenda items and the documents attached to them), the journal, digital
' post, mail lists and external publishing. Each answers from the data file in the element form the
' client's model writes and reads; what the client saves is stored and loaded back.
Partial Public Class JobHandler

    Private Const TASK_STATUS_COMPLETED As Integer = 2
    Private Const ALERT_EVENT_NOTIFICATION As Integer = 5
    Private Const NODETYPE_AGENDA_MEETING As Integer = 79
    Private Const NODETYPE_AGENDA_COMMITTEE As Integer = 91
    Private Const MEETING_ENDED As Integer = 4

    ' Notification.FilterType, a flag each.
    Private Const FILTER_ALL As Integer = 1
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
                Dim tasks As IEnumerable(Of XElement) = Notifications().Where(Function(n) Attr(n, "type") = P_(p, "type") AndAlso IsVisibleTo(n, forUser) AndAlso
                                                                                  MatchesFilter(n, CInt(P_(p, "filterType")), forUser))
                If CInt(P_(p, "recordId")) > 0 Then tasks = tasks.Where(Function(n) Attr(n, "referenceTableId") = P_(p, "tableId") AndAlso Attr(n, "referenceId") = P_(p, "recordId"))
                If p.ContainsKey("taskListId") AndAlso CInt(p("taskListId")) > 0 Then tasks = tasks.Where(Function(n) Attr(n, "taskListId") = p("taskListId"))
                If p.ContainsKey("taskListIdList") AndAlso p("taskListIdList") <> "" Then tasks = tasks.Where(Function(n) p("taskListIdList").Split(";"c).Contains(Attr(n, "taskListId")))
                Return ListAnswer(tasks)
            Case "LoadNotificationById"
                Return ObjectAnswer(Notifications().FirstOrDefault(Function(n) Attr(n, "notificationId") = P_(p, "notificationId")))
            Case "SaveNotification"
                Return SaveNotification(FirstObject(P_(p, "notification")), user).ToString()
            Case "DeleteNotification"
                Dim task As XElement = Notifications().FirstOrDefault(Function(n) Attr(n, "notificationId") = P_(p, "notificationId"))
                If task IsNot Nothing Then
                    task.Remove()
                    _Data.Save()
                End If
                Return String.Empty
            Case "MoveTask"
                Dim task As XElement = Notifications().FirstOrDefault(Function(n) Attr(n, "notificationId") = P_(p, "moveTaskId"))
                If task IsNot Nothing Then
                    task.SetAttributeValue("taskListId", P_(p, "moveToId"))
                    _Data.Save()
                End If
                Return String.Empty
            Case "TaskList_LoadById"
                Return ObjectAnswer(_Data.FindRecord("TaskList", "taskListId", P_(p, "taskListId")))
            Case "TaskList_Save"
                Return SaveRecord(FirstObject(P_(p, "taskList")), "TaskList", "taskListId").ToString()
            Case "UserInformation_LoadById"
                ' Who a task is assigned to, who made it: the user's information.
                Dim found As XElement = _Data.FindUser("userId", P_(p, "userId"))
                If found Is Nothing Then Return String.Empty
                Return ObjectAnswer(New XElement("UserInformation", New XAttribute("displayName", Attr(found, "userName")),
                    found.Attributes().Where(Function(a) {"userId", "account", "domain", "initials", "firstName", "lastName", "description", "title", "department", "company", "managerId", "office", "userType", "hasPassword", "language", "isDefinedBySetting"}.Contains(a.Name.LocalName))))
            Case "Group_LoadGroupsByUserIdWithParents"
                ' The user's groups (GroupMember records) and the groups above them (GroupRelation): the agenda asks them for a meeting's jobs.
                Dim groupIds As New HashSet(Of String)(_Data.Records("GroupMember").Where(Function(m) Attr(m, "userId") = P_(p, "userId")).Select(Function(m) Attr(m, "groupId")))
                Dim added As Boolean = True
                While added
                    Dim parents = _Data.Records("GroupRelation").Where(Function(r) groupIds.Contains(Attr(r, "childId"))).Select(Function(r) Attr(r, "parentId")).ToList()
                    added = parents.Aggregate(False, Function(any, parentId) groupIds.Add(parentId) OrElse any)
                End While
                Return ListAnswer(_Data.Records("Group").Where(Function(g) groupIds.Contains(Attr(g, "groupId"))))
            Case "TaskType_LoadById"
                Return ObjectAnswer(_Data.FindRecord("TaskType", "taskTypeId", P_(p, "taskTypeId")))

            ' ---- subscriptions: an alert set on a record for its users ----
            Case "JobSubscriptionSave"
                Return SaveSubscription(FirstObject(P_(p, "subscription")), userId).ToString()
            Case "JobSubscriptionLoadByObject"
                Return ObjectAnswer(Subscriptions(P_(p, "tableId"), P_(p, "recordId")).FirstOrDefault(Function(s) Attr(s, "ownerId") = userId.ToString()))
            Case "JobSubscriptionGetAllByObject"
                Return ListAnswer(Subscriptions(P_(p, "tableId"), P_(p, "recordId")))
            Case "JobSubscriptionDelete"
                For Each subscription As XElement In _Data.Records("Subscription").Where(Function(s) Attr(s, "subscriptionId") = P_(p, "subscriptionId")).ToList()
                    subscription.Remove()
                Next
                _Data.Save()
                Return String.Empty

            ' ---- the alerts of the current user ----
            Case "Alert_LoadActive", "Alert_LoadNew", "AlertLoadActiveDesktopAlerts", "Alert_LoadCompleted"
                Dim alerts As List(Of XElement) = _Data.Records("AlertNotification").Where(Function(a) Attr(a, "userId") = userId.ToString() AndAlso
                    (name = "Alert_LoadCompleted") = (a.Attribute("completed") IsNot Nothing) AndAlso
                    (name <> "Alert_LoadNew" OrElse Attr(a, "isRead") <> "1") AndAlso
                    (name <> "AlertLoadActiveDesktopAlerts" OrElse Attr(a, "isDesktop") = "1")).ToList()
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
                Return ObjectAnswer(_Data.FindRecord("AlertNotification", "alertId", P_(p, "alertId")))
            Case "Alert_Save"
                Dim alert As XElement = FirstObject(P_(p, "alert"))
                Dim saved As XElement = _Data.FindRecord("AlertNotification", "alertId", Attr(alert, "alertId"))
                If saved Is Nothing Then Return SaveRecord(New XElement("AlertNotification", alert.Attributes()), "AlertNotification", "alertId").ToString()
                For Each attribute As XAttribute In alert.Attributes()
                    saved.SetAttributeValue(attribute.Name, attribute.Value)
                Next
                _Data.Save()
                Return Attr(saved, "alertId")
            Case "Alert_Complete", "Alert_Delete"
                Dim alert As XElement = _Data.FindRecord("AlertNotification", "alertId", P_(p, "alertId"))
                If alert IsNot Nothing AndAlso Attr(alert, "userId") = userId.ToString() Then
                    If name = "Alert_Delete" Then alert.Remove() Else alert.SetAttributeValue("completed", DateTime.UtcNow.ToString("u"))
                    _Data.Save()
                End If
                Return String.Empty

            ' ---- the agenda: committees and their meetings (tree nodes too), agenda items (documents of a meeting) and their attachments ----
            Case "Agenda_CommitteeSave"
                Return SaveCommittee(FirstObject(P_(p, "committee"))).ToString()
            Case "Agenda_CommitteeLoadById"
                Return ObjectAnswer(_Data.FindRecord("Committee", "id", P_(p, "id")))
            Case "Agenda_MeetingSave"
                Return SaveMeeting(FirstObject(P_(p, "meeting")), userId).ToString()
            Case "Agenda_MeetingLoadById"
                Return ObjectAnswer(_Data.FindRecord("AgendaMeeting", "agendaMeetingId", P_(p, "meetingId")))
            Case "Agenda_Meeting_LoadByCommitteeId", "Agenda_MeetingLoadUpcoming", "Agenda_MeetingLoadCompleted"
                ' Upcoming: not ended yet; completed: ended (MeetingEnded and later).
                Return ListAnswer(_Data.Records("AgendaMeeting").Where(Function(m) Attr(m, "agendaCommitteeId") = P_(p, "committeeId") AndAlso
                    (name = "Agenda_Meeting_LoadByCommitteeId" OrElse (name = "Agenda_MeetingLoadCompleted") = (CInt(If(Attr(m, "status") = "", "0", Attr(m, "status"))) >= MEETING_ENDED))).
                    OrderBy(Function(m) Attr(m, "start")))
            Case "Agenda_CommitteeMemberLoadByCommitteeId"
                Return ListAnswer(_Data.Records("CommitteeMember").Where(Function(m) Attr(m, "committeeId") = P_(p, "committeeId")))
            Case "AgendaItem_Save"
                Return SaveAgendaItem(FirstObject(P_(p, "agendaItem"))).ToString()
            Case "AgendaItem_LoadById"
                Return ObjectAnswer(_Data.FindRecord("AgendaItem", "agendaItemId", P_(p, "agendaItemId")))
            Case "GartaNia_Fundamentals_Provider_AgendaAttachment_Save"
                Dim attachment As XElement = FirstObject(P_(p, "agendaAttachment"))
                Dim document As XElement = ReferencedRecord(TABLE_DOCUMENT.ToString(), Attr(attachment, "documentId"))
                If document IsNot Nothing Then attachment.SetAttributeValue("extension", Attr(document, "extension"))
                Return SaveRecord(attachment, "AgendaAttachment", "agendaAttachmentId").ToString()
            Case "GartaNia_Fundamentals_Provider_AgendaAttachment_LoadById"
                Return ObjectAnswer(_Data.FindRecord("AgendaAttachment", "agendaAttachmentId", P_(p, "agendaAttachmentId")))
            Case "GartaNia_Fundamentals_Provider_AgendaAttachment_LoadByAgendaItemId"
                Return ListAnswer(_Data.Records("AgendaAttachment").Where(Function(a) Attr(a, "agendaItemId") = P_(p, "agendaItemId")).OrderBy(Function(a) CInt(If(Attr(a, "sorting") = "", "0", Attr(a, "sorting")))))
            ' ---- the journal: the files and documents filed under a journal item ----
            Case "GetOrganizationHierachyByItemId"
                Return ListAnswer(_Data.Nodes.Where(Function(n) {"File", "Document"}.Contains(n.Name.LocalName) AndAlso
                    Attr(If(_Data.FindRecord(n.Name.LocalName, "id", Attr(n, "id")), New XElement("none")), "journalItemId") = P_(p, "itemId")).
                    Select(Function(n) HierarchyItem(n)).Where(Function(i) i IsNot Nothing))

            ' ---- digital post: the shipments a search query finds (who made them, their status, when they started) ----
            Case "LoadSearchQuery"
                Dim query As XElement = FirstObject(P_(p, "searchQuery"))
                Dim since As DateTime = If(query.Attribute("startedDateFrom") Is Nothing, DateTime.MinValue, DateTime.Parse(Attr(query, "startedDateFrom"), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal))
                Dim till As DateTime = If(query.Attribute("startedDateTo") Is Nothing, DateTime.MaxValue, DateTime.Parse(Attr(query, "startedDateTo"), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal))
                Return ListAnswer(_Data.Records("Shipment").Where(Function(s) (query.Attribute("userId") Is Nothing OrElse Attr(s, "cBy") = Attr(query, "userId")) AndAlso
                    (query.Attribute("shipmentStatusId") Is Nothing OrElse Attr(s, "s") = Attr(query, "shipmentStatusId")) AndAlso
                    DateTime.Parse(Attr(s, "c"), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal) >= since AndAlso
                    DateTime.Parse(Attr(s, "c"), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal) <= till))
            Case "LoadMessagesByShipmentId"
                Return ListAnswer(_Data.Records("Message").Where(Function(m) Attr(m, "shId") = P_(p, "shI")))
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
