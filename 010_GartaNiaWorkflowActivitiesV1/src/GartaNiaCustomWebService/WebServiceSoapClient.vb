' WCF client proxy for the GartaNia custom web service's SOAP contract, built on ClientBase so
' every call goes through its Channel. Each of the four message-based operations has an
' Advanced-browsable method that forwards a request message unchanged. Each also has a convenience
' overload that packs loose arguments into the request, calls the message method through the
' interface and unpacks the result. For the two authenticated operations, that overload also
' copies the SOAP header from the response back into the caller's ByRef variable. The remaining
' operations take and return plain values directly.
Option Strict On
Option Explicit On


Namespace GartaNiaCustomWebService
    
    ''' <summary>
    ''' Implements WebServiceSoap itself, so the convenience overloads can reach the message methods
    ''' through a cast to the interface.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class WebServiceSoapClient
        Inherits System.ServiceModel.ClientBase(Of GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.WebServiceSoap)
        Implements GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.WebServiceSoap
        
        ''' <summary>
        ''' Uses this contract's endpoint from the application configuration file; ClientBase throws
        ''' if none matches or if more than one matches.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects the named endpoint element from configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Uses the named endpoint configuration, with this address string replacing the configured
        ''' address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the previous constructor, but the address comes as an EndpointAddress object.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the client entirely in code from a binding and an address, without reading
        ''' configuration.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Sends the request message as it is; the convenience overload below wraps this call.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ExecuteBatchWithAuthentication(ByVal request As GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.ExecuteBatchWithAuthenticationRequest) As GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.ExecuteBatchWithAuthenticationResponse Implements GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.WebServiceSoap.ExecuteBatchWithAuthentication
            Return MyBase.Channel.ExecuteBatchWithAuthentication(request)
        End Function
        
        ''' <summary>
        ''' Packs the header, Jobs and Params into a request and sends it through the message
        ''' method. It then replaces the caller's header with the one in the response before
        ''' returning the string result.
        ''' </summary>
        Public Function ExecuteBatchWithAuthentication(ByRef GartaNiaSoapHeader As GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.GartaNiaSoapHeader, ByVal Jobs As String, ByVal Params As String) As String
            Dim inValue As GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.ExecuteBatchWithAuthenticationRequest = New GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.ExecuteBatchWithAuthenticationRequest()
            inValue.GartaNiaSoapHeader = GartaNiaSoapHeader
            inValue.Jobs = Jobs
            inValue.Params = Params
            ' The cast calls the interface implementation, which is the message overload above,
            ' because the two overloads differ in signature.
            Dim retVal As GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.ExecuteBatchWithAuthenticationResponse = CType(Me,GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.WebServiceSoap).ExecuteBatchWithAuthentication(inValue)
            ' Because the header is ByRef, the caller's variable is overwritten, even with Nothing
            ' if the response carries no header.
            GartaNiaSoapHeader = retVal.GartaNiaSoapHeader
            Return retVal.ExecuteBatchWithAuthenticationResult
        End Function
        
        ''' <summary>
        ''' Message-level form of ExecuteWithAuthentication; it differs from the batch call by
        ''' taking an Integer JobType instead of a Jobs string.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ExecuteWithAuthentication(ByVal request As GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.ExecuteWithAuthenticationRequest) As GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.ExecuteWithAuthenticationResponse Implements GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.WebServiceSoap.ExecuteWithAuthentication
            Return MyBase.Channel.ExecuteWithAuthentication(request)
        End Function
        
        ''' <summary>
        ''' Same pack, call and header copy-back sequence as the batch overload, with JobType in
        ''' place of Jobs.
        ''' </summary>
        Public Function ExecuteWithAuthentication(ByRef GartaNiaSoapHeader As GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.GartaNiaSoapHeader, ByVal JobType As Integer, ByVal Params As String) As String
            Dim inValue As GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.ExecuteWithAuthenticationRequest = New GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.ExecuteWithAuthenticationRequest()
            inValue.GartaNiaSoapHeader = GartaNiaSoapHeader
            inValue.JobType = JobType
            inValue.Params = Params
            Dim retVal As GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.ExecuteWithAuthenticationResponse = CType(Me,GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.WebServiceSoap).ExecuteWithAuthentication(inValue)
            GartaNiaSoapHeader = retVal.GartaNiaSoapHeader
            Return retVal.ExecuteWithAuthenticationResult
        End Function
        
        ''' <summary>
        ''' Plain pass-through: this operation has no message wrapper, so the client forwards
        ''' straight to the Channel.
        ''' </summary>
        Public Function ClientLocation() As String Implements GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.WebServiceSoap.ClientLocation
            Return MyBase.Channel.ClientLocation
        End Function
        
        Public Function GetPersistanceDBConnectionString() As String Implements GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.WebServiceSoap.GetPersistanceDBConnectionString
            Return MyBase.Channel.GetPersistanceDBConnectionString
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ExecuteAtomicActivity(ByVal request As GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.ExecuteAtomicActivityRequest) As GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.ExecuteAtomicActivityResponse Implements GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.WebServiceSoap.ExecuteAtomicActivity
            Return MyBase.Channel.ExecuteAtomicActivity(request)
        End Function
        
        ''' <summary>
        ''' Wraps the instance id, optional event number and serialized data in a request; unlike
        ''' the authenticated calls, there is no header to copy back, only the result string.
        ''' </summary>
        Public Function ExecuteAtomicActivity(ByVal workflowInstanceId As String, ByVal eventNumber As System.Nullable(Of Integer), ByVal serializedActivityData As String) As String
            Dim inValue As GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.ExecuteAtomicActivityRequest = New GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.ExecuteAtomicActivityRequest()
            inValue.workflowInstanceId = workflowInstanceId
            ' Nullable, so Nothing can be sent when there is no event number.
            inValue.eventNumber = eventNumber
            inValue.serializedActivityData = serializedActivityData
            Dim retVal As GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.ExecuteAtomicActivityResponse = CType(Me,GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.WebServiceSoap).ExecuteAtomicActivity(inValue)
            Return retVal.ExecuteAtomicActivityResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function StoreActivityLog(ByVal request As GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.StoreActivityLogRequest) As GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.StoreActivityLogResponse Implements GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.WebServiceSoap.StoreActivityLog
            Return MyBase.Channel.StoreActivityLog(request)
        End Function
        
        ''' <summary>
        ''' Same request shape and sequence as ExecuteAtomicActivity, sent to the StoreActivityLog
        ''' operation instead.
        ''' </summary>
        Public Function StoreActivityLog(ByVal workflowInstanceId As String, ByVal eventNumber As System.Nullable(Of Integer), ByVal serializedActivityData As String) As String
            Dim inValue As GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.StoreActivityLogRequest = New GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.StoreActivityLogRequest()
            inValue.workflowInstanceId = workflowInstanceId
            inValue.eventNumber = eventNumber
            inValue.serializedActivityData = serializedActivityData
            Dim retVal As GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.StoreActivityLogResponse = CType(Me,GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.WebServiceSoap).StoreActivityLog(inValue)
            Return retVal.StoreActivityLogResult
        End Function
        
        ''' <summary>
        ''' Forwards the four arguments directly to the Channel and returns its string unchanged.
        ''' </summary>
        Public Function ReloadGartaNiaData(ByVal workflowInstanceId As String, ByVal workflowVersionId As Integer, ByVal recordId As Integer, ByVal tableId As Integer) As String Implements GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.WebServiceSoap.ReloadGartaNiaData
            Return MyBase.Channel.ReloadGartaNiaData(workflowInstanceId, workflowVersionId, recordId, tableId)
        End Function
        
        Public Function GetWorkflowVersionWrapper(ByVal assemblyName As String) As String Implements GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.WebServiceSoap.GetWorkflowVersionWrapper
            Return MyBase.Channel.GetWorkflowVersionWrapper(assemblyName)
        End Function
        
        ''' <summary>
        ''' Returns the service's Boolean unchanged; the client adds no checks.
        ''' </summary>
        Public Function MarkInstanceAsCompleted(ByVal workflowInstanceGuid As String) As Boolean Implements GartaNia.Workflow.ActivitiesV1.GartaNiaCustomWebService.WebServiceSoap.MarkInstanceAsCompleted
            Return MyBase.Channel.MarkInstanceAsCompleted(workflowInstanceGuid)
        End Function
    End Class
End Namespace
