' Models one numbered version of a workflow: its XOML, rules, code-beside and published files,
' plus child method and property lists. The shared factories check the provider and pass the work
' to provider.WorkflowVersion. A zero id or an empty file name returns Nothing without a lookup.
' The parent Workflow and both child lists load lazily through the instance's Provider on first
' read and are cached afterwards. ClassName is rebuilt from the parent's GUID and Version on every
' read, and every file-name property derives from it. ToXml and FromXml carry ids, version,
' publish flag, file name, byte arrays and creator id as attributes, and they leave out byte
' arrays that are Nothing.
Namespace Model.Workflow

    Public Class WorkflowVersion
        Inherits GartaNiaObject

#Region "Primitive properties"

        ''' <summary>
        ''' Zero means not saved yet. LoadById returns Nothing for zero, and the child lists query
        ''' the provider only when this is above zero.
        ''' </summary>
        Private _WorkflowVersionId As Integer

        ''' <summary>
        ''' Key of the parent workflow, used by the lazy Workflow getter to load it.
        ''' </summary>
        Private _WorkflowId As Integer

        ''' <summary>
        ''' Cached parent, filled on the first Workflow read or by the setter. Changing WorkflowId
        ''' later does not clear it.
        ''' </summary>
        Private _Workflow As Workflow

        ''' <summary>
        ''' Number within the workflow. It becomes part of ClassName and so of every derived file
        ''' name.
        ''' </summary>
        Private _Version As Integer

        Private _XomlFile As Byte()

        Private _Published As Boolean

        Private _PublishedFile As Byte()

        ''' <summary>
        ''' The PublishedFileName setter stores any length, so callers have to apply this limit
        ''' themselves.
        ''' </summary>
        Public Const PublishedFileNameMaxLength As Integer = 500
        Private _PublishedFileName As String

        Public Const GUIDMaxLength As Integer = 50
        ''' <summary>
        ''' Reached through the GUID property, but ToXml does not write it and FromXml does not read
        ''' it.
        ''' </summary>
        Private _GUID As String

        Private _RulesFile As Byte()

        Private _CodeBesideFile As Byte()

        Private _CodeBesidePartialFile As Byte()

        ''' <summary>
        ''' Overwritten on every ClassName read, so it only holds the last computed value.
        ''' </summary>
        Private _ClassName As String

#End Region

#Region "Child properties"

        ''' <summary>
        ''' Stays Nothing until WorkflowVersionMethods is first read, then holds either the loaded
        ''' list or a new empty one.
        ''' </summary>
        Private _WorkflowVersionMethods As GartaNiaObjectList(Of WorkflowVersionMethod)

        Private _WorkflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty)
#End Region

