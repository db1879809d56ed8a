' Defines the WCF client contract for the GartaNia web service, through which a channel or proxy
' turns each method call into a SOAP request whose body XmlSerializer writes. The service picks
' the operation by the Action URI sent with the request, so the contract namespace and every
' Action string must match the service character for character. Blocking and Task forms with the
' same Action map to one operation, and only the blocking form carries the XmlSerializerFormat
' attribute. The interface holds no state of its own. Option Strict Off lets this file use
' implicit narrowing and late binding.
Option Strict Off
Option Explicit On

Imports System
Imports System.ServiceModel

Namespace GartaNiaCustomWebServer
    
    ''' <summary>
    ''' Namespace and ConfigurationName must match the service and the client endpoint contract name
    ''' in config. Only the namespace and the two execute operation names differ from ServiceSoap.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://www.gartania.example/GartaNia/WebService", ConfigurationName:="GartaNiaCustomWebServer.WebServiceSoap")>  _
    Public Interface WebServiceSoap
        
        ''' <summary>
        ''' Each operation is declared twice, as a blocking form and as a Task form. Both share one
        ''' Action, so they are one service operation, and any edit must be made to both.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/ExecuteWithAuthenticationSt", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function ExecuteWithAuthenticationSt(ByVal GartaNiaSoapHeader As String, ByVal JobType As Integer, ByVal Params As String) As String
        
        ''' <summary>
        ''' Task form of the single-job call; it sends the same message as the blocking form.
        ''' GartaNiaSoapHeader is an ordinary body parameter, not a SOAP header, because nothing
        ''' marks it as a message header.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/ExecuteWithAuthenticationSt", ReplyAction:="*")>  _
        Function ExecuteWithAuthenticationStAsync(ByVal GartaNiaSoapHeader As String, ByVal JobType As Integer, ByVal Params As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' The batch call takes its jobs as one string rather than the single integer JobType. How
        ''' several jobs are packed into that string is settled between caller and service, not by
        ''' this contract.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/ExecuteBatchWithAuthenticationSt", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function ExecuteBatchWithAuthenticationSt(ByVal GartaNiaSoapHeader As String, ByVal Jobs As String, ByVal Params As String) As String
        
        ''' <summary>
        ''' Task form of the batch call. Parameter names become element names in the request body,
        ''' so renaming one changes the message the service receives.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/ExecuteBatchWithAuthenticationSt", ReplyAction:="*")>  _
        Function ExecuteBatchWithAuthenticationStAsync(ByVal GartaNiaSoapHeader As String, ByVal Jobs As String, ByVal Params As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Takes no arguments, so the request carries only the operation wrapper, and the string
        ''' returned is decided by the service alone.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/ClientLocation", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function ClientLocation() As String
        
        ''' <summary>
        ''' Task form of ClientLocation; awaiting it yields the same string the blocking call
        ''' returns.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/ClientLocation", ReplyAction:="*")>  _
        Function ClientLocationAsync() As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' The spelling Persistance is part of the Action URI, so it must stay as written or the
        ''' service will not match the call to this operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/GetPersistanceDBConnectionString", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetPersistanceDBConnectionString() As String
        
        ''' <summary>
        ''' Task form; its Action carries the same Persistance spelling and must be kept in step
        ''' with the blocking form.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/GetPersistanceDBConnectionString", ReplyAction:="*")>  _
        Function GetPersistanceDBConnectionStringAsync() As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' This operation and StoreActivityLog take one request object and return one response
        ''' object. The others pass their parameters directly.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/ExecuteAtomicActivity", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function ExecuteAtomicActivity(ByVal request As ExecuteAtomicActivityRequest) As ExecuteAtomicActivityResponse
        
        ''' <summary>
        ''' Task form; the awaited response object has the shape the response type defines, so
        ''' changes to results belong in that type, not here.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/ExecuteAtomicActivity", ReplyAction:="*")>  _
        Function ExecuteAtomicActivityAsync(ByVal request As ExecuteAtomicActivityRequest) As System.Threading.Tasks.Task(Of ExecuteAtomicActivityResponse)
        
        ''' <summary>
        ''' Because logging goes through request and response objects, new log fields are added to
        ''' the request type rather than as extra parameters on this method.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/StoreActivityLog", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function StoreActivityLog(ByVal request As StoreActivityLogRequest) As StoreActivityLogResponse
        
        ''' <summary>
        ''' Task form of the log call; it takes and returns the same wrapper types as the blocking
        ''' form.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/StoreActivityLog", ReplyAction:="*")>  _
        Function StoreActivityLogAsync(ByVal request As StoreActivityLogRequest) As System.Threading.Tasks.Task(Of StoreActivityLogResponse)
        
        ''' <summary>
        ''' Returns all running instances as one string. Its format is not fixed by this contract,
        ''' so the caller must parse it the same way the service writes it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/GetRunningInstances", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetRunningInstances() As String
        
        ''' <summary>
        ''' Task form of GetRunningInstances; it returns the same string.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/GetRunningInstances", ReplyAction:="*")>  _
        Function GetRunningInstancesAsync() As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' No IsOneWay is set, so the caller still waits for the service's empty reply.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/SaveTrackingInfo", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Sub SaveTrackingInfo(ByVal trackingInfoString As String)
        
        ''' <summary>
        ''' Returns a non-generic Task because the blocking form is a Sub. The task completes when
        ''' the empty reply arrives, and a service fault is raised as a FaultException when it is
        ''' awaited.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/SaveTrackingInfo", ReplyAction:="*")>  _
        Function SaveTrackingInfoAsync(ByVal trackingInfoString As String) As System.Threading.Tasks.Task
        
        ''' <summary>
        ''' The instance id is a string, but the version, record and table ids are integers.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/ReloadGartaNiaData", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function ReloadGartaNiaData(ByVal workflowInstanceId As String, ByVal workflowVersionId As Integer, ByVal recordId As Integer, ByVal tableId As Integer) As String
        
        ''' <summary>
        ''' Task form of the reload; the four arguments keep the same order and types as the
        ''' blocking form.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/ReloadGartaNiaData", ReplyAction:="*")>  _
        Function ReloadGartaNiaDataAsync(ByVal workflowInstanceId As String, ByVal workflowVersionId As Integer, ByVal recordId As Integer, ByVal tableId As Integer) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' The returned string is expected to be readable by WorkflowVersionWrapper.Deserialize,
        ''' which throws on anything else.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/GetWorkflowVersionWrapper", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetWorkflowVersionWrapper(ByVal assemblyName As String) As String
        
        ''' <summary>
        ''' Task form; the awaited string must meet the same deserialization expectation as the
        ''' blocking result.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/GetWorkflowVersionWrapper", ReplyAction:="*")>  _
        Function GetWorkflowVersionWrapperAsync(ByVal assemblyName As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' The instance Guid is passed as a string, so its format is not checked on the client.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/MarkInstanceAsCompleted", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function MarkInstanceAsCompleted(ByVal workflowInstanceGuid As String) As Boolean
        
        ''' <summary>
        ''' Task form; it yields the same Boolean the service returns for the blocking call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/MarkInstanceAsCompleted", ReplyAction:="*")>  _
        Function MarkInstanceAsCompletedAsync(ByVal workflowInstanceGuid As String) As System.Threading.Tasks.Task(Of Boolean)
        
        ''' <summary>
        ''' Takes the same single string as MarkInstanceAsCompleted, so the service tells the two
        ''' calls apart only by their Action URIs.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/MarkInstanceAsTerminated", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function MarkInstanceAsTerminated(ByVal workflowInstanceGuid As String) As Boolean
        
        ''' <summary>
        ''' Task form of the terminate call, with the same Action as the blocking form above it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.example/GartaNia/WebService/MarkInstanceAsTerminated", ReplyAction:="*")>  _
        Function MarkInstanceAsTerminatedAsync(ByVal workflowInstanceGuid As String) As System.Threading.Tasks.Task(Of Boolean)
    End Interface
End Namespace
