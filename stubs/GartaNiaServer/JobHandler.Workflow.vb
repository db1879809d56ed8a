' Stands in for the workflow jobs of the GartaNia application server and the workflow tables of its
' database: the workflow definitions, their versions and the versions' properties and methods, kept
' as Workflow, WorkflowVersion, WorkflowVersionProperty and WorkflowVersionMethod records of the data
' file, in the element form 009's model writes (ToXml) and reads (FromXml). What the Workflow Studio
' saves is what it loads next.
Partial Public Class JobHandler

    ''' <summary>
    ''' The workflow jobs of RunJob's Select.
    ''' </summary>
    Private Function RunWorkflowJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            ' ---- the definitions (deleted ones are not listed) ----
            Case "Workflow_LoadAll"
                Return ListAnswer(Workflows())
            Case "Workflow_LoadByTableId"
                Return ListAnswer(Workflows().Where(Function(w) CStr(w.Attribute("tableId")) = Argument(p, "tableId")))
            Case "Workflow_LoadById"
                Return ObjectAnswer(_Data.FindRecord("Workflow", "workflowId", Argument(p, "id")))
            Case "Workflow_Save"
                Return SaveWorkflow(FirstObject(Argument(p, "workflow")), caller).ToString()

            ' ---- versions, newest (highest version number) first ----
            Case "GetWorkflowVersionsByWorkflowId"
                Return ListAnswer(VersionsOf(Argument(p, "workflowId")))
            Case "GetLatestWorkflowVersionByIdWorkflowId"
                Return ObjectAnswer(VersionsOf(Argument(p, "workflowId")).FirstOrDefault())
            Case "GetLatestWorkflowPublishVersionByIdWorkflowId"
                Return ObjectAnswer(VersionsOf(Argument(p, "workflowId")).FirstOrDefault(Function(v) IsTrue(v, "published")))
            Case "GetWorkflowVersionById"
                Return ObjectAnswer(_Data.FindRecord("WorkflowVersion", "workflowVersionId", Argument(p, "id")))
            Case "SaveWorkflowVersion"
                Return SaveWorkflowVersion(FirstObject(Argument(p, "workflowVersion")), caller).ToString()

            ' ---- the properties and methods of a version ----
            Case "WorkflowVersionProperty_LoadByWrokflowVersion"
                Return ListAnswer(_Data.Records("WorkflowVersionProperty").Where(Function(r) CStr(r.Attribute("workflowVersionId")) = Argument(p, "workflowVersionId")))
            Case "WorkflowVersionProperty_Save"
                Return SaveVersionPart(FirstObject(Argument(p, "workflowVersionProperty")), "workflowVersionPropertyId").ToString()
            Case "WorkflowVersionProperty_Delete"
                DeleteRecord("WorkflowVersionProperty", "workflowVersionPropertyId", Argument(p, "id"))
                Return String.Empty
            Case "GetWorkflowVersionMethodListByWorkflowVersionId"
                Return ListAnswer(_Data.Records("WorkflowVersionMethod").Where(Function(r) CStr(r.Attribute("workflowVersionId")) = Argument(p, "workflowVersionId")))
            Case "SaveWorkflowVersionMethod"
                Return SaveVersionPart(FirstObject(Argument(p, "workflowVersionMethod")), "workflowVersionMethodId").ToString()
            Case "DeleteWorkflowVersionMethod"
                DeleteRecord("WorkflowVersionMethod", "workflowVersionMethodId", Argument(p, "id"))
                Return String.Empty
        End Select
        Return Nothing
    End Function

    Private Function Workflows() As IEnumerable(Of XElement)
        Return _Data.Records("Workflow").Where(Function(w) Not IsTrue(w, "isDeleted"))
    End Function

    Private Function VersionsOf(ByVal workflowId As String) As IEnumerable(Of XElement)
        Return _Data.Records("WorkflowVersion").Where(Function(v) CStr(v.Attribute("workflowId")) = workflowId).
                     OrderByDescending(Function(v) CInt(If(CStr(v.Attribute("version")), "0"))).ToList()
    End Function

    Private Shared Function IsTrue(ByVal record As XElement, ByVal attributeName As String) As Boolean
        Dim value As String = CStr(record.Attribute(attributeName))
        Return value = "1" OrElse String.Equals(value, "true", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' The signed-in user's id, when the call carries one; else 0.
    ''' </summary>
    Private Function CallerUserId(ByVal caller As CallContext) As String
        Dim user As XElement = If(String.IsNullOrEmpty(caller.UserName), Nothing, _Data.FindUser("account", caller.UserName))
        Return If(user Is Nothing, "0", CStr(user.Attribute("userId")))
    End Function

    ''' <summary>
    ''' A new record (id 0) gets the next id and, for a workflow, a GUID and its creation stamp; a
    ''' record with an id replaces the stored one, which must exist. The id is the answer.
    ''' </summary>
    Private Function StoreRecord(ByVal record As XElement, ByVal idAttribute As String) As Integer
        Dim elementName As String = record.Name.LocalName
        Dim id As Integer = CInt(If(CStr(record.Attribute(idAttribute)), "0"))
        If id <= 0 Then
            id = _Data.Records(elementName).Select(Function(r) CInt(If(CStr(r.Attribute(idAttribute)), "0"))).DefaultIfEmpty(0).Max() + 1
            record.SetAttributeValue(idAttribute, id)
            _Data.AddRecord(record)
        Else
            Dim existing As XElement = _Data.FindRecord(elementName, idAttribute, id.ToString())
            If existing Is Nothing Then Throw New ArgumentException(String.Format("{0} {1} does not exist.", elementName, id), idAttribute)
            existing.ReplaceWith(record)
            _Data.Save()
        End If
        Return id
    End Function

    Private Function SaveWorkflow(ByVal workflow As XElement, ByVal caller As CallContext) As Integer
        Dim now As String = DateTime.UtcNow.ToString("u")
        If CInt(If(CStr(workflow.Attribute("workflowId")), "0")) <= 0 Then
            If String.IsNullOrEmpty(CStr(workflow.Attribute("guid"))) Then workflow.SetAttributeValue("guid", Guid.NewGuid().ToString())
            workflow.SetAttributeValue("created", now)
            workflow.SetAttributeValue("createdBy", CallerUserId(caller))
        End If
        workflow.SetAttributeValue("lastEdited", now)
        workflow.SetAttributeValue("lastEditedBy", CallerUserId(caller))
        Return StoreRecord(workflow, "workflowId")
    End Function

    ''' <summary>
    ''' A version belongs to a stored workflow. Saving a published version marks its workflow
    ''' published with that version number.
    ''' </summary>
    Private Function SaveWorkflowVersion(ByVal version As XElement, ByVal caller As CallContext) As Integer
        Dim workflowId As String = If(CStr(version.Attribute("workflowId")), "0")
        Dim workflow As XElement = _Data.FindRecord("Workflow", "workflowId", workflowId)
        If workflow Is Nothing Then Throw New ArgumentException(String.Format("Workflow {0} does not exist.", workflowId), "workflowVersion")
        Dim id As Integer = StoreRecord(version, "workflowVersionId")
        If IsTrue(version, "published") Then
            workflow.SetAttributeValue("published", DateTime.UtcNow.ToString("u"))
            workflow.SetAttributeValue("publishedBy", CallerUserId(caller))
            workflow.SetAttributeValue("publishedVersion", CStr(version.Attribute("version")))
            _Data.Save()
        End If
        Return id
    End Function

    ''' <summary>
    ''' A property or method belongs to a stored version.
    ''' </summary>
    Private Function SaveVersionPart(ByVal part As XElement, ByVal idAttribute As String) As Integer
        Dim versionId As String = If(CStr(part.Attribute("workflowVersionId")), "0")
        If _Data.FindRecord("WorkflowVersion", "workflowVersionId", versionId) Is Nothing Then Throw New ArgumentException(String.Format("WorkflowVersion {0} does not exist.", versionId), idAttribute)
        Return StoreRecord(part, idAttribute)
    End Function

    Private Sub DeleteRecord(ByVal elementName As String, ByVal idAttribute As String, ByVal id As String)
        Dim existing As XElement = _Data.FindRecord(elementName, idAttribute, id)
        If existing Is Nothing Then Return
        existing.Remove()
        _Data.Save()
    End Sub

End Class