#Region "Original values"

        ''' <summary>
        ''' Created_LocalTime treats this as UTC, converting to local time on read and back to UTC
        ''' on write.
        ''' </summary>
        Private _Created As DateTime

        ''' <summary>
        ''' Written by ToXml, and read back by FromXml only when the attribute is present.
        ''' </summary>
        Private _CreatedById As Integer

#End Region


#Region "Private constructors"
        ''' <summary>
        ''' FromXml calls this constructor directly, and Create reaches it after its null check.
        ''' WasCorrupted starts out False.
        ''' </summary>
        Private Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            WasCorrupted = False
        End Sub
#End Region

#Region "Factory methods"

        ''' <summary>
        ''' Returns an unsaved version with id zero. A missing provider is rejected here because
        ''' later lazy loads and Save depend on it.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As WorkflowVersion
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New WorkflowVersion(provider)
        End Function

        ''' <summary>
        ''' Uses the provider argument rather than the object's own Provider. The id returned by the
        ''' provider is stored on the object before it is returned, so the child-list getters can
        ''' use it afterwards.
        ''' </summary>
        Public Shared Function Save(provider As Provider, workflowVersion As WorkflowVersion) As Integer
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            workflowVersion.WorkflowVersionId = provider.WorkflowVersion.Save(workflowVersion)
            Return workflowVersion.WorkflowVersionId
        End Function

        Public Overrides Sub Reload()

        End Sub

        ''' <summary>
        ''' Uses the Provider given at construction and stores the returned id on this object, so a
        ''' new record picks up its assigned id.
        ''' </summary>
        Public Function Save() As Integer
            WorkflowVersionId = Provider.WorkflowVersion.Save(Me)
            Return WorkflowVersionId
        End Function

        ''' <summary>
        ''' Zero short-circuits to Nothing without calling the provider. Negative ids are still
        ''' passed through.
        ''' </summary>
        Public Shared Function LoadById(provider As Provider, workflowVersionId As Integer) As WorkflowVersion
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If workflowVersionId = 0 Then
                Return Nothing
            End If
            Return provider.WorkflowVersion.LoadById(workflowVersionId)
        End Function

        ''' <summary>
        ''' Both Nothing and the empty string return Nothing without calling the provider.
        ''' </summary>
        Public Shared Function LoadByPublishedFileName(provider As Provider, publishedFileName As String) As WorkflowVersion
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If String.IsNullOrEmpty(publishedFileName) Then
                Return Nothing
            End If
            Return provider.WorkflowVersion.LoadByPublishedFileName(publishedFileName)
        End Function

        ''' <summary>
        ''' No zero guard here, so every id, zero included, reaches the provider.
        ''' </summary>
        Public Shared Sub Delete(provider As Provider, workflowVersionId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            provider.WorkflowVersion.Delete(workflowVersionId)
        End Sub

        ''' <summary>
        ''' Zero returns Nothing. How "latest" is chosen is decided entirely by
        ''' provider.WorkflowVersion.
        ''' </summary>
        Public Shared Function LoadLatestVersion(provider As Provider, workflowId As Integer) As WorkflowVersion
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If workflowId = 0 Then
                Return Nothing
            End If
            Return provider.WorkflowVersion.LoadLatestVersion(workflowId)
        End Function

        ''' <summary>
        ''' Same zero guard as LoadLatestVersion. The published filter lives in the provider call.
        ''' </summary>
        Public Shared Function LoadLatestPublishedVersion(provider As Provider, workflowId As Integer) As WorkflowVersion
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If workflowId = 0 Then
                Return Nothing
            End If
            Return provider.WorkflowVersion.LoadLatestPublishedVersion(workflowId)
        End Function

        ''' <summary>
        ''' Zero returns Nothing rather than an empty list, so callers have to test for Nothing
        ''' before iterating.
        ''' </summary>
        Public Shared Function LoadByWorkflowId(provider As Provider, workflowId As Integer) As GartaNiaObjectList(Of WorkflowVersion)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If workflowId = 0 Then
                Return Nothing
            End If
            Return provider.WorkflowVersion.LoadByWorkflowId(workflowId)
        End Function
#End Region

#Region "Clone"
        ''' <summary>
        ''' Shadows, so a call through a GartaNiaObject reference reaches the base Clone; the cast
        ''' assumes the base returns this type.
        ''' </summary>
        Public Shadows Function Clone() As WorkflowVersion
            Return DirectCast(MyBase.Clone(), WorkflowVersion)
        End Function
#End Region

