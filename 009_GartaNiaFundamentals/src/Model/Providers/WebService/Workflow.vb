' Performs workflow operations by forwarding each call to a remote service instead of running them
' locally. Each operation builds a fresh Provider.Request, adds named parameters, and passes it
' with a Job value to WebServiceProvider.Execute, which returns a reply object. Most readers first
' test ServerReturnedNull and return Nothing, then turn the reply into a Boolean or Integer by
' conversion, a single workflow via FromXml on ToXmlElement, or a GartaNiaObjectList via
' FromXmlString on the reply text. The only state the methods share is the provider given to the
' constructor, so calls need no particular order.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.WebService

Namespace Model.Providers.Webservice
    Public Class Workflow
        Inherits Model.Providers.Workflow


        ''' <summary>
        ''' Hands the provider to the base class, which exposes it as Provider; WebServiceProvider
        ''' casts that same object back.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the inherited Provider to the Provider type in scope here so Execute and Request
        ''' can be used; CType throws InvalidCastException when the object held is of another type.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

        Public Overrides Sub Delete(workflowId As Integer)

            Dim request = New Provider.Request()
            request.Parameters.Add("id", workflowId)
            ' The reply from Execute is discarded, so nothing the service returns reaches the
            ' caller.
            WebServiceProvider.Execute(Job.WorkflowDelete, request)

        End Sub

        Public Overrides Function Disable(workflowId As Integer) As Boolean

            Dim request = New Provider.Request()
            request.Parameters.Add("id", workflowId)
            Dim response = WebServiceProvider.Execute(Job.WorkflowDisable, request)
            ' Return Nothing in a Boolean function yields False, so a null reply from the server
            ' looks the same to the caller as a False reply.
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            ' CType parses the reply text: "True" or "False" in any letter case, or a number where
            ' 0 is False and any other value True; other text throws InvalidCastException.
            Return CType(response.ToString(), Boolean)

        End Function

        Public Overrides Function LoadAll(loadExtendedData As Boolean) As GartaNiaObjectList(Of Model.Workflow.Workflow)

            Dim request = New Provider.Request()
            ' loadExtendedData is only passed through as a parameter; nothing here acts on it.
            request.Parameters.Add("loadExtendedData", loadExtendedData)
            Dim response = WebServiceProvider.Execute(Job.WorkflowLoadAll, request)
            If response.ServerReturnedNull Then
                ' A null reply returns Nothing rather than an empty list, so callers must test for
                ' Nothing before iterating.
                Return Nothing
            End If

            Dim result = New GartaNiaObjectList(Of Model.Workflow.Workflow)()
            ' The whole reply text is parsed as XML into the list, with Provider.Workflow passed
            ' to FromXmlString alongside it.
            Return GartaNiaObjectList(Of Model.Workflow.Workflow).FromXmlString(Provider.Workflow, response.ToString())

        End Function

        Public Overrides Function LoadById(workflowId As Integer, loadExtendedData As Boolean) As Model.Workflow.Workflow

            Dim request = New Provider.Request()
            request.Parameters.Add("id", workflowId)
            request.Parameters.Add("loadExtendedData", loadExtendedData)
            Dim response = WebServiceProvider.Execute(Job.WorkflowLoadById, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            ' Single-object readers parse the reply with ToXmlElement and Workflow.FromXml, while
            ' list readers hand the raw reply text to FromXmlString.
            Return Model.Workflow.Workflow.FromXml(Provider, response.ToXmlElement())

        End Function

        Public Overrides Function LoadCheckedByRecordIdTableId(recordId As Integer, tableId As TableId) As GartaNiaObjectList(Of Model.Workflow.Workflow)

            Dim request = New Provider.Request()
            ' The record is named by the pair recordId and tableId, sent as two separate
            ' parameters.
            request.Parameters.Add("recordId", recordId)
            request.Parameters.Add("tableId", tableId)
            Dim response = WebServiceProvider.Execute(Job.WorkflowLoadCheckedByRecordIdTableId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim result = New GartaNiaObjectList(Of Model.Workflow.Workflow)()
            Return GartaNiaObjectList(Of Model.Workflow.Workflow).FromXmlString(Provider.Workflow, response.ToString())

        End Function

        ''' <summary>
        ''' The service answers with one comma-separated string, e.g. "4,9,15" becomes {4, 9, 15}.
        ''' Empty entries are dropped, so an empty reply gives an empty array and "4,,9" gives {4,
        ''' 9}. A non-numeric entry makes System.Convert.ToInt32 throw FormatException.
        ''' </summary>
        Public Overrides Function LoadRelatedObjectTypeIds(workflowId As Integer, tableId As TableId) As Integer()

            Dim request = New Provider.Request()
            request.Parameters.Add("workflowId", workflowId)
            request.Parameters.Add("tableId", tableId)
            ' Unlike most readers here, there is no ServerReturnedNull test; the reply is turned
            ' straight into text and split on commas.
            Dim temp = WebServiceProvider.Execute(Job.WorkflowLoadRelatedObjectTypeIds, request).ToString().Split(",".ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
            Return temp.Select(Function(s) System.Convert.ToInt32(s)).ToArray()

        End Function

        Public Overrides Function LoadByTableIdListIDs(idList As String, tableId As TableId) As GartaNiaObjectList(Of Model.Workflow.Workflow)

            Dim request = New Provider.Request()
            ' idList is sent exactly as the caller built it; nothing here splits or checks its
            ' format.
            request.Parameters.Add("idList", idList)
            request.Parameters.Add("tableId", tableId)
            Dim response = WebServiceProvider.Execute(Job.WorkflowLoadByTableIdListIDs, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim result = New GartaNiaObjectList(Of Model.Workflow.Workflow)()
            Return GartaNiaObjectList(Of Model.Workflow.Workflow).FromXmlString(Provider.Workflow, response.ToString())

        End Function

        Public Overrides Sub SaveRelatedObjectTypeIds(workflowId As Integer, tableId As TableId, ids As Integer())

            Dim request = New Provider.Request()
            request.Parameters.Add("workflowId", workflowId)
            request.Parameters.Add("tableId", tableId)
            ' The join mirrors the split in LoadRelatedObjectTypeIds: {4, 9, 15} becomes "4,9,15"
            ' and an empty array becomes an empty string; a Nothing array makes Select throw
            ' ArgumentNullException.
            request.Parameters.Add("ids", String.Join(",", ids.Select(Function(id) id.ToString()).ToArray()))
            WebServiceProvider.Execute(Job.WorkflowSaveRelatedObjectTypeIds, request)

        End Sub

        Public Overrides Function Save(workflow As Model.Workflow.Workflow) As Integer

            Dim request = New Provider.Request()
            ' The whole workflow travels as one XML string parameter.
            request.Parameters.Add("workflow", workflow.ToXmlString())
            Dim response = WebServiceProvider.Execute(Job.WorkflowSave, request)
            If response.ServerReturnedNull Then
                ' Nothing in an Integer function is 0, so a null reply returns 0 to the caller.
                Return Nothing
            End If

            ' CType converts the reply text to Integer, so "12" gives 12, while non-numeric text
            ' throws InvalidCastException.
            Return CType(response.ToString(), Integer)

        End Function

        Public Overrides Function Copy(sourceWorkflowId As Integer, newName As String) As Model.Workflow.Workflow

            Dim request = New Provider.Request()
            request.Parameters.Add("sourceWorkflowId", sourceWorkflowId)
            request.Parameters.Add("newName", newName)
            Dim response = WebServiceProvider.Execute(Job.WorkflowCopy, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            ' The reply is parsed as a single workflow, exactly as in LoadById.
            Return Model.Workflow.Workflow.FromXml(Provider, response.ToXmlElement())

        End Function

        Public Overrides Function Start(workflowId As Integer, recordId As Integer, tableId As TableId, customData As String, partList As GartaNiaObjectList(Of Model.Part.Part), userId As Integer) As Integer
            Dim request = New Provider.Request()
            request.Parameters.Add("workflowId", workflowId)
            request.Parameters.Add("tableId", tableId)
            request.Parameters.Add("recordId", recordId)
            request.Parameters.Add("customData", customData)
            ' A missing part list is sent as an empty string, so the partList parameter is present
            ' in every Start request.
            If partList IsNot Nothing Then
                request.Parameters.Add("partList", partList.ToXmlString())
            Else
                request.Parameters.Add("partList", "")
            End If
            request.Parameters.Add("userId", userId)
            ' There is no ServerReturnedNull test here; CInt converts the reply text, so "7" gives
            ' 7 and non-numeric text throws InvalidCastException.
            Return CInt(WebServiceProvider.Execute(Job.WorkflowStart, request).ToString())

        End Function

        Public Overrides Function LoadByTableId(tableId As TableId, loadExtendedData As Boolean) As GartaNiaObjectList(Of Model.Workflow.Workflow)

            Dim request = New Provider.Request()
            request.Parameters.Add("tableId", tableId)
            request.Parameters.Add("loadExtendedData", loadExtendedData)
            Dim response = WebServiceProvider.Execute(Job.WorkflowLoadByTableId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim result = New GartaNiaObjectList(Of Model.Workflow.Workflow)()
            Return GartaNiaObjectList(Of Model.Workflow.Workflow).FromXmlString(Provider.Workflow, response.ToString())

        End Function

        Public Overrides Function CheckName(workflowId As Integer, name As String) As Boolean

            Dim request = New Provider.Request()
            request.Parameters.Add("workflowId", workflowId)
            request.Parameters.Add("name", name)
            Dim response = WebServiceProvider.Execute(Job.WorkflowCheckName, request)
            If response.ServerReturnedNull Then
                ' As in Disable, a null reply becomes False.
                Return Nothing
            End If

            Return CType(response.ToString(), Boolean)

        End Function

        Public Overrides Function LoadByLoadType(loadType As Model.Workflow.Workflow.LoadType, tableId As TableId) As GartaNiaObjectList(Of Model.Workflow.Workflow)

            Dim request = New Provider.Request()
            ' CInt sends the enum's underlying integer, while tableId is added as the enum value
            ' itself.
            request.Parameters.Add("loadType", CInt(loadType))
            request.Parameters.Add("tableId", tableId)
            Dim response = WebServiceProvider.Execute(Job.WorkflowLoadByLoadType, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim result = New GartaNiaObjectList(Of Model.Workflow.Workflow)()
            Return GartaNiaObjectList(Of Model.Workflow.Workflow).FromXmlString(Provider.Workflow, response.ToString())

        End Function

        Public Overrides Function LoadByExternalPublishSiteId(externalPublishSiteId As Integer, workflowExternalSiteRelationType As Model.Workflow.WorkflowExternalSiteRelationType, relationExists As Boolean, ignorePermissions As Boolean) As GartaNiaObjectList(Of Model.Workflow.Workflow)

            Dim request = New Provider.Request()
            request.Parameters.Add("externalPublishSiteId", externalPublishSiteId)
            ' The relation type goes as its integer value; relationExists and ignorePermissions go
            ' as Booleans.
            request.Parameters.Add("workflowExternalSiteRelationType", CInt(workflowExternalSiteRelationType))
            request.Parameters.Add("relationExists", relationExists)
            request.Parameters.Add("ignorePermissions", ignorePermissions)
            Dim response = WebServiceProvider.Execute(Job.WorkflowLoadByExternalPublishSiteId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim result = New GartaNiaObjectList(Of Model.Workflow.Workflow)()
            Return GartaNiaObjectList(Of Model.Workflow.Workflow).FromXmlString(Provider.Workflow, response.ToString())

        End Function

        Public Overrides Function LoadForExternalPublish() As GartaNiaObjectList(Of Model.Workflow.Workflow)

            Dim request = New Provider.Request()
            ' No parameters are added, but an empty Request is still passed to Execute.
            Dim response = WebServiceProvider.Execute(Job.WorkflowLoadForExternalPublish, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim result = New GartaNiaObjectList(Of Model.Workflow.Workflow)()
            Return GartaNiaObjectList(Of Model.Workflow.Workflow).FromXmlString(Provider.Workflow, response.ToString())

        End Function

        Public Overrides Sub CopyPermissionAndTypes(workflowId As Integer, targetWorkflowId As Integer, copyPermissions As Boolean, copyTypes As Boolean, userId As Integer)

            Dim request = New Provider.Request()
            request.Parameters.Add("workflowId", workflowId)
            request.Parameters.Add("targetWorkflowId", targetWorkflowId)
            request.Parameters.Add("copyPermissions", copyPermissions)
            request.Parameters.Add("copyTypes", copyTypes)
            request.Parameters.Add("userId", userId)
            ' Both flags and userId are only passed through; the reply is ignored, so the caller
            ' gets no result back.
            WebServiceProvider.Execute(Job.WorkflowCopyPermissionAndTypes, request)

        End Sub

    End Class
End Namespace
