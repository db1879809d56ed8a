' Stands in for the jobs of the GartaNia application server that the Workflow Studio's Studio tab sends
' beyond loading and saving a workflow (JobHandler.Workflow.vb): a name already in use, copying a
' workflow with its latest version, disabling (the studio's delete) and deleting one, the record types a
' workflow is related to (WorkflowRelatedObjectType records of the data file), copying those and the
' permissions to another workflow, and the permissions given on a workflow (AllowableUserPermission
' records of table 44, the workflows' table, in the model's element form); for its Event Manager tab, the
' links of workflows to the system events that start them (WorkflowSystemEvent records: the workflow, the
' event and the condition on the record's type) and the forms of a kind (MetaForm Form records by type);
' for its Monitor tab, the workflow instances (WorkflowInstanceNode records) its filter asks for, one
' instance in the WorkflowInstance form and what aborting it saves, the events waiting to be sent to
' instances (WorkflowSendEvent records, by the instance's GUID; an abort is queued as one), and the
' tracking database's connection that the SOAP web service gives (RunSoapOperation).
Partial Public Class JobHandler

    Private Const TABLE_WORKFLOW As String = "44"
    Private Const NODETYPE_WORKFLOW As String = "62"
    Private Const TABLE_ALL As String = "34"
    Private Const STATE_NOTSTARTED As String = "0"
    Private Const STATE_INITIAL As String = "104"
    Private Const STATE_ALL As String = "106"

    ''' <summary>
    ''' The Workflow Studio's jobs of RunJob's Select.
    ''' </summary>
    Private Function RunStudioJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            Case "Workflow_CheckName"
                ' True: another workflow (not deleted) has that name already.
                Return Workflows().Any(Function(w) CStr(w.Attribute("workflowId")) <> Argument(p, "workflowId") AndAlso
                                           String.Equals(CStr(w.Attribute("name")), Argument(p, "name"), StringComparison.OrdinalIgnoreCase)).ToString()
            Case "Workflow_Copy"
                Return ObjectAnswer(CopyWorkflow(Argument(p, "sourceWorkflowId"), Argument(p, "newName"), caller))
            Case "Workflow_Disable"
                Dim workflow As XElement = _Data.FindRecord("Workflow", "workflowId", Argument(p, "id"))
                If workflow Is Nothing Then Return False.ToString()
                workflow.SetAttributeValue("isDeleted", "1")
                _Data.Save()
                Return True.ToString()
            Case "Workflow_Delete"
                For Each version In VersionsOf(Argument(p, "id"))
                    Dim versionId As String = CStr(version.Attribute("workflowVersionId"))
                    _Data.Records("WorkflowVersionProperty").Where(Function(r) CStr(r.Attribute("workflowVersionId")) = versionId).Remove()
                    _Data.Records("WorkflowVersionMethod").Where(Function(r) CStr(r.Attribute("workflowVersionId")) = versionId).Remove()
                    version.Remove()
                Next
                DeleteRecord("Workflow", "workflowId", Argument(p, "id"))
                Return String.Empty
            Case "Workflow_LoadRelatedObjectTypeIds"
                Return String.Join(",", RelatedTypes(Argument(p, "workflowId"), Argument(p, "tableId")).Select(Function(r) CStr(r.Attribute("objectTypeId"))))
            Case "Workflow_SaveRelatedObjectTypeIds"
                RelatedTypes(Argument(p, "workflowId"), Argument(p, "tableId")).Remove()
                For Each id In Argument(p, "ids").Split({","c}, StringSplitOptions.RemoveEmptyEntries)
                    _Data.AddRecord(New XElement("WorkflowRelatedObjectType", New XAttribute("workflowId", Argument(p, "workflowId")), New XAttribute("tableId", Argument(p, "tableId")), New XAttribute("objectTypeId", id)))
                Next
                _Data.Save()
                Return String.Empty
            Case "WorkflowCopyPermissionAndTypes"
                CopyPermissionsAndTypes(Argument(p, "workflowId"), Argument(p, "targetWorkflowId"), IsYes(Argument(p, "copyPermissions")), IsYes(Argument(p, "copyTypes")))
                Return String.Empty
            Case "LoadPermissionByNodeIdAndType"
                If Argument(p, "nodeType") <> NODETYPE_WORKFLOW Then Return ListAnswer(Enumerable.Empty(Of XElement)())
                Return ListAnswer(WorkflowPermissions(Argument(p, "nodeId")))

            ' ---- the Event Manager tab ----
            Case "GetAllWorkflowSystemEvents"
                Return ListAnswer(_Data.Records("WorkflowSystemEvent"))
            Case "SaveWorkflowSystemEvent"
                Dim link As XElement = FirstObject(Argument(p, "workflowSystemEvent"))
                Dim stored As XElement = SystemEventLink(CStr(link.Attribute("workflowId")), CStr(link.Attribute("systemEventId")))
                If stored IsNot Nothing Then stored.Remove()
                _Data.AddRecord(link)
                Return String.Empty
            Case "DeleteWorkflowSystemEvent"
                Dim stored As XElement = SystemEventLink(Argument(p, "workflowId"), Argument(p, "systemEventId"))
                If stored IsNot Nothing Then
                    stored.Remove()
                    _Data.Save()
                End If
                Return String.Empty
            Case "MetaForm_FormLoadByType"
                Return ListAnswer(_Data.Records("Form").Where(Function(r) CStr(r.Attribute("type")) = Argument(p, "type")))

            ' ---- the Monitor tab ----
            Case "LoadAllWorkflowInstanceNodes"
                ' Each with the number of events waiting to be sent to it.
                Return ListAnswer(FilteredInstances(FirstObject(Argument(p, "filter"))).Select(Function(node)
                                                                                          Dim counted As New XElement(node)
                                                                                          counted.SetAttributeValue("eventCount", EventsToBeSent(node).Count())
                                                                                          Return counted
                                                                                      End Function))
            Case "GetWorkflowInstanceById"
                Return ObjectAnswer(InstanceOf(_Data.FindRecord("WorkflowInstanceNode", "workflowInstanceId", Argument(p, "id"))))
            Case "SaveWorkflowInstance"
                Return SaveInstance(FirstObject(Argument(p, "workflowInstance")))
            Case "GetWorkflowSendEventList"
                Return ListAnswer(_Data.Records("WorkflowSendEvent"))
            Case "GetSendEventsByInstanceId"
                Return ListAnswer(EventsToBeSent(_Data.FindRecord("WorkflowInstanceNode", "workflowInstanceId", Argument(p, "instanceid"))))
            Case "AddEventToWorkflowSendEventQueue"
                Dim queued As New XElement("WorkflowSendEvent", New XAttribute("workflowSendEventId", 0), New XAttribute("workflowInstance", Argument(p, "workflowInstance")),
                                           New XAttribute("eventNumber", Argument(p, "eventNumber")), New XAttribute("lastError", String.Empty),
                                           New XAttribute("approverId", Argument(p, "approverId")), New XAttribute("approverName", Argument(p, "approverName")))
                Return StoreRecord(queued, "workflowSendEventId").ToString()
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' The SOAP web service's operations that the studio calls (Program.WriteSoap): the tracking
    ''' database's connection (the data's TrackingDatabase record; none here, as SQL Server can't be had).
    ''' Nothing for an operation not served.
    ''' </summary>
    Public Function RunSoapOperation(ByVal operation As String) As String
        Select Case operation
            Case "GetPersistanceDBConnectionString"
                Dim tracking As XElement = _Data.Records("TrackingDatabase").FirstOrDefault()
                Return If(tracking Is Nothing, String.Empty, CStr(tracking.Attribute("connectionString")))
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' The instances the monitor's filter (WorkflowInstanceFilter2_8) asks for: of its record table
    ''' (All: any), its workflow (none chosen: any) and its state (All: any; Initial: not started).
    ''' </summary>
    Private Function FilteredInstances(ByVal filter As XElement) As IEnumerable(Of XElement)
        Dim tableId As String = CStr(filter.Attribute("tableId")), workflowId As Integer = CInt(filter.Attribute("workflowId"))
        Dim state As String = CStr(filter.Attribute("workflowInstanceState"))
        If state = STATE_INITIAL Then state = STATE_NOTSTARTED
        Return _Data.Records("WorkflowInstanceNode").Where(Function(r) (tableId = TABLE_ALL OrElse CStr(r.Attribute("tableId")) = tableId) AndAlso
                                                                (workflowId <= 0 OrElse CStr(r.Attribute("workflowId")) = workflowId.ToString()) AndAlso
                                                                (state = STATE_ALL OrElse CStr(r.Attribute("state")) = state)).ToList()
    End Function

    ''' <summary>
    ''' An instance in the model's WorkflowInstance form, made from its WorkflowInstanceNode record.
    ''' </summary>
    Private Function InstanceOf(ByVal node As XElement) As XElement
        If node Is Nothing Then Return Nothing
        Dim workflow As XElement = _Data.FindRecord("Workflow", "workflowId", CStr(node.Attribute("workflowId")))
        Dim version As XElement = VersionsOf(CStr(node.Attribute("workflowId"))).FirstOrDefault(Function(v) CStr(v.Attribute("version")) = CStr(node.Attribute("workflowVersion")))
        Return New XElement("WorkflowInstance",
                            New XAttribute("WorkflowInstanceId", CStr(node.Attribute("workflowInstanceId"))),
                            {"workflowId", "tableId", "recordId", "workflowName", "workflowVersion", "workflowInstance", "started", "completed", "state", "lastError"}.Select(Function(name) New XAttribute(name, CStr(node.Attribute(name)))),
                            {"Initiated", "InitiatedBy", "InitiatedBy_Name", "InitiatedBy_DisplayName"}.Select(Function(name) New XAttribute(Char.ToLowerInvariant(name(0)) & name.Substring(1), CStr(node.Attribute(name)))),
                            New XAttribute("workflowVersionId", If(version Is Nothing, "0", CStr(version.Attribute("workflowVersionId")))),
                            New XAttribute("deleted", If(CStr(node.Attribute("deleted")), "0")),
                            New XAttribute("isNewWorkflow", If(workflow Is Nothing, "0", CStr(workflow.Attribute("isNewWorkflow")))))
    End Function

    ''' <summary>
    ''' What the monitor changes on an instance (its state, error, completion, deletion) kept on its
    ''' WorkflowInstanceNode record; the answer is its id.
    ''' </summary>
    Private Function SaveInstance(ByVal instance As XElement) As String
        Dim id As String = CStr(instance.Attribute("WorkflowInstanceId"))
        Dim node As XElement = _Data.FindRecord("WorkflowInstanceNode", "workflowInstanceId", id)
        If node Is Nothing Then Throw New ArgumentException(String.Format("WorkflowInstance {0} does not exist.", id), "workflowInstance")
        For Each name In {"state", "lastError", "completed", "deleted"}
            node.SetAttributeValue(name, CStr(instance.Attribute(name)))
        Next
        _Data.Save()
        Return id
    End Function

    ''' <summary>A flag as the request writes it (1 or True).</summary>
    Private Shared Function IsYes(ByVal value As String) As Boolean
        Return value = "1" OrElse String.Equals(value, "true", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>The events waiting to be sent to the instance (none for no instance).</summary>
    Private Function EventsToBeSent(ByVal node As XElement) As IEnumerable(Of XElement)
        If node Is Nothing Then Return Enumerable.Empty(Of XElement)()
        Return _Data.Records("WorkflowSendEvent").Where(Function(r) CStr(r.Attribute("workflowInstance")) = CStr(node.Attribute("workflowInstance"))).ToList()
    End Function

    Private Function SystemEventLink(ByVal workflowId As String, ByVal systemEventId As String) As XElement
        Return _Data.Records("WorkflowSystemEvent").FirstOrDefault(Function(r) CStr(r.Attribute("workflowId")) = workflowId AndAlso CStr(r.Attribute("systemEventId")) = systemEventId)
    End Function

    Private Function RelatedTypes(ByVal workflowId As String, ByVal tableId As String) As IEnumerable(Of XElement)
        Return _Data.Records("WorkflowRelatedObjectType").Where(Function(r) CStr(r.Attribute("workflowId")) = workflowId AndAlso CStr(r.Attribute("tableId")) = tableId).ToList()
    End Function

    Private Function WorkflowPermissions(ByVal workflowId As String) As IEnumerable(Of XElement)
        Return _Data.Records("AllowableUserPermission").Where(Function(r) CStr(r.Attribute("tableId")) = TABLE_WORKFLOW AndAlso CStr(r.Attribute("recordId")) = workflowId).ToList()
    End Function

    ''' <summary>
    ''' A new workflow of that name with the source's settings, unpublished, and the source's latest
    ''' version (its properties and methods) as its version 1, the class name in the xoml made its own.
    ''' </summary>
    Private Function CopyWorkflow(ByVal sourceId As String, ByVal newName As String, ByVal caller As CallContext) As XElement
        Dim source As XElement = _Data.FindRecord("Workflow", "workflowId", sourceId)
        If source Is Nothing Then Throw New ArgumentException(String.Format("Workflow {0} does not exist.", sourceId), "sourceWorkflowId")
        Dim copy As New XElement(source)
        copy.SetAttributeValue("workflowId", 0)
        copy.SetAttributeValue("guid", Nothing)
        copy.SetAttributeValue("name", newName)
        copy.SetAttributeValue("published", DateTime.MinValue.ToString("u"))
        copy.SetAttributeValue("publishedVersion", 0)
        Dim id As String = SaveWorkflow(copy, caller).ToString()
        Dim latest As XElement = VersionsOf(sourceId).FirstOrDefault()
        If latest IsNot Nothing Then
            Dim version As New XElement(latest)
            Dim xoml As String = Text.Encoding.UTF8.GetString(Convert.FromBase64String(CStr(latest.Attribute("xomlFile"))))
            xoml = Text.RegularExpressions.Regex.Replace(xoml, Text.RegularExpressions.Regex.Escape(CStr(source.Attribute("guid"))) & "_build\d+", CStr(copy.Attribute("guid")) & "_build1")
            version.SetAttributeValue("workflowVersionId", 0)
            version.SetAttributeValue("workflowId", id)
            version.SetAttributeValue("version", 1)
            version.SetAttributeValue("published", 0)
            version.SetAttributeValue("publishedFileName", String.Empty)
            version.SetAttributeValue("xomlFile", Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(xoml)))
            Dim versionId As String = StoreRecord(version, "workflowVersionId").ToString()
            For Each partName In {"WorkflowVersionProperty", "WorkflowVersionMethod"}
                For Each part In _Data.Records(partName).Where(Function(r) CStr(r.Attribute("workflowVersionId")) = CStr(latest.Attribute("workflowVersionId"))).ToList()
                    Dim partCopy As New XElement(part)
                    partCopy.SetAttributeValue(Char.ToLowerInvariant(partName(0)) & partName.Substring(1) & "Id", 0)
                    partCopy.SetAttributeValue("workflowVersionId", versionId)
                    StoreRecord(partCopy, Char.ToLowerInvariant(partName(0)) & partName.Substring(1) & "Id")
                Next
            Next
        End If
        Return copy
    End Function

    Private Sub CopyPermissionsAndTypes(ByVal sourceId As String, ByVal targetId As String, ByVal copyPermissions As Boolean, ByVal copyTypes As Boolean)
        If copyTypes Then
            For Each related In _Data.Records("WorkflowRelatedObjectType").Where(Function(r) CStr(r.Attribute("workflowId")) = sourceId).ToList()
                Dim relatedCopy As New XElement(related)
                relatedCopy.SetAttributeValue("workflowId", targetId)
                _Data.AddRecord(relatedCopy)
            Next
        End If
        If copyPermissions Then
            For Each permission In WorkflowPermissions(sourceId)
                Dim permissionCopy As New XElement(permission)
                permissionCopy.SetAttributeValue("permissionId", 0)
                permissionCopy.SetAttributeValue("recordId", targetId)
                StoreRecord(permissionCopy, "permissionId")
            Next
        End If
    End Sub

End Class
