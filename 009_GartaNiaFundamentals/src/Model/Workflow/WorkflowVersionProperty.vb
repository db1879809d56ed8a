' Describes one typed property of a workflow version, made up of a name and a
' WorkflowPropertyDataTypes value. Persistence goes through provider.WorkflowVersionProperty,
' either from the shared factories with an explicit provider or from the instance's own Provider.
' In XML the data type is stored as its integer value. The helpers derive a lower-cased property
' name and an underscore-prefixed field name, and they compare names by lower-casing both sides.
Namespace Model.Workflow

    Public Class WorkflowVersionProperty
        Inherits GartaNiaObject

#Region "Primitive properties"

        Private _WorkflowVersionPropertyId As Integer

        ''' <summary>
        ''' The link used in XML and by LoadByWorkflowVersionId. It is not kept in step with the
        ''' WorkflowVersion reference.
        ''' </summary>
        Private _WorkflowVersionId As Integer

        ''' <summary>
        ''' Plain back-reference that is never loaded lazily and is not serialized.
        ''' </summary>
        Private _WorkflowVersion As WorkflowVersion

        ''' <summary>
        ''' The Name setter stores any length, so callers have to apply this limit.
        ''' </summary>
        Public Const NameMaxLength As Integer = 200
        Private _Name As String

        ''' <summary>
        ''' Stored in XML as its integer value, so renumbering enum members changes how previously
        ''' written XML reads back.
        ''' </summary>
        Private _DataType As Enums.WorkflowPropertyDataTypes

#End Region

        Public Property WorkflowVersionPropertyId As Integer
            Get
                Return _WorkflowVersionPropertyId
            End Get
            Set(value As Integer)
                _WorkflowVersionPropertyId = value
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
        Public Property WorkflowVersion As WorkflowVersion
            Get
                Return _WorkflowVersion
            End Get
            Set(value As WorkflowVersion)
                _WorkflowVersion = value
            End Set
        End Property

        Public Property Name As String
            Get
                Return _Name
            End Get
            Set(value As String)
                _Name = value
            End Set
        End Property

        Public Property DataType As Enums.WorkflowPropertyDataTypes
            Get
                Return _DataType
            End Get
            Set(value As Enums.WorkflowPropertyDataTypes)
                _DataType = value
            End Set
        End Property

        ''' <summary>
        ''' Label produced by EnumValueToLabel for the current DataType, computed on each read.
        ''' </summary>
        Public ReadOnly Property DataTypeName As String
            Get
                Return EnumValueToLabel.EnumValueToString(DataType)
            End Get
        End Property

        ''' <summary>
        ''' Both flags start False, and only callers change them through the setters. Save and
        ''' Delete leave them alone.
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
        ''' Private, so instances come only from Create or FromXml.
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
        Public Shadows Function Clone() As WorkflowVersionProperty
            Return DirectCast(MyBase.Clone(), WorkflowVersionProperty)
        End Function
#End Region


        ''' <summary>
        ''' Rejects a missing provider and returns an unsaved property with id zero.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As WorkflowVersionProperty
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return New WorkflowVersionProperty(provider)
        End Function

        ''' <summary>
        ''' Returns the provider's id without storing it on the object, unlike the instance Save.
        ''' </summary>
        Public Shared Function Save(provider As Provider, workflowVersionProperty As WorkflowVersionProperty) As Integer
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.WorkflowVersionProperty.Save(workflowVersionProperty)
        End Function

        ''' <summary>
        ''' Stores the returned id on this object first, so a following Delete targets the saved
        ''' record.
        ''' </summary>
        Public Function Save() As Integer
            WorkflowVersionPropertyId = Provider.WorkflowVersionProperty.Save(Me)
            Return WorkflowVersionPropertyId
        End Function

        ''' <summary>
        ''' No zero guard, so every id, zero included, reaches the provider.
        ''' </summary>
        Public Shared Function LoadByWorkflowVersionId(provider As Provider, workflowVersionId As Integer) As GartaNiaObjectList(Of WorkflowVersionProperty)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.WorkflowVersionProperty.LoadByWorkflowVersionId(workflowVersionId)
        End Function

        Public Shared Sub Delete(provider As Provider, workflowVersionPropertyId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            provider.WorkflowVersionProperty.Delete(workflowVersionPropertyId)
        End Sub


        ''' <summary>
        ''' Deletes by the current id, so an object that was never saved passes zero.
        ''' </summary>
        Public Sub Delete()
            Provider.WorkflowVersionProperty.Delete(WorkflowVersionPropertyId)
        End Sub

#Region "XML serialization"

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As System.Xml.XmlElement
            currentElement = MyBase.ToXml(parentElement)
            SetAttribute(currentElement, "workflowVersionPropertyId", _WorkflowVersionPropertyId)
            SetAttribute(currentElement, "workflowVersionId", _WorkflowVersionId)
            SetAttribute(currentElement, "name", _Name)
            ' CInt writes the enum's underlying number rather than its name.
            SetAttribute(currentElement, "dataType", CInt(_DataType))
            Return currentElement
        End Function

        Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WorkflowVersionProperty
            If currentElement.Name <> GetType(WorkflowVersionProperty).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WorkflowVersionProperty).Name, currentElement.Name))
            End If
            Dim workflowVersionProperty As New WorkflowVersionProperty(provider)
            With workflowVersionProperty
                ._WorkflowVersionPropertyId = SerializableObject.GetInteger(currentElement, "workflowVersionPropertyId")
                ._WorkflowVersionId = SerializableObject.GetInteger(currentElement, "workflowVersionId")
                ._Name = SerializableObject.GetString(currentElement, "name")
                ' CType does not check that the number is a defined member, so an unknown integer
                ' becomes an unnamed enum value.
                ._DataType = CType(SerializableObject.GetInteger(currentElement, "dataType"), Enums.WorkflowPropertyDataTypes)
            End With
            Return workflowVersionProperty
        End Function
#End Region

#Region "Helpers"
        ''' <summary>
        ''' Applies the shared overload to this object's Name.
        ''' </summary>
        Public Function GetWorkflowPropertyName() As String
            Return GetWorkflowPropertyName(Name)
        End Function

        ''' <summary>
        ''' The parameterless ToLower follows the current culture's casing rules, and a Nothing name
        ''' throws.
        ''' </summary>
        Public Shared Function GetWorkflowPropertyName(name As String) As String
            Return name.ToLower()
        End Function

        ''' <summary>
        ''' For example, a Name of OrderTotal gives _ordertotal. Throws when Name is Nothing.
        ''' </summary>
        Public Function GetWorkflowFieldName() As String
            Return "_" & Name.ToLower()
        End Function

        ''' <summary>
        ''' Case-insensitive because both sides are lower-cased: with Name OrderTotal,
        ''' IsNameEqualTo("ORDERTOTAL") is True.
        ''' </summary>
        Public Function IsNameEqualTo(ByVal name As String) As Boolean
            Return GetWorkflowPropertyName() = GetWorkflowPropertyName(name)
        End Function
#End Region

    End Class

End Namespace
