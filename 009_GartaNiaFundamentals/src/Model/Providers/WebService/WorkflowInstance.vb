' Serves workflow instance reads and writes by sending jobs to a remote web service. Each method
' builds a fresh Request and adds named parameters. It then calls Execute on the web service
' provider with a Job value and converts the Response. Single instances come back through
' ToXmlElement and FromXml, and lists through FromXmlString on the reply text. Integer and Date
' results come from implicit conversion of the reply string. A ServerReturnedNull reply
' short-circuits to Nothing, or to General.MIN_DATE for dates, so callers must check for these
' before using a result.
Namespace Model.Providers.Webservice
''' <summary>
''' Provides Workflow instances via the Webservice Provider
''' </summary>
Public Class WorkflowInstance
    Inherits Model.Providers.WorkflowInstance

    ''' <summary>
    ''' Accepting only the web service provider type is what lets WebServiceProvider narrow the
    ''' inherited Provider back to that type without failing.
    ''' </summary>
    Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider() As WebService.Provider
        Get
            ' The inherited Provider is narrowed implicitly to WebService.Provider here; this
            ' holds because the constructor accepts nothing else.
            Return Provider
        End Get
    End Property
#Region "Workflow Instance"

    Public Overrides Function LoadById(ByVal workflowInstanceId As Integer) As Model.Workflow.WorkflowInstance
        Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
        request.Parameters.Add("id", workflowInstanceId)

        Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.GetWorkflowInstanceById, request)
        ' A null reply reaches the caller as Nothing, so the result must be checked before FromXml
        ' output is used.
        If response.ServerReturnedNull Then
            Return Nothing
        End If
        Return Model.Workflow.WorkflowInstance.FromXml(Provider, response.ToXmlElement)
    End Function

    Public Overrides Function Save(ByVal workflowInstance As Model.Workflow.WorkflowInstance) As Integer
        Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
        ' The whole instance is serialised to XML text and sent as one parameter, so the server
        ' receives it in the form ToXmlString writes.
        request.Parameters.Add("workflowInstance", workflowInstance.ToXmlString)

        Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.SaveWorkflowInstance, request)
        If response.ServerReturnedNull Then
            ' Nothing in a function returning Integer yields 0, so a null reply comes back as 0.
            Return Nothing
        End If
        ' The reply text converts implicitly to Integer; a reply of "12" returns 12, and
        ' non-numeric text throws InvalidCastException.
        Return response.ToString
    End Function

    Public Overrides Function LoadByGUID(ByVal workflowInstance As String) As Model.Workflow.WorkflowInstance
        Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
        ' The GUID string travels under the same "workflowInstance" key that Save uses for its XML
        ' payload; the Job value tells the server which meaning applies.
        request.Parameters.Add("workflowInstance", workflowInstance)

        Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.GetWorkflowInstanceByGUID, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If
        Return Model.Workflow.WorkflowInstance.FromXml(Provider, response.ToXmlElement)
    End Function

    Public Overrides Function LoadNotStarted() As GartaNiaObjectList(Of Model.Workflow.WorkflowInstance)
        Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request

        Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.LoadNotStartedWorkflowInstance, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If
        Dim result As New GartaNiaObjectList(Of Model.Workflow.WorkflowInstance)
        ' Lists are parsed from the raw reply text rather than an XmlElement, with the provider's
        ' WorkflowInstance member handed in alongside it.
        Return GartaNiaObjectList(Of Model.Workflow.WorkflowInstance).FromXmlString(Provider.WorkflowInstance, response.ToString)
    End Function

    Public Overrides Function LoadRunningNew() As GartaNiaObjectList(Of Model.Workflow.WorkflowInstance)
        Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request

        Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.LoadRunningNewWorkflowInstance, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If
        Dim result As New GartaNiaObjectList(Of Model.Workflow.WorkflowInstance)
        Return GartaNiaObjectList(Of Model.Workflow.WorkflowInstance).FromXmlString(Provider.WorkflowInstance, response.ToString)

    End Function

    Public Overrides Function SaveStartedInformation(ByVal workflowInstance As Model.Workflow.WorkflowInstance) As Date
        Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
        request.Parameters.Add("workflowInstance", workflowInstance.ToXmlString)

        Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.SaveWorkflowStartedInformation, request)
        If response.ServerReturnedNull Then
            ' A null reply yields General.MIN_DATE instead of Nothing, giving callers a fixed Date
            ' value to compare against.
            Return GartaNia.Fundamentals.General.MIN_DATE
        End If
        ' The reply string becomes a Date through implicit conversion, which follows the current
        ' culture's date formats and throws if the text is not a date.
        Return response.ToString
    End Function

    Public Overrides Function SaveCompletedInformation(ByVal workflowInstance As Model.Workflow.WorkflowInstance, ByVal isTerminated As Boolean) As Date
        Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
        request.Parameters.Add("workflowInstance", workflowInstance.ToXmlString)
        ' isTerminated is sent as its own parameter, so one job records both normal completion and
        ' termination.
        request.Parameters.Add("isTerminated", isTerminated)

        Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.SaveWorkflowCompletedInformation, request)
        If response.ServerReturnedNull Then
            Return GartaNia.Fundamentals.General.MIN_DATE
        End If
        Return response.ToString
    End Function
#End Region
End Class
End Namespace
