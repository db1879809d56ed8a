' Gives workflow code typed access to two SOAP contracts through WCF ClientBase proxies,
' WebServiceSoapClient and ServiceSoapClient, each of which turns a method call into a service
' request through its Channel property and hands back the reply. Every operation comes in a
' blocking form and a Task-returning form, and most simply forward their arguments to the channel
' unchanged. ExecuteAtomicActivity and StoreActivityLog also have flattened overloads: these fill
' a request message object, dispatch it through the contract interface on the same client, and
' unwrap the single result string from the response message. The message classes fix the XML
' wrapper names, namespaces and member order that the service must agree with. A client's channel
' is created on first use, and every later call made through that instance shares it.
Option Strict On
Option Explicit On


Namespace GartaNiaCustomWebServer
    
    ''' <summary>
    ''' Client for the WebServiceSoap contract. Each instance owns one channel. After a
    ''' communication error the channel is faulted and this client cannot be reused: abort it and
    ''' create a new one.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class WebServiceSoapClient
        Inherits System.ServiceModel.ClientBase(Of GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap)
        Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap
        
        ''' <summary>
        ''' Uses the single endpoint configured for this contract. It fails when the configuration
        ''' holds none or more than one; in that case use an overload that takes the endpoint name.
        ''' </summary>
        Public Sub New()
            ' MyBase.New reads the endpoint from the application configuration while the client is
            ' being built, so a missing or ambiguous entry surfaces as an exception from this
            ' constructor, before any service call is attempted.
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The name selects one configuration entry, and that entry must be declared for this
        ''' contract; otherwise construction throws.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' The address string replaces the address of the named configuration entry, while binding
        ''' and behaviors still come from that entry.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            ' The string is turned into an EndpointAddress, so it must be an absolute URI; a
            ' malformed string throws while the client is built, not on the first call.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' An EndpointAddress object can also carry identity and address headers, which the string
        ''' overload cannot supply; binding and behaviors still come from the named entry.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Ignores configuration entirely, so the caller supplies both the binding and the address.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' Because no configuration is read, timeouts and message size limits come only from
            ' the binding object passed in.
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Synchronous call. It blocks until the reply arrives or the binding's send timeout
        ''' elapses, and communication failures come back as exceptions rather than as a return
        ''' value.
        ''' </summary>
        Public Function ExecuteWithAuthenticationSt(ByVal GartaNiaSoapHeader As String, ByVal JobType As Integer, ByVal Params As String) As String Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.ExecuteWithAuthenticationSt
            ' Channel is created on first access, and the channel opens itself on the first call,
            ' so callers need no explicit Open; each later call on this instance reuses the same
            ' channel.
            Return MyBase.Channel.ExecuteWithAuthenticationSt(GartaNiaSoapHeader, JobType, Params)
        End Function
        
        ''' <summary>
        ''' The reply, or the failure of the call, is observed through the returned Task.
        ''' </summary>
        Public Function ExecuteWithAuthenticationStAsync(ByVal GartaNiaSoapHeader As String, ByVal JobType As Integer, ByVal Params As String) As System.Threading.Tasks.Task(Of String) Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.ExecuteWithAuthenticationStAsync
            ' Calls started here share this instance's single channel with any other outstanding
            ' call, so if one of them faults the channel, later calls on the same client fail as
            ' well.
            Return MyBase.Channel.ExecuteWithAuthenticationStAsync(GartaNiaSoapHeader, JobType, Params)
        End Function
        
        ''' <summary>
        ''' Jobs is one string, so the caller decides how several jobs are packed into it. This
        ''' client passes it on unchanged.
        ''' </summary>
        Public Function ExecuteBatchWithAuthenticationSt(ByVal GartaNiaSoapHeader As String, ByVal Jobs As String, ByVal Params As String) As String Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.ExecuteBatchWithAuthenticationSt
            ' The header string and Params are also forwarded untouched; the reply is one string
            ' whose layout is set entirely by the service.
            Return MyBase.Channel.ExecuteBatchWithAuthenticationSt(GartaNiaSoapHeader, Jobs, Params)
        End Function
        
        ''' <summary>
        ''' Task form of the batch call; the same single Jobs string is sent, and the reply string
        ''' becomes the Task's result.
        ''' </summary>
        Public Function ExecuteBatchWithAuthenticationStAsync(ByVal GartaNiaSoapHeader As String, ByVal Jobs As String, ByVal Params As String) As System.Threading.Tasks.Task(Of String) Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.ExecuteBatchWithAuthenticationStAsync
            Return MyBase.Channel.ExecuteBatchWithAuthenticationStAsync(GartaNiaSoapHeader, Jobs, Params)
        End Function
        
        ''' <summary>
        ''' Takes no arguments, so the reply depends only on the service and on which endpoint this
        ''' client was built against.
        ''' </summary>
        Public Function ClientLocation() As String Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.ClientLocation
            ' Every call is a fresh round trip: the client keeps no field, so nothing from an
            ' earlier reply is reused.
            Return MyBase.Channel.ClientLocation
        End Function
        
        ''' <summary>
        ''' Awaiting the Task gives the same string the blocking form returns, or rethrows the
        ''' call's failure.
        ''' </summary>
        Public Function ClientLocationAsync() As System.Threading.Tasks.Task(Of String) Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.ClientLocationAsync
            Return MyBase.Channel.ClientLocationAsync
        End Function
        
        ''' <summary>
        ''' The connection string comes back as plain text; the client neither parses nor checks it,
        ''' so whatever the service sends, Nothing included, reaches the caller as is.
        ''' </summary>
        Public Function GetPersistanceDBConnectionString() As String Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.GetPersistanceDBConnectionString
            Return MyBase.Channel.GetPersistanceDBConnectionString
        End Function
        
        ''' <summary>
        ''' Like the blocking form, nothing is cached, so each await is another request to the
        ''' service.
        ''' </summary>
        Public Function GetPersistanceDBConnectionStringAsync() As System.Threading.Tasks.Task(Of String) Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.GetPersistanceDBConnectionStringAsync
            Return MyBase.Channel.GetPersistanceDBConnectionStringAsync
        End Function
        
        ''' <summary>
        ''' Takes the request object whole. EditorBrowsable Advanced hides this overload from
        ''' IntelliSense, so callers normally see the flattened overload below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ExecuteAtomicActivity(ByVal request As GartaNia.Workflow.Common.GartaNiaCustomWebServer.ExecuteAtomicActivityRequest) As GartaNia.Workflow.Common.GartaNiaCustomWebServer.ExecuteAtomicActivityResponse Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.ExecuteAtomicActivity
            ' The caller's request object is sent as it stands; no field is filled in, defaulted
            ' or checked on this path, and the full response object is returned.
            Return MyBase.Channel.ExecuteAtomicActivity(request)
        End Function
        
        ''' <summary>
        ''' Packs the three arguments into a request, sends it through the request overload so both
        ''' overloads produce the same message, and unwraps the single result string. eventNumber
        ''' may be Nothing.
        ''' </summary>
        Public Function ExecuteAtomicActivity(ByVal workflowInstanceId As String, ByVal eventNumber As System.Nullable(Of Integer), ByVal serializedActivityData As String) As String
            ' A new request object is built on each call, so no state carries over from one call
            ' to the next.
            Dim inValue As GartaNia.Workflow.Common.GartaNiaCustomWebServer.ExecuteAtomicActivityRequest = New GartaNia.Workflow.Common.GartaNiaCustomWebServer.ExecuteAtomicActivityRequest()
            inValue.workflowInstanceId = workflowInstanceId
            ' The Nullable(Of Integer) is copied as is: a value with HasValue False stays that
            ' way, and no default number is substituted.
            inValue.eventNumber = eventNumber
            inValue.serializedActivityData = serializedActivityData
            ' The cast calls through the contract interface, which dispatches to the request
            ' overload and its Channel call.
            Dim retVal As GartaNia.Workflow.Common.GartaNiaCustomWebServer.ExecuteAtomicActivityResponse = CType(Me,GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap).ExecuteAtomicActivity(inValue)
            ' Only the result string reaches the caller; the response object is dropped after this
            ' line.
            Return retVal.ExecuteAtomicActivityResult
        End Function
        
        ''' <summary>
        ''' On this path the Task's result is the whole response message, and nothing is unwrapped.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ExecuteAtomicActivityAsync(ByVal request As GartaNia.Workflow.Common.GartaNiaCustomWebServer.ExecuteAtomicActivityRequest) As System.Threading.Tasks.Task(Of GartaNia.Workflow.Common.GartaNiaCustomWebServer.ExecuteAtomicActivityResponse) Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.ExecuteAtomicActivityAsync
            ' The Task comes straight from the channel, so its completion, result and failure are
            ' the channel's own.
            Return MyBase.Channel.ExecuteAtomicActivityAsync(request)
        End Function
        
        ''' <summary>
        ''' Unlike the synchronous overload, this returns the response object, so the caller reads
        ''' ExecuteAtomicActivityResult after awaiting.
        ''' </summary>
        Public Function ExecuteAtomicActivityAsync(ByVal workflowInstanceId As String, ByVal eventNumber As System.Nullable(Of Integer), ByVal serializedActivityData As String) As System.Threading.Tasks.Task(Of GartaNia.Workflow.Common.GartaNiaCustomWebServer.ExecuteAtomicActivityResponse)
            ' Builds the request exactly as the synchronous overload does, so both overloads send
            ' identical messages for the same arguments.
            Dim inValue As GartaNia.Workflow.Common.GartaNiaCustomWebServer.ExecuteAtomicActivityRequest = New GartaNia.Workflow.Common.GartaNiaCustomWebServer.ExecuteAtomicActivityRequest()
            inValue.workflowInstanceId = workflowInstanceId
            inValue.eventNumber = eventNumber
            inValue.serializedActivityData = serializedActivityData
            ' The Task is returned without being awaited, so this method returns as soon as the
            ' call has started and never unwraps the result itself.
            Return CType(Me,GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap).ExecuteAtomicActivityAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Like the ExecuteAtomicActivity request overload, this sends the object untouched and
        ''' returns the full response message.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function StoreActivityLog(ByVal request As GartaNia.Workflow.Common.GartaNiaCustomWebServer.StoreActivityLogRequest) As GartaNia.Workflow.Common.GartaNiaCustomWebServer.StoreActivityLogResponse Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.StoreActivityLog
            Return MyBase.Channel.StoreActivityLog(request)
        End Function
        
        ''' <summary>
        ''' Takes the same arguments as ExecuteAtomicActivity but sends a different operation.
        ''' Calling the wrong one delivers the activity data to the other operation.
        ''' </summary>
        Public Function StoreActivityLog(ByVal workflowInstanceId As String, ByVal eventNumber As System.Nullable(Of Integer), ByVal serializedActivityData As String) As String
            ' Which operation is sent depends on the interface method called below, not on the
            ' field values, which match those of ExecuteAtomicActivity field for field.
            Dim inValue As GartaNia.Workflow.Common.GartaNiaCustomWebServer.StoreActivityLogRequest = New GartaNia.Workflow.Common.GartaNiaCustomWebServer.StoreActivityLogRequest()
            inValue.workflowInstanceId = workflowInstanceId
            inValue.eventNumber = eventNumber
            inValue.serializedActivityData = serializedActivityData
            Dim retVal As GartaNia.Workflow.Common.GartaNiaCustomWebServer.StoreActivityLogResponse = CType(Me,GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap).StoreActivityLog(inValue)
            ' Only the StoreActivityLogResult string of the response is handed back.
            Return retVal.StoreActivityLogResult
        End Function
        
        ''' <summary>
        ''' The Task's result is the full StoreActivityLogResponse; reading its result field is left
        ''' to the caller.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function StoreActivityLogAsync(ByVal request As GartaNia.Workflow.Common.GartaNiaCustomWebServer.StoreActivityLogRequest) As System.Threading.Tasks.Task(Of GartaNia.Workflow.Common.GartaNiaCustomWebServer.StoreActivityLogResponse) Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.StoreActivityLogAsync
            Return MyBase.Channel.StoreActivityLogAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns the response object; read StoreActivityLogResult from it after awaiting.
        ''' </summary>
        Public Function StoreActivityLogAsync(ByVal workflowInstanceId As String, ByVal eventNumber As System.Nullable(Of Integer), ByVal serializedActivityData As String) As System.Threading.Tasks.Task(Of GartaNia.Workflow.Common.GartaNiaCustomWebServer.StoreActivityLogResponse)
            ' Fills the request the same way as the synchronous StoreActivityLog overload, so both
            ' forms send the same message.
            Dim inValue As GartaNia.Workflow.Common.GartaNiaCustomWebServer.StoreActivityLogRequest = New GartaNia.Workflow.Common.GartaNiaCustomWebServer.StoreActivityLogRequest()
            inValue.workflowInstanceId = workflowInstanceId
            inValue.eventNumber = eventNumber
            inValue.serializedActivityData = serializedActivityData
            ' Returned without awaiting, so completion and failure both arrive through this Task.
            Return CType(Me,GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap).StoreActivityLogAsync(inValue)
        End Function
        
        ''' <summary>
        ''' The reply is one string covering the instances the service reports; the client does not
        ''' split or parse it.
        ''' </summary>
        Public Function GetRunningInstances() As String Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.GetRunningInstances
            Return MyBase.Channel.GetRunningInstances
        End Function
        
        ''' <summary>
        ''' Awaiting the Task yields the same single string as the blocking form.
        ''' </summary>
        Public Function GetRunningInstancesAsync() As System.Threading.Tasks.Task(Of String) Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.GetRunningInstancesAsync
            Return MyBase.Channel.GetRunningInstancesAsync
        End Function
        
        ''' <summary>
        ''' A Sub, so no reply value reaches the caller; errors raised while sending still come back
        ''' as exceptions from the channel.
        ''' </summary>
        Public Sub SaveTrackingInfo(ByVal trackingInfoString As String) Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.SaveTrackingInfo
            MyBase.Channel.SaveTrackingInfo(trackingInfoString)
        End Sub
        
        ''' <summary>
        ''' A plain Task, not Task(Of T): it signals completion or failure only and carries no
        ''' result value.
        ''' </summary>
        Public Function SaveTrackingInfoAsync(ByVal trackingInfoString As String) As System.Threading.Tasks.Task Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.SaveTrackingInfoAsync
            Return MyBase.Channel.SaveTrackingInfoAsync(trackingInfoString)
        End Function
        
        ''' <summary>
        ''' The order is instance id, workflow version, record, table. The last three are all
        ''' Integer, so swapping two of them still compiles.
        ''' </summary>
        Public Function ReloadGartaNiaData(ByVal workflowInstanceId As String, ByVal workflowVersionId As Integer, ByVal recordId As Integer, ByVal tableId As Integer) As String Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.ReloadGartaNiaData
            ' No range check is made here, so zero or negative ids are sent to the service exactly
            ' as given.
            Return MyBase.Channel.ReloadGartaNiaData(workflowInstanceId, workflowVersionId, recordId, tableId)
        End Function
        
        ''' <summary>
        ''' Same parameter order as the synchronous form, so the same silent swap of the three
        ''' Integer arguments can happen here too.
        ''' </summary>
        Public Function ReloadGartaNiaDataAsync(ByVal workflowInstanceId As String, ByVal workflowVersionId As Integer, ByVal recordId As Integer, ByVal tableId As Integer) As System.Threading.Tasks.Task(Of String) Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.ReloadGartaNiaDataAsync
            Return MyBase.Channel.ReloadGartaNiaDataAsync(workflowInstanceId, workflowVersionId, recordId, tableId)
        End Function
        
        ''' <summary>
        ''' The assembly name is passed as text and the reply string comes back from the service
        ''' unchanged.
        ''' </summary>
        Public Function GetWorkflowVersionWrapper(ByVal assemblyName As String) As String Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.GetWorkflowVersionWrapper
            Return MyBase.Channel.GetWorkflowVersionWrapper(assemblyName)
        End Function
        
        ''' <summary>
        ''' Task form; the result string is available only after the Task completes.
        ''' </summary>
        Public Function GetWorkflowVersionWrapperAsync(ByVal assemblyName As String) As System.Threading.Tasks.Task(Of String) Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.GetWorkflowVersionWrapperAsync
            Return MyBase.Channel.GetWorkflowVersionWrapperAsync(assemblyName)
        End Function
        
        ''' <summary>
        ''' The Boolean is the service's answer. A transport failure throws instead of returning
        ''' False.
        ''' </summary>
        Public Function MarkInstanceAsCompleted(ByVal workflowInstanceGuid As String) As Boolean Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.MarkInstanceAsCompleted
            Return MyBase.Channel.MarkInstanceAsCompleted(workflowInstanceGuid)
        End Function
        
        ''' <summary>
        ''' The Task completes with the service's Boolean; a transport failure faults the Task
        ''' rather than producing False.
        ''' </summary>
        Public Function MarkInstanceAsCompletedAsync(ByVal workflowInstanceGuid As String) As System.Threading.Tasks.Task(Of Boolean) Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.MarkInstanceAsCompletedAsync
            Return MyBase.Channel.MarkInstanceAsCompletedAsync(workflowInstanceGuid)
        End Function
        
        ''' <summary>
        ''' Same shape as MarkInstanceAsCompleted: the id is sent as an unparsed string, so whether
        ''' it is a well-formed value is judged by the service, not here.
        ''' </summary>
        Public Function MarkInstanceAsTerminated(ByVal workflowInstanceGuid As String) As Boolean Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.MarkInstanceAsTerminated
            Return MyBase.Channel.MarkInstanceAsTerminated(workflowInstanceGuid)
        End Function
        
        ''' <summary>
        ''' Await the Task to get the Boolean, or the exception if the call failed.
        ''' </summary>
        Public Function MarkInstanceAsTerminatedAsync(ByVal workflowInstanceGuid As String) As System.Threading.Tasks.Task(Of Boolean) Implements GartaNia.Workflow.Common.GartaNiaCustomWebServer.WebServiceSoap.MarkInstanceAsTerminatedAsync
            Return MyBase.Channel.MarkInstanceAsTerminatedAsync(workflowInstanceGuid)
        End Function
    End Class
End Namespace

Namespace GartaNiaWebService
    
    ''' <summary>
    ''' Request message for ExecuteAtomicActivity. IsWrapped places the body members inside one
    ''' wrapper element named after the operation, in the service namespace. Changing WrapperName or
    ''' WrapperNamespace changes the XML the service has to match.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="ExecuteAtomicActivity", WrapperNamespace:="http://www.gartania.example/GartaNia/Service", IsWrapped:=true)>  _
    Public Class ExecuteAtomicActivityRequest
        
        ''' <summary>
        ''' Order fixes each element's position inside the wrapper: instance id first, event number
        ''' second, activity data third.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.gartania.example/GartaNia/Service", Order:=0)>  _
        Public workflowInstanceId As String
        
        ''' <summary>
        ''' IsNullable:=True sends Nothing as an element marked nil instead of leaving the element
        ''' out.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.gartania.example/GartaNia/Service", Order:=1),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public eventNumber As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' Third element in the wrapper, sent as one string, so any structure inside it is built by
        ''' the caller and is not checked on the way out.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.gartania.example/GartaNia/Service", Order:=2)>  _
        Public serializedActivityData As String
        
        ''' <summary>
        ''' The flattened client overloads use this constructor and then assign the three fields one
        ''' by one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets all three fields at once; the parameterless constructor leaves them Nothing.
        ''' </summary>
        Public Sub New(ByVal workflowInstanceId As String, ByVal eventNumber As System.Nullable(Of Integer), ByVal serializedActivityData As String)
            ' The three parameters share the field names, so Me. is what makes each assignment
            ' target the field and not the parameter.
            MyBase.New
            Me.workflowInstanceId = workflowInstanceId
            Me.eventNumber = eventNumber
            Me.serializedActivityData = serializedActivityData
        End Sub
    End Class
    
    ''' <summary>
    ''' Response wrapper. Its single member carries the service's string reply and is what the
    ''' flattened ExecuteAtomicActivity overload returns.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="ExecuteAtomicActivityResponse", WrapperNamespace:="http://www.gartania.example/GartaNia/Service", IsWrapped:=true)>  _
    Public Class ExecuteAtomicActivityResponse
        
        ''' <summary>
        ''' The only body member, at Order 0, so the response wrapper holds exactly this one
        ''' element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.gartania.example/GartaNia/Service", Order:=0)>  _
        Public ExecuteAtomicActivityResult As String
        
        ''' <summary>
        ''' Creates a response whose result field is Nothing until it is set.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets the single result field directly; the class holds no other state.
        ''' </summary>
        Public Sub New(ByVal ExecuteAtomicActivityResult As String)
            MyBase.New
            Me.ExecuteAtomicActivityResult = ExecuteAtomicActivityResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Same three members and order as ExecuteAtomicActivityRequest, but under the StoreActivityLog
    ''' wrapper. The matching field names do not make the two messages interchangeable.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="StoreActivityLog", WrapperNamespace:="http://www.gartania.example/GartaNia/Service", IsWrapped:=true)>  _
    Public Class StoreActivityLogRequest
        
        ''' <summary>
        ''' Same namespace and Order as the matching field in ExecuteAtomicActivityRequest, so only
        ''' the wrapper name tells the two messages apart on the wire.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.gartania.example/GartaNia/Service", Order:=0)>  _
        Public workflowInstanceId As String
        
        ''' <summary>
        ''' Marked nullable like its counterpart in ExecuteAtomicActivityRequest, so both classes
        ''' write a Nothing event number the same way.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.gartania.example/GartaNia/Service", Order:=1),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public eventNumber As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' Last element in the wrapper; changing its Order moves the element and so changes the
        ''' layout the service has to match.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.gartania.example/GartaNia/Service", Order:=2)>  _
        Public serializedActivityData As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Copies the three values without checking them, so Nothing values are stored as given.
        ''' </summary>
        Public Sub New(ByVal workflowInstanceId As String, ByVal eventNumber As System.Nullable(Of Integer), ByVal serializedActivityData As String)
            MyBase.New
            Me.workflowInstanceId = workflowInstanceId
            Me.eventNumber = eventNumber
            Me.serializedActivityData = serializedActivityData
        End Sub
    End Class
    
    ''' <summary>
    ''' Response wrapper whose single member is what the flattened StoreActivityLog overload
    ''' returns.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="StoreActivityLogResponse", WrapperNamespace:="http://www.gartania.example/GartaNia/Service", IsWrapped:=true)>  _
    Public Class StoreActivityLogResponse
        
        ''' <summary>
        ''' The single body member of the StoreActivityLog response wrapper, and the string the
        ''' flattened overload returns.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://www.gartania.example/GartaNia/Service", Order:=0)>  _
        Public StoreActivityLogResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets the result field directly; this is the class's only state.
        ''' </summary>
        Public Sub New(ByVal StoreActivityLogResult As String)
            MyBase.New
            Me.StoreActivityLogResult = StoreActivityLogResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Client for the ServiceSoap contract. It offers the same operations as WebServiceSoapClient,
    ''' except that execution goes through ExecuteSt and ExecuteBatchSt and it adds IsAvailableSt.
    ''' The fault and constructor rules described for WebServiceSoapClient apply here as well.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ServiceSoapClient
        Inherits System.ServiceModel.ClientBase(Of GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap)
        Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap
        
        ''' <summary>
        ''' Needs exactly one configured endpoint for the ServiceSoap contract; an entry declared
        ''' for WebServiceSoap does not count, because endpoints are matched by contract.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            ' The named entry must be declared for ServiceSoap, or construction throws.
            MyBase.New(endpointConfigurationName)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            ' A malformed address string throws while the client is being built.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' Binding and address come only from the arguments, so no configuration file is
            ' consulted.
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' The Integer comes from the service. An endpoint that cannot be reached throws rather
        ''' than returning a value.
        ''' </summary>
        Public Function IsAvailableSt() As Integer Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.IsAvailableSt
            ' The meaning of the returned number is defined by the service; this client passes it
            ' through unchanged.
            Return MyBase.Channel.IsAvailableSt
        End Function
        
        Public Function IsAvailableStAsync() As System.Threading.Tasks.Task(Of Integer) Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.IsAvailableStAsync
            ' Task form; a failure to reach the endpoint faults the Task instead of yielding a
            ' number.
            Return MyBase.Channel.IsAvailableStAsync
        End Function
        
        ''' <summary>
        ''' Takes the same parameters as WebServiceSoapClient.ExecuteWithAuthenticationSt but is
        ''' sent to the ExecuteSt operation of this contract.
        ''' </summary>
        Public Function ExecuteSt(ByVal GartaNiaSoapHeader As String, ByVal JobType As Integer, ByVal Params As String) As String Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.ExecuteSt
            Return MyBase.Channel.ExecuteSt(GartaNiaSoapHeader, JobType, Params)
        End Function
        
        ''' <summary>
        ''' Task form of ExecuteSt; the reply string is the Task's result.
        ''' </summary>
        Public Function ExecuteStAsync(ByVal GartaNiaSoapHeader As String, ByVal JobType As Integer, ByVal Params As String) As System.Threading.Tasks.Task(Of String) Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.ExecuteStAsync
            Return MyBase.Channel.ExecuteStAsync(GartaNiaSoapHeader, JobType, Params)
        End Function
        
        ''' <summary>
        ''' Jobs is one string packed by the caller, as in the other client's batch call, and is
        ''' forwarded unchanged.
        ''' </summary>
        Public Function ExecuteBatchSt(ByVal GartaNiaSoapHeader As String, ByVal Jobs As String, ByVal Params As String) As String Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.ExecuteBatchSt
            Return MyBase.Channel.ExecuteBatchSt(GartaNiaSoapHeader, Jobs, Params)
        End Function
        
        ''' <summary>
        ''' Task form of the batch call; the header string, Jobs and Params are forwarded exactly as
        ''' received.
        ''' </summary>
        Public Function ExecuteBatchStAsync(ByVal GartaNiaSoapHeader As String, ByVal Jobs As String, ByVal Params As String) As System.Threading.Tasks.Task(Of String) Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.ExecuteBatchStAsync
            Return MyBase.Channel.ExecuteBatchStAsync(GartaNiaSoapHeader, Jobs, Params)
        End Function
        
        ''' <summary>
        ''' This client has its own channel, so calls here never affect the channel or fault state
        ''' of a WebServiceSoapClient.
        ''' </summary>
        Public Function ClientLocation() As String Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.ClientLocation
            Return MyBase.Channel.ClientLocation
        End Function
        
        Public Function ClientLocationAsync() As System.Threading.Tasks.Task(Of String) Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.ClientLocationAsync
            Return MyBase.Channel.ClientLocationAsync
        End Function
        
        ''' <summary>
        ''' Returns the connection string text exactly as the service sends it; nothing is cached
        ''' between calls.
        ''' </summary>
        Public Function GetPersistanceDBConnectionString() As String Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.GetPersistanceDBConnectionString
            Return MyBase.Channel.GetPersistanceDBConnectionString
        End Function
        
        Public Function GetPersistanceDBConnectionStringAsync() As System.Threading.Tasks.Task(Of String) Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.GetPersistanceDBConnectionStringAsync
            Return MyBase.Channel.GetPersistanceDBConnectionStringAsync
        End Function
        
        ''' <summary>
        ''' Fully qualified names here start with GartaNia.Workflow.Common although the namespace
        ''' block declares only GartaNiaWebService, so they resolve only under the project's root
        ''' namespace; changing it breaks every such reference.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ExecuteAtomicActivity(ByVal request As GartaNia.Workflow.Common.GartaNiaWebService.ExecuteAtomicActivityRequest) As GartaNia.Workflow.Common.GartaNiaWebService.ExecuteAtomicActivityResponse Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.ExecuteAtomicActivity
            Return MyBase.Channel.ExecuteAtomicActivity(request)
        End Function
        
        ''' <summary>
        ''' Builds the request class of this namespace, which is a distinct type from the one
        ''' WebServiceSoapClient uses even though the fields match, so requests cannot be passed
        ''' from one client to the other.
        ''' </summary>
        Public Function ExecuteAtomicActivity(ByVal workflowInstanceId As String, ByVal eventNumber As System.Nullable(Of Integer), ByVal serializedActivityData As String) As String
            ' inValue is a fresh request of this namespace's type, built anew on every call.
            Dim inValue As GartaNia.Workflow.Common.GartaNiaWebService.ExecuteAtomicActivityRequest = New GartaNia.Workflow.Common.GartaNiaWebService.ExecuteAtomicActivityRequest()
            inValue.workflowInstanceId = workflowInstanceId
            inValue.eventNumber = eventNumber
            inValue.serializedActivityData = serializedActivityData
            ' Dispatches through the ServiceSoap interface to the request overload above, which
            ' sends the message on this client's channel.
            Dim retVal As GartaNia.Workflow.Common.GartaNiaWebService.ExecuteAtomicActivityResponse = CType(Me,GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap).ExecuteAtomicActivity(inValue)
            ' Only the result string is returned; the response object is dropped.
            Return retVal.ExecuteAtomicActivityResult
        End Function
        
        ''' <summary>
        ''' The Task's result is the whole response message; nothing is unwrapped here.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ExecuteAtomicActivityAsync(ByVal request As GartaNia.Workflow.Common.GartaNiaWebService.ExecuteAtomicActivityRequest) As System.Threading.Tasks.Task(Of GartaNia.Workflow.Common.GartaNiaWebService.ExecuteAtomicActivityResponse) Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.ExecuteAtomicActivityAsync
            Return MyBase.Channel.ExecuteAtomicActivityAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns the response object, not the string; read ExecuteAtomicActivityResult after
        ''' awaiting.
        ''' </summary>
        Public Function ExecuteAtomicActivityAsync(ByVal workflowInstanceId As String, ByVal eventNumber As System.Nullable(Of Integer), ByVal serializedActivityData As String) As System.Threading.Tasks.Task(Of GartaNia.Workflow.Common.GartaNiaWebService.ExecuteAtomicActivityResponse)
            ' Filled exactly as in the synchronous overload, so both forms send the same message.
            Dim inValue As GartaNia.Workflow.Common.GartaNiaWebService.ExecuteAtomicActivityRequest = New GartaNia.Workflow.Common.GartaNiaWebService.ExecuteAtomicActivityRequest()
            inValue.workflowInstanceId = workflowInstanceId
            inValue.eventNumber = eventNumber
            inValue.serializedActivityData = serializedActivityData
            ' Returned without awaiting, so this method returns once the call has started.
            Return CType(Me,GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap).ExecuteAtomicActivityAsync(inValue)
        End Function
        
        ''' <summary>
        ''' Sends the caller's request untouched and returns the full response message.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function StoreActivityLog(ByVal request As GartaNia.Workflow.Common.GartaNiaWebService.StoreActivityLogRequest) As GartaNia.Workflow.Common.GartaNiaWebService.StoreActivityLogResponse Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.StoreActivityLog
            Return MyBase.Channel.StoreActivityLog(request)
        End Function
        
        ''' <summary>
        ''' Flattened StoreActivityLog for this contract: it fills the request, sends it through the
        ''' interface and returns the result string.
        ''' </summary>
        Public Function StoreActivityLog(ByVal workflowInstanceId As String, ByVal eventNumber As System.Nullable(Of Integer), ByVal serializedActivityData As String) As String
            Dim inValue As GartaNia.Workflow.Common.GartaNiaWebService.StoreActivityLogRequest = New GartaNia.Workflow.Common.GartaNiaWebService.StoreActivityLogRequest()
            inValue.workflowInstanceId = workflowInstanceId
            inValue.eventNumber = eventNumber
            inValue.serializedActivityData = serializedActivityData
            ' Going through the interface keeps this path and the request overload on a single
            ' send route.
            Dim retVal As GartaNia.Workflow.Common.GartaNiaWebService.StoreActivityLogResponse = CType(Me,GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap).StoreActivityLog(inValue)
            Return retVal.StoreActivityLogResult
        End Function
        
        ''' <summary>
        ''' The Task's result is the full response; the caller reads StoreActivityLogResult from it.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function StoreActivityLogAsync(ByVal request As GartaNia.Workflow.Common.GartaNiaWebService.StoreActivityLogRequest) As System.Threading.Tasks.Task(Of GartaNia.Workflow.Common.GartaNiaWebService.StoreActivityLogResponse) Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.StoreActivityLogAsync
            Return MyBase.Channel.StoreActivityLogAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns the response object; read StoreActivityLogResult after awaiting.
        ''' </summary>
        Public Function StoreActivityLogAsync(ByVal workflowInstanceId As String, ByVal eventNumber As System.Nullable(Of Integer), ByVal serializedActivityData As String) As System.Threading.Tasks.Task(Of GartaNia.Workflow.Common.GartaNiaWebService.StoreActivityLogResponse)
            ' Built the same way as in the synchronous StoreActivityLog overload.
            Dim inValue As GartaNia.Workflow.Common.GartaNiaWebService.StoreActivityLogRequest = New GartaNia.Workflow.Common.GartaNiaWebService.StoreActivityLogRequest()
            inValue.workflowInstanceId = workflowInstanceId
            inValue.eventNumber = eventNumber
            inValue.serializedActivityData = serializedActivityData
            Return CType(Me,GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap).StoreActivityLogAsync(inValue)
        End Function
        
        ''' <summary>
        ''' One string for all the running instances the service reports; splitting it is left to
        ''' the caller.
        ''' </summary>
        Public Function GetRunningInstances() As String Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.GetRunningInstances
            Return MyBase.Channel.GetRunningInstances
        End Function
        
        ''' <summary>
        ''' Each await is a new request, so two awaits can return different lists.
        ''' </summary>
        Public Function GetRunningInstancesAsync() As System.Threading.Tasks.Task(Of String) Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.GetRunningInstancesAsync
            Return MyBase.Channel.GetRunningInstancesAsync
        End Function
        
        ''' <summary>
        ''' A Sub, so the service's handling produces no value here; send errors still throw.
        ''' </summary>
        Public Sub SaveTrackingInfo(ByVal trackingInfoString As String) Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.SaveTrackingInfo
            MyBase.Channel.SaveTrackingInfo(trackingInfoString)
        End Sub
        
        ''' <summary>
        ''' A plain Task: it carries completion or failure only.
        ''' </summary>
        Public Function SaveTrackingInfoAsync(ByVal trackingInfoString As String) As System.Threading.Tasks.Task Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.SaveTrackingInfoAsync
            Return MyBase.Channel.SaveTrackingInfoAsync(trackingInfoString)
        End Function
        
        ''' <summary>
        ''' Same argument order rule as WebServiceSoapClient.ReloadGartaNiaData: instance id,
        ''' version, record, table, with no range checks.
        ''' </summary>
        Public Function ReloadGartaNiaData(ByVal workflowInstanceId As String, ByVal workflowVersionId As Integer, ByVal recordId As Integer, ByVal tableId As Integer) As String Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.ReloadGartaNiaData
            Return MyBase.Channel.ReloadGartaNiaData(workflowInstanceId, workflowVersionId, recordId, tableId)
        End Function
        
        ''' <summary>
        ''' Task form with the same four positional arguments, forwarded unchanged.
        ''' </summary>
        Public Function ReloadGartaNiaDataAsync(ByVal workflowInstanceId As String, ByVal workflowVersionId As Integer, ByVal recordId As Integer, ByVal tableId As Integer) As System.Threading.Tasks.Task(Of String) Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.ReloadGartaNiaDataAsync
            Return MyBase.Channel.ReloadGartaNiaDataAsync(workflowInstanceId, workflowVersionId, recordId, tableId)
        End Function
        
        ''' <summary>
        ''' The assembly name is sent as text, and the service's reply string is returned unchanged.
        ''' </summary>
        Public Function GetWorkflowVersionWrapper(ByVal assemblyName As String) As String Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.GetWorkflowVersionWrapper
            Return MyBase.Channel.GetWorkflowVersionWrapper(assemblyName)
        End Function
        
        Public Function GetWorkflowVersionWrapperAsync(ByVal assemblyName As String) As System.Threading.Tasks.Task(Of String) Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.GetWorkflowVersionWrapperAsync
            Return MyBase.Channel.GetWorkflowVersionWrapperAsync(assemblyName)
        End Function
        
        ''' <summary>
        ''' The Boolean is the service's answer; a transport failure throws instead of returning
        ''' False.
        ''' </summary>
        Public Function MarkInstanceAsCompleted(ByVal workflowInstanceGuid As String) As Boolean Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.MarkInstanceAsCompleted
            Return MyBase.Channel.MarkInstanceAsCompleted(workflowInstanceGuid)
        End Function
        
        ''' <summary>
        ''' The Task completes with the service's Boolean or faults on failure.
        ''' </summary>
        Public Function MarkInstanceAsCompletedAsync(ByVal workflowInstanceGuid As String) As System.Threading.Tasks.Task(Of Boolean) Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.MarkInstanceAsCompletedAsync
            Return MyBase.Channel.MarkInstanceAsCompletedAsync(workflowInstanceGuid)
        End Function
        
        ''' <summary>
        ''' The id is sent as an unparsed string; whether it names a real instance is decided by the
        ''' service.
        ''' </summary>
        Public Function MarkInstanceAsTerminated(ByVal workflowInstanceGuid As String) As Boolean Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.MarkInstanceAsTerminated
            Return MyBase.Channel.MarkInstanceAsTerminated(workflowInstanceGuid)
        End Function
        
        ''' <summary>
        ''' Task form; await it to get the Boolean or the failure.
        ''' </summary>
        Public Function MarkInstanceAsTerminatedAsync(ByVal workflowInstanceGuid As String) As System.Threading.Tasks.Task(Of Boolean) Implements GartaNia.Workflow.Common.GartaNiaWebService.ServiceSoap.MarkInstanceAsTerminatedAsync
            Return MyBase.Channel.MarkInstanceAsTerminatedAsync(workflowInstanceGuid)
        End Function
    End Class
End Namespace
