' Defines the SOAP message shapes for two service operations, ExecuteAtomicActivity and
' StoreActivityLog, each as a request class and a response class. Each class is a wrapped message
' contract, so its body members are written inside one wrapper element whose name and namespace
' come from the class attribute. Both requests carry the same three body elements in a fixed
' order: a workflow instance id, an optional event number and a string of serialized activity
' data. Each response carries one string result. The classes share no state; a caller fills a
' request through its constructor and reads the reply from the response field.
Imports System.ServiceModel
Imports System.Xml.Serialization

Namespace GartaNiaCustomWebServer
  ''' <summary>
  ''' Wrapped message for ExecuteAtomicActivity; wrapper name and namespace must match what the
  ''' service expects.
  ''' </summary>
  <System.Diagnostics.DebuggerStepThrough(),
   System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0"),
   System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced),
   MessageContract(WrapperName:="ExecuteAtomicActivity",
                  WrapperNamespace:="http://www.gartania.example/GartaNia/WebService", IsWrapped:=True)>
  Public Class ExecuteAtomicActivityRequest
    ''' <summary>
    ''' Order fixes the element sequence in the message body.
    ''' </summary>
    <MessageBodyMember(Namespace:="http://www.gartania.example/GartaNia/WebService", Order:=0)>
    Public workflowInstanceId As [String]

    ''' <summary>
    ''' With IsNullable, Nothing is written as an explicit nil element instead of being left out.
    ''' </summary>
    <MessageBodyMember(Namespace:="http://www.gartania.example/GartaNia/WebService", Order:=1), XmlElement(IsNullable:=True)>
    Public eventNumber As [Nullable](Of Int32)

    ''' <summary>
    ''' Activity data travels as one opaque string; nothing here parses or checks it, so its format
    ''' is agreed between the caller and the service.
    ''' </summary>
    <MessageBodyMember(Namespace:="http://www.gartania.example/GartaNia/WebService", Order:=2)>
    Public serializedActivityData As [String]

    ''' <summary>
    ''' Parameterless constructor lets the serializer create the message when reading it.
    ''' </summary>
    Public Sub New()
      MyBase.New()
    End Sub

    ''' <summary>
    ''' Copies the arguments into the body fields without validation; passing Nothing as eventNumber
    ''' leaves it empty, and it is then sent as a nil element.
    ''' </summary>
    Public Sub New(ByVal workflowInstanceId As String, ByVal eventNumber As Int32?,
                   ByVal serializedActivityData As String)
      MyBase.New()
      Me.workflowInstanceId = workflowInstanceId
      Me.eventNumber = eventNumber
      Me.serializedActivityData = serializedActivityData
    End Sub
  End Class


  ''' <summary>
  ''' Reply to ExecuteAtomicActivity; the wrapper name must match the reply element that the service
  ''' sends.
  ''' </summary>
  <System.Diagnostics.DebuggerStepThrough(),
   System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0"),
   System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced),
   MessageContract(WrapperName:="ExecuteAtomicActivityResponse",
                  WrapperNamespace:="http://www.gartania.example/GartaNia/WebService", IsWrapped:=True)>
  Public Class ExecuteAtomicActivityResponse
    ''' <summary>
    ''' The operation's result comes back as a single string.
    ''' </summary>
    <MessageBodyMember(Namespace:="http://www.gartania.example/GartaNia/WebService", Order:=0)>
    Public ExecuteAtomicActivityResult As [String]

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal ExecuteAtomicActivityResult As String)
      MyBase.New()
      Me.ExecuteAtomicActivityResult = ExecuteAtomicActivityResult
    End Sub
  End Class

  ''' <summary>
  ''' Request for StoreActivityLog; only the wrapper name differs from ExecuteAtomicActivityRequest,
  ''' so the two messages are told apart by that element.
  ''' </summary>
  <System.Diagnostics.DebuggerStepThrough(),
   System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0"),
   System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced),
   MessageContract(WrapperName:="StoreActivityLog",
                  WrapperNamespace:="http://www.gartania.example/GartaNia/WebService", IsWrapped:=True)>
  Public Class StoreActivityLogRequest
    ''' <summary>
    ''' Same body layout as ExecuteAtomicActivityRequest, under the StoreActivityLog wrapper.
    ''' </summary>
    <MessageBodyMember(Namespace:="http://www.gartania.example/GartaNia/WebService", Order:=0)>
    Public workflowInstanceId As [String]

    ''' <summary>
    ''' Nullable, so an absent event number is sent as nil, as in the execute request.
    ''' </summary>
    <MessageBodyMember(Namespace:="http://www.gartania.example/GartaNia/WebService", Order:=1), XmlElement(IsNullable:=True)>
    Public eventNumber As [Nullable](Of Int32)

    <MessageBodyMember(Namespace:="http://www.gartania.example/GartaNia/WebService", Order:=2)>
    Public serializedActivityData As [String]

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal workflowInstanceId As String, ByVal eventNumber As Int32?,
                   ByVal serializedActivityData As String)
      MyBase.New()
      Me.workflowInstanceId = workflowInstanceId
      Me.eventNumber = eventNumber
      Me.serializedActivityData = serializedActivityData
    End Sub
  End Class

  <System.Diagnostics.DebuggerStepThrough(),
   System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0"),
   System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced),
   MessageContract(WrapperName:="StoreActivityLogResponse",
                  WrapperNamespace:="http://www.gartania.example/GartaNia/WebService", IsWrapped:=True)>
  Public Class StoreActivityLogResponse
    ''' <summary>
    ''' Holds the service's string answer to StoreActivityLog, read from the single body element of
    ''' the reply.
    ''' </summary>
    <MessageBodyMember(Namespace:="http://www.gartania.example/GartaNia/WebService", Order:=0)>
    Public StoreActivityLogResult As [String]

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal StoreActivityLogResult As String)
      MyBase.New()
      Me.StoreActivityLogResult = StoreActivityLogResult
    End Sub
  End Class
End Namespace
