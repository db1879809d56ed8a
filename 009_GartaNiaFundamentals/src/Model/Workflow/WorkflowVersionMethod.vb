' Holds one named method body that belongs to a workflow version, with change and edit flags that
' callers set. The shared factories check the provider and pass saving, loading by version id and
' deleting to provider.WorkflowVersionMethod. The instance Save and Delete use the Provider the
' object was built with. ToXml and FromXml carry the id, version id, name and body as XML
' attributes.
Namespace Model.Workflow

    Public Class WorkflowVersionMethod
        Inherits GartaNiaObject

#Region "Primitive properties"

        Private _WorkflowVersionMethodId As Integer

        ''' <summary>
        ''' Plain reference that is never loaded lazily and is not kept in step with
        ''' _WorkflowVersionId. ToXml does not serialize it.
        ''' </summary>
        Private _WorkflowVersion As WorkflowVersion

        ''' <summary>
        ''' The link that XML and the provider queries use; the WorkflowVersion object reference is
        ''' not involved.
        ''' </summary>
        Private _WorkflowVersionId As Integer

        ''' <summary>
        ''' The MethodName setter stores any length, so this limit has to be applied by callers.
        ''' </summary>
        Public Const MethodNameMaxLength As Integer = 200
        Private _MethodName As String

        Private _Body As String


#End Region

        Public Property WorkflowVersionMethodId As Integer
            Get
                Return _WorkflowVersionMethodId
            End Get
            Set(value As Integer)
                _WorkflowVersionMethodId = value
            End Set
        End Property
        Public Property WorkflowVersion As WorkflowVersion
            Get
                Return _WorkflowVersion
            End Get
            Set(value As WorkflowVersion)
                _WorkflowVersion = value
            End Set
        End Property

        Public Property WorkflowVersionId As Integer
            Get
                Return _WorkflowVersionId
            End Get
            Set(ByVal value As Integer)
                _WorkflowVersionId = value
            End Set
        End Property

        Public Property MethodName As String
            Get
                Return _MethodName
            End Get
            Set(value As String)
                _MethodName = value
            End Set
        End Property
        Public Property Body As String
            Get
                Return _Body
            End Get
            Set(value As String)
                _Body = value
            End Set
        End Property



        ''' <summary>
        ''' Both flags start False and change only through their setters. Neither Save nor Delete
        ''' resets them.
        ''' </summary>
        Private _IsChanged As Boolean = False, _IsEdited As Boolean = False

#Region "Change detection"
        Public Property IsChanged As Boolean
            Get
                Return _IsChanged
            End Get
            Set(ByVal value As Boolean)
                _IsChanged = value
            End Set
        End Property
        Public Property IsEdited As Boolean
            Get
                Return _IsEdited
            End Get
            Set(ByVal value As Boolean)
                _IsEdited = value
            End Set
        End Property
#End Region

#Region "Private constructors"
        ''' <summary>
        ''' Private, so outside code gets instances only from Create or FromXml.
        ''' </summary>
        Private Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub
#End Region

#Region "Factory methods"

        Public Overrides Sub Reload()

        End Sub


#End Region


#Region "Clone"
        ''' <summary>
        ''' Shadows, so a call through a GartaNiaObject reference gets the base Clone.
        ''' </summary>
        Public Shadows Function Clone() As WorkflowVersionMethod
            Return DirectCast(MyBase.Clone(), WorkflowVersionMethod)
        End Function
#End Region


        ''' <summary>
        ''' The brackets only escape the identifier; the factory rejects a missing provider and
        ''' returns an unsaved method with id zero.
        ''' </summary>
        Public Shared Function [Create](ByVal provider As Provider) As WorkflowVersionMethod
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New WorkflowVersionMethod(provider)
        End Function

        ''' <summary>
        ''' Unlike the instance Save, the id from the provider is only returned and not stored on
        ''' the object, so the caller has to assign it if it is needed later.
        ''' </summary>
        Public Shared Function Save(provider As Provider, workflowVersionMethod As WorkflowVersionMethod) As Integer
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.WorkflowVersionMethod.Save(workflowVersionMethod)
        End Function

        ''' <summary>
        ''' Stores the provider's returned id on this object before returning it, so a following
        ''' Delete uses the saved id.
        ''' </summary>
        Public Function Save() As Integer
            WorkflowVersionMethodId = Provider.WorkflowVersionMethod.Save(Me)
            Return WorkflowVersionMethodId
        End Function

        ''' <summary>
        ''' No zero guard, unlike WorkflowVersion.LoadById, so a zero id goes straight to the
        ''' provider.
        ''' </summary>
        Public Shared Function LoadByWorkflowVersionId(provider As Provider, workflowVersionId As Integer) As GartaNiaObjectList(Of WorkflowVersionMethod)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.WorkflowVersionMethod.LoadByWorkflowVersionId(workflowVersionId)
        End Function

        Public Shared Sub Delete(provider As Provider, workflowVersionMethodId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.WorkflowVersionMethod.Delete(workflowVersionMethodId)
        End Sub


        ''' <summary>
        ''' Deletes by the current id, so an object that was never saved passes zero to the
        ''' provider.
        ''' </summary>
        Public Sub Delete()
            Provider.WorkflowVersionMethod.Delete(WorkflowVersionMethodId)
        End Sub

#Region "Serialization to XML"

        ''' <summary>
        ''' Adds four attributes to the element the base creates. The WorkflowVersion reference is
        ''' not written.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As System.Xml.XmlElement
            currentElement = MyBase.ToXml(parentElement)
            SetAttribute(currentElement, "workflowVersionMethodId", _WorkflowVersionMethodId)
            SetAttribute(currentElement, "workflowVersionId", _WorkflowVersionId)
            SetAttribute(currentElement, "methodName", _MethodName)
            SetAttribute(currentElement, "body", _Body)
            Return currentElement
        End Function

        ''' <summary>
        ''' After the exact tag-name check, the object initializer sets the private fields directly.
        ''' All four attributes are read unconditionally.
        ''' </summary>
        Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WorkflowVersionMethod
            If currentElement.Name <> GetType(WorkflowVersionMethod).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WorkflowVersionMethod).Name, currentElement.Name))
            End If
            Return New WorkflowVersionMethod(provider) With {
                ._WorkflowVersionMethodId = SerializableObject.GetInteger(currentElement, "workflowVersionMethodId"),
                ._WorkflowVersionId = SerializableObject.GetInteger(currentElement, "workflowVersionId"),
                ._MethodName = SerializableObject.GetString(currentElement, "methodName"),
                ._Body = SerializableObject.GetString(currentElement, "body")
            }
        End Function
#End Region

    End Class

End Namespace
