' Supports an XML Web Services (System.Web.Services) SOAP proxy with a header class that carries
' session identity on each call. Each asynchronous operation also gets a completed-event argument
' class and a matching handler delegate. Each argument object is built from the raw results array
' plus the error, the cancellation flag and the caller's state. Each delegate is the handler
' signature for one operation's completion event and receives the matching argument class.
' Handlers read Result, which first rethrows any recorded failure and then casts the first results
' slot to the operation's return type: a String everywhere except MarkInstanceAsCompleted, which
' returns a Boolean.
Option Strict On
Option Explicit On


Namespace GartaniaWebServiceReference
    
    ''' <summary>
    ''' SOAP header sent with every call from the generated service proxy, carrying the caller's
    ''' session identity to the server.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.gartania.dk/GartaNia/Service"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.gartania.dk/GartaNia/Service", IsNullable:=false)>  _
    Public Class GartaNiaSoapHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Backing field for InstanceGUID; GetWebService fills it with the current session's Guid
        ''' as a string.
        ''' </summary>
        Private instanceGUIDField As String
        
        ''' <summary>
        ''' Backing field for InstanceTouch; as a Boolean it starts False, and the XmlSerializer
        ''' writes it out every time, so the header always carries an explicit true or false.
        ''' </summary>
        Private instanceTouchField As Boolean
        
        ''' <summary>
        ''' Receives any XML attributes on the header element that have no matching property, so
        ''' they survive deserialization.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        '''<remarks/>
        Public Property InstanceGUID() As String
            Get
                ' Returns Nothing until a value is assigned, and in that case the XmlSerializer
                ' leaves the InstanceGUID element out of the header.
                Return Me.instanceGUIDField
            End Get
            Set
                ' Stored without checks, so an empty or malformed string is sent to the server
                ' unchanged.
                Me.instanceGUIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property InstanceTouch() As Boolean
            Get
                Return Me.instanceTouchField
            End Get
            Set
                ' Assignment only sets the field; the new value takes effect the next time the
                ' header is serialized.
                Me.instanceTouchField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                ' Nothing when the header carried no unmatched attributes, so callers should test
                ' for Nothing before looping over it.
                Return Me.anyAttrField
            End Get
            Set
                ' The array is stored by reference, so later edits to the caller's array also
                ' change what this header serializes.
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Completion data for the asynchronous ExecuteBatch call; the server's return value sits in
    ''' the first results slot.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ExecuteBatchCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the raw reply values in call order; slot 0 is the operation's return value that
        ''' Result exposes.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend because only the generated proxy builds these; results comes straight from the
        ''' finished SOAP call.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps the error, the cancellation flag and the caller state that
            ' RaiseExceptionIfNecessary and UserState rely on.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the caller's array itself rather than a copy.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws when the call failed or was cancelled, so reading Result after an error
                ' never returns a stale value.
                Me.RaiseExceptionIfNecessary
                ' Option Strict needs the explicit cast; a Nothing return yields Nothing rather
                ' than an exception.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ExecuteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same layout as the batch class: slot 0 carries the return value of Execute.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Receives the same four values as every completed-argument class here; only the type of
        ''' Result differs between them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' When Error is set this throws a TargetInvocationException that wraps it, and
                ' when Cancelled is true it throws an InvalidOperationException, so check those
                ' properties first to avoid a throw.
                Me.RaiseExceptionIfNecessary
                ' An empty results array would raise IndexOutOfRangeException here, since slot 0
                ' is read without a length check.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ClientLocationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' One-element reply: the client location string lives at index 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Passing a non-null exception or cancelled = True makes every later read of Result
            ' throw.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns Nothing if the reply slot holds no value, so callers must allow for a
                ' missing location.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetPersistanceDBConnectionStringCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 carries the connection string returned by GetPersistanceDBConnectionString.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Handlers should inspect Error and Cancelled, kept by the base class, before reading
            ' Result.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Rethrows here, so a failed lookup reaches the handler as an exception rather
                ' than as a returned string.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ReloadGartaNiaDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the string that ReloadGartaNiaData returned.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array reference is kept as passed; nothing here checks its length or contents.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Reading Result after a cancelled reload throws InvalidOperationException, so
                ' handlers should test Cancelled first.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetWorkflowVersionWrapperCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the string answer for the assembly name that was sent.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Same guard as the other Result getters: nothing is read from results once an
                ' error or cancellation is recorded.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class MarkInstanceAsCompletedCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the Boolean reply as an Object, so Result has to convert it back.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Unlike in the String getters, a failure here cannot fall through to a False
                ' value, because the throw happens before the cast.
                Me.RaiseExceptionIfNecessary
                ' Casting a missing value to Boolean gives False, so a Nothing reply reads as not
                ' completed.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ExecuteAtomicActivityCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the string reply of ExecuteAtomicActivity.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws on error or cancellation before results is touched, so a handler that
                ' catches exceptions here need not also check Error.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class StoreActivityLogCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the string reply of StoreActivityLog.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' A failed log store first becomes visible to the handler here, as an exception.
                Me.RaiseExceptionIfNecessary
                ' Returns the cast reply as is, so an empty string and Nothing both pass to the
                ' handler unchanged.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ExecuteCompletedEventHandler(ByVal sender As Object, ByVal e As ExecuteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ExecuteBatchCompletedEventHandler(ByVal sender As Object, ByVal e As ExecuteBatchCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ClientLocationCompletedEventHandler(ByVal sender As Object, ByVal e As ClientLocationCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetPersistanceDBConnectionStringCompletedEventHandler(ByVal sender As Object, ByVal e As GetPersistanceDBConnectionStringCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ReloadGartaNiaDataCompletedEventHandler(ByVal sender As Object, ByVal e As ReloadGartaNiaDataCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetWorkflowVersionWrapperCompletedEventHandler(ByVal sender As Object, ByVal e As GetWorkflowVersionWrapperCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub MarkInstanceAsCompletedCompletedEventHandler(ByVal sender As Object, ByVal e As MarkInstanceAsCompletedCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ExecuteAtomicActivityCompletedEventHandler(ByVal sender As Object, ByVal e As ExecuteAtomicActivityCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub StoreActivityLogCompletedEventHandler(ByVal sender As Object, ByVal e As StoreActivityLogCompletedEventArgs)
End Namespace
