' Loads, saves and deletes workflow versions through web service jobs. Lookups by version id, by
' published file name, or for a workflow's latest or latest published version each return one
' version parsed from the reply's XmlElement. LoadByWorkflowId instead returns every version as a
' list parsed from the reply text. Every load turns a null reply into Nothing, and Save converts
' the reply string to the Integer it returns.
Namespace Model.Providers.Webservice
Public Class WorkflowVersion
    Inherits Model.Providers.WorkflowVersion

    ''' <summary>
    ''' Only a web service provider is accepted, which keeps the implicit narrowing in
    ''' WebServiceProvider from failing.
    ''' </summary>
    Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider() As GartaNia.Fundamentals.Model.Providers.WebService.Provider
        Get
            Return Provider
        End Get
    End Property

    Public Overrides Function LoadByWorkflowId(ByVal workflowId As Integer) As GartaNiaObjectList(Of Model.Workflow.WorkflowVersion)
        Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
        request.Parameters.Add("workflowId", workflowId)

        Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Fundamentals.Enums.Job.GetWorkflowVersionsByWorkflowId, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If
        ' Lists come from the raw reply text with the provider's WorkflowVersion member handed in,
        ' not from an XmlElement.
        Return GartaNiaObjectList(Of Model.Workflow.WorkflowVersion).FromXmlString(Provider.WorkflowVersion, response.ToString)
    End Function

    Public Overrides Function LoadLatestVersion(ByVal workflowId As Integer) As Model.Workflow.WorkflowVersion
        Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
        request.Parameters.Add("workflowId", workflowId)

        ' The latest and latest-published lookups send the same workflowId and differ only in the
        ' Job value.
        Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Fundamentals.Enums.Job.GetLatestWorkflowVersionByIdWorkflowId, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If
        Return Model.Workflow.WorkflowVersion.FromXml(Provider, response.ToXmlElement)
    End Function

    Public Overrides Function LoadLatestPublishedVersion(ByVal workflowId As Integer) As Model.Workflow.WorkflowVersion
        Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
        request.Parameters.Add("workflowId", workflowId)

        ' Which version counts as the latest published one is decided by the server; this side
        ' only picks the job.
        Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Fundamentals.Enums.Job.GetLatestWorkflowPublishVersionByIdWorkflowId, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If
        Return Model.Workflow.WorkflowVersion.FromXml(Provider, response.ToXmlElement)
    End Function

    Public Overrides Sub Delete(ByVal workflowVersionId As Integer)
        Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
        ' The id is sent under the generic key "id", the same key LoadById uses.
        request.Parameters.Add("id", workflowVersionId)

        ' The reply is discarded, so the caller gets no confirmation back.
        WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.DeleteWorkflowVersion, request)
    End Sub

    Public Overrides Function LoadById(ByVal workflowVersionId As Integer) As Model.Workflow.WorkflowVersion
        Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
        request.Parameters.Add("id", workflowVersionId)

        Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.GetWorkflowVersionById, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Return Model.Workflow.WorkflowVersion.FromXml(Provider, response.ToXmlElement)

    End Function

    Public Overrides Function Save(ByVal workflowVersion As Model.Workflow.WorkflowVersion) As Integer
        Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
        ' The whole version is sent as XML text produced by ToXmlString.
        request.Parameters.Add("workflowVersion", workflowVersion.ToXmlString)

        Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.SaveWorkflowVersion, request)
        If response.ServerReturnedNull Then
            ' Nothing in a function returning Integer gives 0, so a null reply returns 0.
            Return Nothing
        End If

        ' The reply text converts implicitly to Integer; a reply of "15" returns 15, and
        ' non-numeric text throws InvalidCastException.
        Return response.ToString

    End Function

    Public Overrides Function LoadByPublishedFileName(ByVal publishedFileName As String) As Model.Workflow.WorkflowVersion
        Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
        ' The file name is sent exactly as given, so any matching of case or path happens on the
        ' server.
        request.Parameters.Add("publishedFileName", publishedFileName)

        Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.GetWorkflowVersionByPublishedFileName, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Return Model.Workflow.WorkflowVersion.FromXml(Provider, response.ToXmlElement)
    End Function

End Class
End Namespace
