' Declares the WCF service contract through which callers reach the remote web service: nine
' request-reply operations, each routed by its own Action URI in the contract namespace. Four of
' them (ExecuteBatchWithAuthentication, ExecuteWithAuthentication, ExecuteAtomicActivity,
' StoreActivityLog) exchange request and response message objects. The other five take and return
' plain strings, integers or a Boolean. Every operation uses the XmlSerializer with SupportFaults
' enabled, so a SOAP fault from the server reaches the client as a FaultException rather than as a
' normal return value.
Option Strict On
Option Explicit On


Namespace GartaNiaCustomWebService
    
    ''' <summary>
    ''' WCF contract for the custom web service; ConfigurationName must match the contract named in
    ''' the client endpoint configuration.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://www.gartania.dk/GartaNia/WebService", ConfigurationName:="GartaNiaCustomWebService.WebServiceSoap")>  _
    Public Interface WebServiceSoap
        
        ''' <summary>
        ''' Action strings must match the server exactly, or the request is not routed; ReplyAction
        ''' "*" accepts any reply action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.dk/GartaNia/WebService/ExecuteBatchWithAuthentication", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function ExecuteBatchWithAuthentication(ByVal request As ExecuteBatchWithAuthenticationRequest) As ExecuteBatchWithAuthenticationResponse
        
        ''' <summary>
        ''' Uses the same message-object pattern as the batch form, so all arguments travel inside
        ''' ExecuteWithAuthenticationRequest; adding an argument means changing that type, not this
        ''' signature.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.dk/GartaNia/WebService/ExecuteWithAuthentication", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function ExecuteWithAuthentication(ByVal request As ExecuteWithAuthenticationRequest) As ExecuteWithAuthenticationResponse
        
        ''' <summary>
        ''' Takes no arguments, so the request body carries only the empty operation element, and
        ''' the reply is a single string.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.dk/GartaNia/WebService/ClientLocation", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function ClientLocation() As String
        
        ''' <summary>
        ''' Sends no parameters and returns the value as one plain string.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.dk/GartaNia/WebService/GetPersistanceDBConnectionString", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetPersistanceDBConnectionString() As String
        
        ''' <summary>
        ''' Request and response are wrapper message types; the generated client exposes a flattened
        ''' overload taking the plain arguments.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.dk/GartaNia/WebService/ExecuteAtomicActivity", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function ExecuteAtomicActivity(ByVal request As ExecuteAtomicActivityRequest) As ExecuteAtomicActivityResponse
        
        ''' <summary>
        ''' Also a message-object operation: its reply comes back inside StoreActivityLogResponse
        ''' rather than as a bare value.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.dk/GartaNia/WebService/StoreActivityLog", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function StoreActivityLog(ByVal request As StoreActivityLogRequest) As StoreActivityLogResponse
        
        ''' <summary>
        ''' Parameters are passed individually, and their names become the element names in the SOAP
        ''' body, so renaming one here stops it matching what the server expects.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.dk/GartaNia/WebService/ReloadGartaNiaData", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function ReloadGartaNiaData(ByVal workflowInstanceId As String, ByVal workflowVersionId As Integer, ByVal recordId As Integer, ByVal tableId As Integer) As String
        
        ''' <summary>
        ''' The assembly name goes out as a plain string and the answer comes back as a plain
        ''' string.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.dk/GartaNia/WebService/GetWorkflowVersionWrapper", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetWorkflowVersionWrapper(ByVal assemblyName As String) As String
        
        ''' <summary>
        ''' A server fault raises an exception instead of returning False, so False here is a value
        ''' the server actually sent.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://www.gartania.dk/GartaNia/WebService/MarkInstanceAsCompleted", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function MarkInstanceAsCompleted(ByVal workflowInstanceGuid As String) As Boolean
        
    End Interface
    
End Namespace
