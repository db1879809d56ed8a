' Defines the XML shapes of the SOAP messages exchanged with one web service namespace: a header
' object plus one request and one response class for each of four operations. The two
' authenticated operations (batch and single job) carry the header in the SOAP header both ways,
' so credentials and instance data go out with the request and whatever the service puts in the
' header comes back on the response. The atomic-activity and activity-log operations carry no
' header and send only an instance id, an optional event number and a serialized payload string.
' Each response has a single string result. Each request and response sets WrapperName and
' IsWrapped, so its body members are nested inside one element named after the operation.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.ServiceModel


Namespace GartaNiaCustomWebService
    
    ''' <summary>
    ''' Header payload shared by both authenticated operations. The same instance is referenced by
    ''' the request and the response contracts, so a caller can read back values the service returns
    ''' in the header.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.gartania.example/GartaNia/WebService")>  _
    Public Class GartaNiaSoapHeader
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The backing fields are only read and written through the properties below, so every
        ''' change passes through RaisePropertyChanged.
        ''' </summary>
        Private instanceGUIDField As String
        
        Private instanceTouchField As Boolean
        
        Private usernameField As String
        
        Private passwordField As String
        
        Private sIDField As String
        
        ''' <summary>
        ''' Holds attributes on the header element that match no property, so they survive a read
        ''' and can be written back out.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        ''' <summary>
        ''' The Order values 0 to 4 fix the element sequence InstanceGUID, InstanceTouch, Username,
        ''' Password, SID. A property added as an element needs its own Order value too, because
        ''' XmlSerializer rejects a type that mixes ordered and unordered elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property InstanceGUID() As String
            Get
                Return Me.instanceGUIDField
            End Get
            Set
                Me.instanceGUIDField = value
                Me.RaisePropertyChanged("InstanceGUID")
            End Set
        End Property
        
        ''' <summary>
        ''' As a plain Boolean with no companion Specified member, this element is always written,
        ''' as false when never set.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property InstanceTouch() As Boolean
            Get
                Return Me.instanceTouchField
            End Get
            Set
                Me.instanceTouchField = value
                Me.RaisePropertyChanged("InstanceTouch")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Username() As String
            Get
                Return Me.usernameField
            End Get
            Set
                Me.usernameField = value
                Me.RaisePropertyChanged("Username")
            End Set
        End Property
        
        ''' <summary>
        ''' Serialized as a plain element inside the header, in the same way as Username.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
                Me.RaisePropertyChanged("Password")
            End Set
        End Property
        
        ''' <summary>
        ''' Like every setter here, it raises PropertyChanged even when the new value equals the old
        ''' one, because there is no equality check.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property SID() As String
            Get
                Return Me.sIDField
            End Get
            Set
                Me.sIDField = value
                Me.RaisePropertyChanged("SID")
            End Set
        End Property
        
        ''' <summary>
        ''' Being an attribute sink, it takes no Order and does not count toward the element
        ''' ordering rule above. It stays Nothing when the incoming element has no extra attributes.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property
        
        ''' <summary>
        ''' Listeners are optional. In Visual Basic, RaiseEvent does nothing when no handler is
        ''' attached, so setters are cheap when nothing is bound.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Passes the property name as a literal string. A renamed property must have its string
        ''' updated by hand, or listeners will look for the old name.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for the batch operation. The header travels in the SOAP header, while Jobs and
    ''' Params go into the body inside an ExecuteBatchWithAuthentication wrapper element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="ExecuteBatchWithAuthentication", WrapperNamespace:="http://www.gartania.example/GartaNia/WebService", IsWrapped:=true)>  _
    Public Class ExecuteBatchWithAuthenticationRequest
        
        ''' <summary>
        ''' Serialized as a SOAP header element in the service namespace. If it is left as Nothing,
        ''' no credentials or instance fields reach the service.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.gartania.example/GartaNia/WebService")>  _
        Public GartaNiaSoapHeader As GartaNiaSoapHeader
        
        ''' <summary>
        ''' Jobs and Params are opaque strings here. Their format is decided by the service, and
        ''' Order keeps Jobs before Params in the body.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.gartania.example/GartaNia/WebService", Order:=0)>  _
        Public Jobs As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.gartania.example/GartaNia/WebService", Order:=1)>  _
        Public Params As String
        
        ''' <summary>
        ''' Leaves the header and both strings as Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Copies the three arguments straight into the fields without checking them, so Nothing
        ''' values pass through to the message.
        ''' </summary>
        Public Sub New(ByVal GartaNiaSoapHeader As GartaNiaSoapHeader, ByVal Jobs As String, ByVal Params As String)
            MyBase.New
            Me.GartaNiaSoapHeader = GartaNiaSoapHeader
            Me.Jobs = Jobs
            Me.Params = Params
        End Sub
    End Class
    
    ''' <summary>
    ''' The response repeats the header field, so header values sent back by the service land here
    ''' next to the string result.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="ExecuteBatchWithAuthenticationResponse", WrapperNamespace:="http://www.gartania.example/GartaNia/WebService", IsWrapped:=true)>  _
    Public Class ExecuteBatchWithAuthenticationResponse
        
        ''' <summary>
        ''' Stays Nothing if the service's reply has no matching header element.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.gartania.example/GartaNia/WebService")>  _
        Public GartaNiaSoapHeader As GartaNiaSoapHeader
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.gartania.example/GartaNia/WebService", Order:=0)>  _
        Public ExecuteBatchWithAuthenticationResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GartaNiaSoapHeader As GartaNiaSoapHeader, ByVal ExecuteBatchWithAuthenticationResult As String)
            MyBase.New
            Me.GartaNiaSoapHeader = GartaNiaSoapHeader
            Me.ExecuteBatchWithAuthenticationResult = ExecuteBatchWithAuthenticationResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Single-job counterpart of the batch request. A numeric JobType replaces the Jobs string, and
    ''' Params is the second body member.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="ExecuteWithAuthentication", WrapperNamespace:="http://www.gartania.example/GartaNia/WebService", IsWrapped:=true)>  _
    Public Class ExecuteWithAuthenticationRequest
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.gartania.example/GartaNia/WebService")>  _
        Public GartaNiaSoapHeader As GartaNiaSoapHeader
        
        ''' <summary>
        ''' A value type, so it is always sent. The parameterless constructor leaves it at 0.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.gartania.example/GartaNia/WebService", Order:=0)>  _
        Public JobType As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.gartania.example/GartaNia/WebService", Order:=1)>  _
        Public Params As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GartaNiaSoapHeader As GartaNiaSoapHeader, ByVal JobType As Integer, ByVal Params As String)
            MyBase.New
            Me.GartaNiaSoapHeader = GartaNiaSoapHeader
            Me.JobType = JobType
            Me.Params = Params
        End Sub
    End Class
    
    ''' <summary>
    ''' Response for the single-job operation, with the same header-plus-string layout as the batch
    ''' response.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="ExecuteWithAuthenticationResponse", WrapperNamespace:="http://www.gartania.example/GartaNia/WebService", IsWrapped:=true)>  _
    Public Class ExecuteWithAuthenticationResponse
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://www.gartania.example/GartaNia/WebService")>  _
        Public GartaNiaSoapHeader As GartaNiaSoapHeader
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.gartania.example/GartaNia/WebService", Order:=0)>  _
        Public ExecuteWithAuthenticationResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GartaNiaSoapHeader As GartaNiaSoapHeader, ByVal ExecuteWithAuthenticationResult As String)
            MyBase.New
            Me.GartaNiaSoapHeader = GartaNiaSoapHeader
            Me.ExecuteWithAuthenticationResult = ExecuteWithAuthenticationResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for the atomic-activity operation. It has no header field, so no credentials or SID
    ''' are attached. The body holds the instance id, an optional event number and the serialized
    ''' activity data, in that order.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="ExecuteAtomicActivity", WrapperNamespace:="http://www.gartania.example/GartaNia/WebService", IsWrapped:=true)>  _
    Public Class ExecuteAtomicActivityRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.gartania.example/GartaNia/WebService", Order:=0)>  _
        Public workflowInstanceId As String
        
        ''' <summary>
        ''' IsNullable lets a Nothing value be written as an element marked nil rather than being
        ''' left out, so the element is present either way.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.gartania.example/GartaNia/WebService", Order:=1),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public eventNumber As System.Nullable(Of Integer)
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.gartania.example/GartaNia/WebService", Order:=2)>  _
        Public serializedActivityData As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Takes eventNumber as Nullable, so passing Nothing is allowed and produces the nil
        ''' element described above.
        ''' </summary>
        Public Sub New(ByVal workflowInstanceId As String, ByVal eventNumber As System.Nullable(Of Integer), ByVal serializedActivityData As String)
            MyBase.New
            Me.workflowInstanceId = workflowInstanceId
            Me.eventNumber = eventNumber
            Me.serializedActivityData = serializedActivityData
        End Sub
    End Class
    
    ''' <summary>
    ''' The single result string is the only body member, and there is no header to read back.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="ExecuteAtomicActivityResponse", WrapperNamespace:="http://www.gartania.example/GartaNia/WebService", IsWrapped:=true)>  _
    Public Class ExecuteAtomicActivityResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.gartania.example/GartaNia/WebService", Order:=0)>  _
        Public ExecuteAtomicActivityResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal ExecuteAtomicActivityResult As String)
            MyBase.New
            Me.ExecuteAtomicActivityResult = ExecuteAtomicActivityResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Same three body members and order as the atomic-activity request. Only the wrapper name
    ''' differs, and that name is what selects the log-storing operation.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="StoreActivityLog", WrapperNamespace:="http://www.gartania.example/GartaNia/WebService", IsWrapped:=true)>  _
    Public Class StoreActivityLogRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.gartania.example/GartaNia/WebService", Order:=0)>  _
        Public workflowInstanceId As String
        
        ''' <summary>
        ''' Nullable in the same way as the atomic-activity request, so a log entry can be sent
        ''' without an event number.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.gartania.example/GartaNia/WebService", Order:=1),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public eventNumber As System.Nullable(Of Integer)
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.gartania.example/GartaNia/WebService", Order:=2)>  _
        Public serializedActivityData As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal workflowInstanceId As String, ByVal eventNumber As System.Nullable(Of Integer), ByVal serializedActivityData As String)
            MyBase.New
            Me.workflowInstanceId = workflowInstanceId
            Me.eventNumber = eventNumber
            Me.serializedActivityData = serializedActivityData
        End Sub
    End Class
    
    ''' <summary>
    ''' Response to the log-storing call, carrying only a string result in its wrapper element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="StoreActivityLogResponse", WrapperNamespace:="http://www.gartania.example/GartaNia/WebService", IsWrapped:=true)>  _
    Public Class StoreActivityLogResponse
        
        ''' <summary>
        ''' Stays Nothing when the reply body has no result element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://www.gartania.example/GartaNia/WebService", Order:=0)>  _
        Public StoreActivityLogResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal StoreActivityLogResult As String)
            MyBase.New
            Me.StoreActivityLogResult = StoreActivityLogResult
        End Sub
    End Class
End Namespace
