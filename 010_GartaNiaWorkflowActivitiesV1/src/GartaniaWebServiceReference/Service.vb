Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace GartaniaWebServiceReference

    ''' <summary>
    ''' SOAP proxy of the application server's ASMX service (ServiceSoap binding). WebService.Shared
    ''' builds one per call, sets Url (the configured server address plus the operation name as
    ''' query string), Credentials, Timeout and the GartaNiaSoapHeader, and calls one operation.
    ''' </summary>
    <System.ComponentModel.DesignerCategory("code"),
     WebServiceBinding(Name:="ServiceSoap", [Namespace]:="http://www.gartania.dk/GartaNia/Service")>
    Partial Public Class Service
        Inherits SoapHttpClientProtocol

        Private Const ServiceNamespace As String = "http://www.gartania.dk/GartaNia/Service"

        Private gartaNiaSoapHeaderValueField As GartaNiaSoapHeader

        ''' <summary>
        ''' Sent as the GartaNiaSoapHeader element of every call below.
        ''' </summary>
        Public Property GartaNiaSoapHeaderValue() As GartaNiaSoapHeader
            Get
                Return Me.gartaNiaSoapHeaderValueField
            End Get
            Set(ByVal value As GartaNiaSoapHeader)
                Me.gartaNiaSoapHeaderValueField = value
            End Set
        End Property

        <SoapHeader("GartaNiaSoapHeaderValue"),
         SoapDocumentMethod(ServiceNamespace & "/GetPersistanceDBConnectionString", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetPersistanceDBConnectionString() As String
            Dim results() As Object = Me.Invoke("GetPersistanceDBConnectionString", New Object(-1) {})
            Return CType(results(0), String)
        End Function

        <SoapHeader("GartaNiaSoapHeaderValue"),
         SoapDocumentMethod(ServiceNamespace & "/ReloadGartaNiaData", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function ReloadGartaNiaData(ByVal workflowInstanceId As String, ByVal workflowVersionId As Integer, ByVal recordId As Integer, ByVal tableId As Integer) As String
            Dim results() As Object = Me.Invoke("ReloadGartaNiaData", New Object() {workflowInstanceId, workflowVersionId, recordId, tableId})
            Return CType(results(0), String)
        End Function

        <SoapHeader("GartaNiaSoapHeaderValue"),
         SoapDocumentMethod(ServiceNamespace & "/GetWorkflowVersionWrapper", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetWorkflowVersionWrapper(ByVal assemblyName As String) As String
            Dim results() As Object = Me.Invoke("GetWorkflowVersionWrapper", New Object() {assemblyName})
            Return CType(results(0), String)
        End Function

        <SoapHeader("GartaNiaSoapHeaderValue"),
         SoapDocumentMethod(ServiceNamespace & "/MarkInstanceAsCompleted", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function MarkInstanceAsCompleted(ByVal workflowInstanceGuid As String) As Boolean
            Dim results() As Object = Me.Invoke("MarkInstanceAsCompleted", New Object() {workflowInstanceGuid})
            Return CType(results(0), Boolean)
        End Function

        <SoapHeader("GartaNiaSoapHeaderValue"),
         SoapDocumentMethod(ServiceNamespace & "/ExecuteAtomicActivity", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function ExecuteAtomicActivity(ByVal workflowInstanceId As String, <XmlElement(IsNullable:=True)> ByVal eventNumber As Integer?, ByVal serializedActivityData As String) As String
            Dim results() As Object = Me.Invoke("ExecuteAtomicActivity", New Object() {workflowInstanceId, eventNumber, serializedActivityData})
            Return CType(results(0), String)
        End Function

        <SoapHeader("GartaNiaSoapHeaderValue"),
         SoapDocumentMethod(ServiceNamespace & "/StoreActivityLog", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function StoreActivityLog(ByVal workflowInstanceId As String, <XmlElement(IsNullable:=True)> ByVal eventNumber As Integer?, ByVal serializedActivityData As String) As String
            Dim results() As Object = Me.Invoke("StoreActivityLog", New Object() {workflowInstanceId, eventNumber, serializedActivityData})
            Return CType(results(0), String)
        End Function

    End Class
End Namespace