#Region "Serialization to XML"

        ''' <summary>
        ''' Starts from the element the base builds under parentElement and adds attributes to it.
        ''' Byte arrays that are Nothing are skipped, and FromXml then leaves those fields Nothing
        ''' because it only reads attributes that are present.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As System.Xml.XmlElement
            currentElement = MyBase.ToXml(parentElement)
            SetAttribute(currentElement, "workflowVersionId", _WorkflowVersionId)
            SetAttribute(currentElement, "workflowId", _WorkflowId)
            SetAttribute(currentElement, "version", _Version)
            If _XomlFile IsNot Nothing Then
                SetAttribute(currentElement, "xomlFile", _XomlFile)
            End If
            SetAttribute(currentElement, "published", _Published)
            If _PublishedFile IsNot Nothing Then
                SetAttribute(currentElement, "publishedFile", _PublishedFile)
            End If
            SetAttribute(currentElement, "publishedFileName", _PublishedFileName)

            If _RulesFile IsNot Nothing Then
                SetAttribute(currentElement, "rulesFile", _RulesFile)
            End If

            If _CodeBesideFile IsNot Nothing Then
                SetAttribute(currentElement, "codeBesideFile", _CodeBesideFile)
            End If

            If _CodeBesidePartialFile IsNot Nothing Then
                SetAttribute(currentElement, "codeBesidePartialFile", _CodeBesidePartialFile)
            End If

            ' Created is not written, only the creator id, so an object read back gets the default
            ' Created.
            SetAttribute(currentElement, "createdById", _CreatedById)
            Return currentElement
        End Function

        ''' <summary>
        ''' Fills private fields directly, bypassing the setters. The byte arrays and createdById
        ''' are read only when their attribute exists; the integers, the boolean and the file name
        ''' are always read. GUID and Created keep their defaults.
        ''' </summary>
        Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WorkflowVersion
            ' The match is on the exact type name. For example, an element named
            ' WorkflowVersionMethod throws ArgumentException naming both the expected and the
            ' actual tag.
            If currentElement.Name <> GetType(WorkflowVersion).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WorkflowVersion).Name, currentElement.Name))
            End If
            Dim workflowVersion As New WorkflowVersion(provider)
            With workflowVersion
                ._WorkflowVersionId = SerializableObject.GetInteger(currentElement, "workflowVersionId")
                ._WorkflowId = SerializableObject.GetInteger(currentElement, "workflowId")
                ._Version = SerializableObject.GetInteger(currentElement, "version")
                If currentElement.Attributes("xomlFile") IsNot Nothing Then
                    ._XomlFile = SerializableObject.GetByteArray(currentElement, "xomlFile")
                End If
                ._Published = SerializableObject.GetBoolean(currentElement, "published")
                If currentElement.Attributes("publishedFile") IsNot Nothing Then
                    ._PublishedFile = SerializableObject.GetByteArray(currentElement, "publishedFile")
                End If
                ._PublishedFileName = SerializableObject.GetString(currentElement, "publishedFileName")
                If currentElement.Attributes("rulesFile") IsNot Nothing Then
                    ._RulesFile = SerializableObject.GetByteArray(currentElement, "rulesFile")
                End If
                If currentElement.Attributes("codeBesideFile") IsNot Nothing Then
                    ._CodeBesideFile = SerializableObject.GetByteArray(currentElement, "codeBesideFile")
                End If
                If currentElement.Attributes("codeBesidePartialFile") IsNot Nothing Then
                    ._CodeBesidePartialFile = SerializableObject.GetByteArray(currentElement, "codeBesidePartialFile")
                End If
                If currentElement.Attributes("createdById") IsNot Nothing Then
                    ' Goes through the property setter, unlike the other fields; the result is the
                    ' same because the setter only stores the value.
                    .CreatedById = SerializableObject.GetInteger(currentElement, "createdById")
                End If
            End With
            Return workflowVersion
        End Function
#End Region

#Region "Properties"

        Public Property WorkflowVersionId As Integer
            Get
                Return _WorkflowVersionId
            End Get
            Set(value As Integer)
                _WorkflowVersionId = value
            End Set
        End Property

        Public Property WorkflowId As Integer
            Get
                Return _WorkflowId
            End Get
            Set(value As Integer)
                _WorkflowId = value
            End Set
        End Property

        ''' <summary>
        ''' On first read, loads the parent by WorkflowId through the instance Provider and passes
        ''' False as the third argument. A non-Nothing result is cached. A Nothing result leaves the
        ''' cache empty, so the next read tries the load again.
        ''' </summary>
        Public Property Workflow As Workflow
            Get
                If _Workflow Is Nothing Then
                    _Workflow = Workflow.LoadById(Provider, _WorkflowId, False)
                End If
                Return _Workflow
            End Get
            Set(value As Workflow)
                _Workflow = value
            End Set
        End Property

        Public Property Version As Integer
            Get
                Return _Version
            End Get
            Set(value As Integer)
                _Version = value
            End Set
        End Property

        Public Property XomlFile As Byte()
            Get
                Return _XomlFile
            End Get
            Set(value As Byte())
                _XomlFile = value
            End Set
        End Property

        Public Property Published As Boolean
            Get
                Return _Published
            End Get
            Set(value As Boolean)
                _Published = value
            End Set
        End Property

        Public Property PublishedFile As Byte()
            Get
                Return _PublishedFile
            End Get
            Set(value As Byte())
                _PublishedFile = value
            End Set
        End Property

        Public Property PublishedFileName As String
            Get
                Return _PublishedFileName
            End Get
            Set(value As String)
                _PublishedFileName = value
            End Set
        End Property

        Public Property GUID As String
            Get
                Return _GUID
            End Get
            Set(value As String)
                _GUID = value
            End Set
        End Property

        Public Property RulesFile As Byte()
            Get
                Return _RulesFile
            End Get
            Set(value As Byte())
                _RulesFile = value
            End Set
        End Property

        Public Property CodeBesideFile As Byte()
            Get
                Return _CodeBesideFile
            End Get
            Set(value As Byte())
                _CodeBesideFile = value
            End Set
        End Property

        Public Property CodeBesidePartialFile As Byte()
            Get
                Return _CodeBesidePartialFile
            End Get
            Set(value As Byte())
                _CodeBesidePartialFile = value
            End Set
        End Property

        ''' <summary>
        ''' Recomputed on each read. For example, a parent GUID of abc with Version 3 gives
        ''' Workflow_abc_build3. A read can trigger the lazy Workflow load, and it throws if that
        ''' load yields Nothing.
        ''' </summary>
        Public ReadOnly Property ClassName As String
            Get
                _ClassName = String.Format("Workflow_{0}_build{1}", Workflow.GUID, Version.ToString())
                Return _ClassName
            End Get
        End Property

        ''' <summary>
        ''' This property and the three below append an extension to ClassName: for the example
        ''' above, Workflow_abc_build3.rules, .xoml, .dll and .cs. Each read recomputes ClassName.
        ''' </summary>
        Public ReadOnly Property RulesFileName As String
            Get
                Return String.Format("{0}.rules", ClassName)
            End Get
        End Property

        Public ReadOnly Property XomlFileName As String
            Get
                Return String.Format("{0}.xoml", ClassName)
            End Get
        End Property

        Public ReadOnly Property AssemblyFileName As String
            Get
                Return String.Format("{0}.dll", ClassName)
            End Get
        End Property

        Public ReadOnly Property CodeBesideFileName As String
            Get
                Return String.Format("{0}.cs", ClassName)
            End Get
        End Property

        ''' <summary>
        ''' An unsaved version, whose id is not above zero, gets a new empty list instead of a
        ''' provider query. The list is then cached, so a later Save that assigns an id does not
        ''' reload it.
        ''' </summary>
        Public ReadOnly Property WorkflowVersionMethods As GartaNiaObjectList(Of WorkflowVersionMethod)
            Get
                If _WorkflowVersionMethods Is Nothing Then
                    If WorkflowVersionId > 0 Then
                        _WorkflowVersionMethods = WorkflowVersionMethod.LoadByWorkflowVersionId(Provider, WorkflowVersionId)
                    Else
                        _WorkflowVersionMethods = New GartaNiaObjectList(Of WorkflowVersionMethod)
                    End If
                End If
                Return _WorkflowVersionMethods
            End Get
        End Property


        ''' <summary>
        ''' Same lazy rule as WorkflowVersionMethods: a provider load when the id is above zero,
        ''' otherwise a new empty list, and the list is cached either way.
        ''' </summary>
        Public ReadOnly Property WorkflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty)
            Get
                If _WorkflowVersionProperties Is Nothing Then
                    If WorkflowVersionId > 0 Then
                        _WorkflowVersionProperties = WorkflowVersionProperty.LoadByWorkflowVersionId(Provider, WorkflowVersionId)
                    Else
                        _WorkflowVersionProperties = New GartaNiaObjectList(Of WorkflowVersionProperty)
                    End If
                End If
                Return _WorkflowVersionProperties
            End Get
        End Property

        Public Property Created As DateTime
            Get
                Return _Created
            End Get
            Set(value As DateTime)
                _Created = value
            End Set
        End Property
        ''' <summary>
        ''' For example, a local 10:00 at UTC+2 is stored as 08:00. A value whose Kind is already
        ''' Utc is stored unchanged by ToUniversalTime.
        ''' </summary>
        Public Property Created_LocalTime As DateTime
            Get
                Return Created.ToLocalTime()
            End Get
            Set(value As DateTime)
                Created = value.ToUniversalTime()
            End Set
        End Property
        Public Property CreatedById As Integer
            Get
                Return _CreatedById
            End Get
            Set(value As Integer)
                _CreatedById = value
            End Set
        End Property

        Private _WasCorrupted As Boolean
        ''' <summary>
        ''' Set False by the constructor, and nothing in this class ever sets it True.
        ''' </summary>
        Public Property WasCorrupted As Boolean
            Get
                Return _WasCorrupted
            End Get
            Set(value As Boolean)
                _WasCorrupted = value
            End Set
        End Property

#End Region

    End Class
End Namespace
