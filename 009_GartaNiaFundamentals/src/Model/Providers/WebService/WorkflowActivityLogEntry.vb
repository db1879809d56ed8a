' Reads, saves, deletes and checks workflow activity log entries through the web service. Each
' operation packs its arguments as named parameters on a new Provider.Request and calls
' WebServiceProvider.Execute with a matching Job; every operation except Delete then converts the
' reply. Lists are parsed from the reply text with FromXmlString and single entries from
' ToXmlElement with FromXml. A null reply gives Nothing, which becomes False in Exists and 0 in
' Save.
Namespace Model.Providers.Webservice
    Public Class WorkflowActivityLogEntry
        Inherits Model.Providers.WorkflowActivityLogEntry


        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider As Provider
            Get
                ' CType throws InvalidCastException if the inherited Provider is of another type.
                Return CType(Provider, Provider)
            End Get
        End Property

        Public Overrides Sub Delete(workflowActivityLogEntryId As Integer)

            Dim request = New Provider.Request()
            request.Parameters.Add("id", workflowActivityLogEntryId)
            ' The reply is ignored, so the caller learns nothing from the service.
            WebServiceProvider.Execute(Enums.Job.WorkflowActivityLogEntryDelete, request)

        End Sub

        Public Overrides Function LoadById(workflowActivityLogEntryId As Integer) As Model.Workflow.WorkflowActivityLogEntry

            Dim request = New Provider.Request()
            request.Parameters.Add("id", workflowActivityLogEntryId)
            Dim response = WebServiceProvider.Execute(Enums.Job.WorkflowActivityLogEntryLoadById, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return Model.Workflow.WorkflowActivityLogEntry.FromXml(Provider, response.ToXmlElement())

        End Function

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Workflow.WorkflowActivityLogEntry)

            Dim request = New Provider.Request()
            ' No filter is sent, so the service decides the full set; a null reply returns
            ' Nothing, not an empty list.
            Dim response = WebServiceProvider.Execute(Enums.Job.WorkflowActivityLogEntryLoadAll, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return GartaNiaObjectList(Of Model.Workflow.WorkflowActivityLogEntry).FromXmlString(Provider.WorkflowActivityLogEntry, response.ToString())

        End Function

        Public Overrides Function LoadByDocumentVersion(documentVersionId As Integer) As GartaNiaObjectList(Of Model.Workflow.WorkflowActivityLogEntry)

            Dim request = New Provider.Request()
            ' Filters by the single document version id given.
            request.Parameters.Add("documentVersionId", documentVersionId)
            Dim response = WebServiceProvider.Execute(Enums.Job.WorkflowActivityLogEntryLoadByDocumentVersion, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return GartaNiaObjectList(Of Model.Workflow.WorkflowActivityLogEntry).FromXmlString(Provider.WorkflowActivityLogEntry, response.ToString())

        End Function

        Public Overrides Function LoadByTrackedItem(itemId As Integer, itemTableId As Enums.TableId) As GartaNiaObjectList(Of Model.Workflow.WorkflowActivityLogEntry)

            Dim request = New Provider.Request()
            ' A tracked item is named by the pair itemId and itemTableId, the same pair that
            ' Exists takes.
            request.Parameters.Add("itemId", itemId)
            request.Parameters.Add("itemTableId", itemTableId)
            Dim response = WebServiceProvider.Execute(Enums.Job.WorkflowActivityLogEntryLoadByTrackedItem, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return GartaNiaObjectList(Of Model.Workflow.WorkflowActivityLogEntry).FromXmlString(Provider.WorkflowActivityLogEntry, response.ToString())

        End Function

        Public Overrides Function Save(workflowActivityLogEntry As Model.Workflow.WorkflowActivityLogEntry) As Integer

            Dim request = New Provider.Request()
            request.Parameters.Add("workflowActivityLogEntry", workflowActivityLogEntry.ToXmlString())
            Dim response = WebServiceProvider.Execute(Enums.Job.WorkflowActivityLogEntrySave, request)
            If response.ServerReturnedNull Then
                ' A null reply returns 0, because Nothing converts to the Integer default.
                Return Nothing
            End If

            Return CType(response.ToString(), Integer)

        End Function

        Public Overrides Function Exists(itemId As Integer, itemTableId As Enums.TableId) As Boolean

            Dim request = New Provider.Request()
            request.Parameters.Add("itemId", itemId)
            request.Parameters.Add("itemTableId", itemTableId)
            Dim response = WebServiceProvider.Execute(Enums.Job.WorkflowActivityLogEntryExists, request)
            If response.ServerReturnedNull Then
                ' Nothing in a Boolean function is False, so a null reply reads the same as an
                ' entry not existing.
                Return Nothing
            End If

            ' CType accepts "True"/"False" in any letter case or numeric text, where 0 is False;
            ' other text throws InvalidCastException.
            Return CType(response.ToString(), Boolean)

        End Function

    End Class
End Namespace
