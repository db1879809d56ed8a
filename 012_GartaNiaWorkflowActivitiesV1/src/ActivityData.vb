' Serializes and restores workflow activity payloads as XML with DataContractSerializer.
' ActivityData holds the fields shared by the activity payloads, and its Serialize writes any
' IActivityData under its runtime type. Its Deserialize first passes the text through
' TransformLegacyXml, which inlines z:Id/z:Ref object references and flattens list internals, then
' picks the concrete type from the root element's local name. Three result classes (SQL, web
' request, external program) each carry their own Serialize/Deserialize pair with default reader
' and writer settings and no reference rewriting.
Imports System.IO
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Workflow.Activities
Imports System.Runtime.Serialization
Imports System.Text
Imports System.Xml
Imports GartaNia

''' <summary>
''' The KnownType list lets a serializer built for ActivityData accept any of these derived
''' payloads, and it is repeated in Deserialize's knownTypes array and typeMap, so a new payload
''' type must be added in all three places.
''' </summary>
<Serializable()>
<KnownType(GetType(AssignTaxonomyActivityData))>
<KnownType(GetType(CreateArchiveCabinetData))>
<KnownType(GetType(CreateAttachmentWithContentActivityData))>
<KnownType(GetType(CreateDepartmentData))>
<KnownType(GetType(CreateDocumentFromTemplateActivityData))>
<KnownType(GetType(CreateFileActivityData))>
<KnownType(GetType(CreateTaskForUserActivityData))>
<KnownType(GetType(DeleteDocumentActivityData))>
<KnownType(GetType(DeleteDocumentVersionHistoryData))>
<KnownType(GetType(ExecuteSqlActivityData))>
<KnownType(GetType(ExecuteWebRequestActivityData))>
<KnownType(GetType(ExternalProgramActivityData))>
<KnownType(GetType(ExternalPublishActivityData))>
<KnownType(GetType(LogEventActivityData))>
<KnownType(GetType(LogEventOnServerActivityData))>
<KnownType(GetType(MoveArchiveCabinetData))>
<KnownType(GetType(MoveDepartmentData))>
<KnownType(GetType(MoveDocumentActivityData))>
<KnownType(GetType(MoveFileActivityData))>
<KnownType(GetType(MoveFormActivityData))>
<KnownType(GetType(PublishDocumentActivityData))>
<KnownType(GetType(ReadDocumentContentActivityData))>
<KnownType(GetType(RemergeDocumentActivityData))>
<KnownType(GetType(SendDocumentByEmailActivityData))>
<KnownType(GetType(SendEmailActivityData))>
<KnownType(GetType(SendFormActivityData))>
<KnownType(GetType(SetMetaFormFieldsActivityData))>
<KnownType(GetType(SignDocumentActivityData))>
<KnownType(GetType(StartWorkflowActivityData))>
<DataContract>
Public Class ActivityData
    Implements IActivityData

    ''' <summary>
    ''' Backing field for ActivityLogEntries; it can be Nothing after deserialization, because
    ''' DataContractSerializer does not run constructors, and the getter covers that case.
    ''' </summary>
    Private _ActivityLogEntries As WorkflowActivityLogEntryDefinition()
    Private Shared _SerializationXmlWriterSettings As XmlWriterSettings

    <DataMember>
    Public Property WorkflowBaseId As Integer Implements IActivityData.WorkflowBaseId

    <DataMember>
    Public Property WorkflowBaseTableId As TableId = TableId.Unknown Implements IActivityData.WorkflowBaseTableId

    ''' <summary>
    ''' Reads never return Nothing: the first read of an unset value stores an empty array, so
    ''' serialization writes an empty list rather than a nil element.
    ''' </summary>
    <DataMember>
    Public Property ActivityLogEntries As WorkflowActivityLogEntryDefinition() Implements IActivityData.ActivityLogEntries
        Get
            If Me._ActivityLogEntries Is Nothing Then
                Me._ActivityLogEntries = New WorkflowActivityLogEntryDefinition() {}
            End If
            Return Me._ActivityLogEntries
        End Get
        Set(value As WorkflowActivityLogEntryDefinition())
            Me._ActivityLogEntries = value
        End Set
    End Property

    <DataMember>
    Public Property WorkflowStarterId As Integer Implements IActivityData.WorkflowStarterId

    <DataMember>
    Public Property ForceActivityFail As Boolean Implements IActivityData.ForceActivityFail

    ''' <summary>
    ''' Built on first use and then reused by every Serialize call. NewLineHandling.None writes line
    ''' breaks inside string values untouched, and CheckCharacters = False lets characters that are
    ''' invalid in XML be written instead of throwing; the readers in Deserialize turn character
    ''' checking off to match.
    ''' </summary>
    Private Shared ReadOnly Property SerializationXmlWriterSettings As XmlWriterSettings
        Get
            If ActivityData._SerializationXmlWriterSettings Is Nothing Then
                ActivityData._SerializationXmlWriterSettings = New XmlWriterSettings() With {
                    .NewLineHandling = NewLineHandling.None,
                    .CheckCharacters = False
                }
            End If
            Return ActivityData._SerializationXmlWriterSettings
        End Get
    End Property

    Public Shared Function Serialize(ByVal activityData As IActivityData) As String
        Dim stringBilder As New StringBuilder()
        Using xmlWriter As XmlWriter = XmlWriter.Create(stringBilder, SerializationXmlWriterSettings)
            ' The serializer is built for the runtime type, not for IActivityData, so the root
            ' element carries the concrete class name that Deserialize later looks up in typeMap.
            Dim dataContractSerializer As New DataContractSerializer(activityData.GetType())
            dataContractSerializer.WriteObject(xmlWriter, activityData)
            ' Flush inside the Using block makes sure all buffered output is in the StringBuilder
            ' before it is read.
            xmlWriter.Flush()
        End Using
        Return stringBilder.ToString()
    End Function

    ''' <summary>
    ''' Rewrites XML that uses DataContractSerializer object references into plain nested form, so
    ''' the contract serializers below can read it without reference handling. Input without the
    ''' literal text "z:Id=" comes back unchanged; the check depends on that exact prefix, so the
    ''' same references under another prefix are left unrewritten.
    ''' </summary>
    Private Shared Function TransformLegacyXml(xml As String) As String
        If Not xml.Contains("z:Id=") Then Return xml
        ' Whitespace is preserved so string values keep their exact spacing through the rewrite.
        Dim doc As System.Xml.Linq.XDocument = System.Xml.Linq.XDocument.Parse(xml, System.Xml.Linq.LoadOptions.PreserveWhitespace)
        Dim nsSer As System.Xml.Linq.XNamespace = "http://schemas.microsoft.com/2003/10/Serialization/"
        Dim nsXsi As System.Xml.Linq.XNamespace = "http://www.w3.org/2001/XMLSchema-instance"
        ' Maps every z:Id value to the element carrying it; if an id appears twice, the later
        ' element wins.
        Dim idMap As New Dictionary(Of String, System.Xml.Linq.XElement)
        For Each el As System.Xml.Linq.XElement In doc.Descendants()
            Dim idAttr As System.Xml.Linq.XAttribute = el.Attribute(nsSer + "Id")
            If idAttr IsNot Nothing Then idMap(idAttr.Value) = el
        Next
        ' First phase flattens serialized List internals. An element with both _items and _size
        ' children is replaced by copies of the first _size children of _items. For example,
        ' _items holding a, b, c, d with _size 2 becomes just a and b, and siblings such as
        ' _version are dropped too.
        Dim changed As Boolean = True
        While changed
            changed = False
            ' The descendant list is a snapshot, so copies added in this pass are not visited; the
            ' While loop repeats until a full pass finds no _items/_size pair, which reaches
            ' nested lists inside copied items.
            For Each arrayElement In doc.Descendants().ToList()
                Dim items As System.Xml.Linq.XElement = arrayElement.Elements().FirstOrDefault(Function(e) e.Name.LocalName = "_items")
                Dim size As System.Xml.Linq.XElement = arrayElement.Elements().FirstOrDefault(Function(e) e.Name.LocalName = "_size")
                If items IsNot Nothing AndAlso size IsNot Nothing Then
                    changed = True
                    Dim count As Integer = 0
                    ' An unparsable _size leaves count at 0, so the element ends up with no
                    ' children.
                    Integer.TryParse(size.Value, count)
                    ' When _items is itself only a reference, its referenced element supplies the
                    ' items; an id missing from idMap empties the element.
                    Dim itemsRef As System.Xml.Linq.XAttribute = items.Attribute(nsSer + "Ref")
                    If itemsRef IsNot Nothing Then
                        Dim resolved As System.Xml.Linq.XElement = Nothing
                        If idMap.TryGetValue(itemsRef.Value, resolved) Then
                            items = resolved
                        Else
                            arrayElement.RemoveNodes()
                            Continue For
                        End If
                    End If
                    Dim children As New List(Of System.Xml.Linq.XElement)
                    If count > 0 Then
                        For Each child In items.Elements().Take(count)
                            children.Add(New System.Xml.Linq.XElement(child))
                        Next
                    End If
                    ' RemoveNodes runs only after the copies are taken, because items can be a
                    ' child of arrayElement and would otherwise be lost first.
                    arrayElement.RemoveNodes()
                    For Each child In children
                        arrayElement.Add(child)
                    Next
                End If
            Next
        End While
        ' Second phase replaces each z:Ref with the referenced content. It runs at most 20 passes,
        ' which bounds the work when references point back at each other.
        Dim changed2 As Boolean = True
        Dim iterations As Integer = 20
        While changed2 AndAlso iterations > 0
            changed2 = False
            iterations -= 1
            For Each el In doc.Descendants().ToList()
                Dim refAttr As System.Xml.Linq.XAttribute = el.Attribute(nsSer + "Ref")
                If refAttr IsNot Nothing Then
                    Dim resolved As System.Xml.Linq.XElement = Nothing
                    If idMap.TryGetValue(refAttr.Value, resolved) Then
                        ' Only resolved references are removed; a z:Ref whose id is unknown stays
                        ' in the output, since the final strip below does not touch Ref.
                        refAttr.Remove()
                        el.Attribute(nsXsi + "nil")?.Remove()
                        ' A target that is nil and empty makes the referring element nil; a target
                        ' with children has deep copies of them inlined; any other target
                        ' contributes its text value.
                        If resolved.Attribute(nsXsi + "nil")?.Value = "true" AndAlso Not resolved.HasElements Then
                            el.SetAttributeValue(nsXsi + "nil", "true")
                        ElseIf resolved.HasElements Then
                            el.RemoveNodes()
                            For Each child In resolved.Elements()
                                el.Add(New System.Xml.Linq.XElement(child))
                            Next
                            ' Only inlined children can bring in new z:Ref attributes, so only
                            ' that branch asks for another pass.
                            changed2 = True
                        Else
                            el.Value = If(resolved.Value, "")
                        End If
                    End If
                End If
            Next
        End While
        ' Descendants excludes the root, so the root is appended to strip its serialization
        ' attributes as well.
        For Each el In doc.Descendants().Concat(New System.Xml.Linq.XElement() {doc.Root})
            el.Attribute(nsSer + "Id")?.Remove()
            el.Attribute(nsSer + "Type")?.Remove()
            el.Attribute(nsSer + "Assembly")?.Remove()
            el.Attribute(nsSer + "Size")?.Remove()
        Next
        Dim sb As New System.Text.StringBuilder()
        ' The rewritten XML is written without an XML declaration or indentation, so no whitespace
        ' is added inside values.
        Using writer = System.Xml.XmlWriter.Create(sb, New System.Xml.XmlWriterSettings() With {.OmitXmlDeclaration = True, .Indent = False})
            doc.WriteTo(writer)
        End Using
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Restores a payload whose concrete type is not known in advance. The root element's local
    ''' name is matched case-insensitively against typeMap, and an unknown name throws
    ''' SerializationException before any deserialization.
    ''' </summary>
    Public Shared Function Deserialize(serializedActivityData As String) As IActivityData
        serializedActivityData = TransformLegacyXml(serializedActivityData)
        ' The known types let the serializer accept derived payloads that appear as nested values,
        ' beyond the root type.
        Dim knownTypes As Type() = New Type() {
            GetType(AssignTaxonomyActivityData),
            GetType(CreateArchiveCabinetData),
            GetType(CreateAttachmentWithContentActivityData),
            GetType(CreateDepartmentData),
            GetType(CreateDocumentFromTemplateActivityData),
            GetType(CreateFileActivityData),
            GetType(CreateTaskForUserActivityData),
            GetType(DeleteDocumentActivityData),
            GetType(DeleteDocumentVersionHistoryData),
            GetType(ExecuteSqlActivityData),
            GetType(ExecuteWebRequestActivityData),
            GetType(ExternalProgramActivityData),
            GetType(ExternalPublishActivityData),
            GetType(LogEventActivityData),
            GetType(LogEventOnServerActivityData),
            GetType(MoveArchiveCabinetData),
            GetType(MoveDepartmentData),
            GetType(MoveDocumentActivityData),
            GetType(MoveFileActivityData),
            GetType(MoveFormActivityData),
            GetType(PublishDocumentActivityData),
            GetType(ReadDocumentContentActivityData),
            GetType(RemergeDocumentActivityData),
            GetType(SendDocumentByEmailActivityData),
            GetType(SendEmailActivityData),
            GetType(SendFormActivityData),
            GetType(SetMetaFormFieldsActivityData),
            GetType(SignDocumentActivityData),
            GetType(StartWorkflowActivityData)
        }

        ' Includes ActivityData itself, so a base-class payload can be read as the root;
        ' knownTypes does not need it because it is passed as the root type only when chosen here.
        Dim typeMap As New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase) From {
            {"ActivityData", GetType(ActivityData)},
            {"AssignTaxonomyActivityData", GetType(AssignTaxonomyActivityData)},
            {"CreateArchiveCabinetData", GetType(CreateArchiveCabinetData)},
            {"CreateAttachmentWithContentActivityData", GetType(CreateAttachmentWithContentActivityData)},
            {"CreateDepartmentData", GetType(CreateDepartmentData)},
            {"CreateDocumentFromTemplateActivityData", GetType(CreateDocumentFromTemplateActivityData)},
            {"CreateFileActivityData", GetType(CreateFileActivityData)},
            {"CreateTaskForUserActivityData", GetType(CreateTaskForUserActivityData)},
            {"DeleteDocumentActivityData", GetType(DeleteDocumentActivityData)},
            {"DeleteDocumentVersionHistoryData", GetType(DeleteDocumentVersionHistoryData)},
            {"ExecuteSqlActivityData", GetType(ExecuteSqlActivityData)},
            {"ExecuteWebRequestActivityData", GetType(ExecuteWebRequestActivityData)},
            {"ExternalProgramActivityData", GetType(ExternalProgramActivityData)},
            {"ExternalPublishActivityData", GetType(ExternalPublishActivityData)},
            {"LogEventActivityData", GetType(LogEventActivityData)},
            {"LogEventOnServerActivityData", GetType(LogEventOnServerActivityData)},
            {"MoveArchiveCabinetData", GetType(MoveArchiveCabinetData)},
            {"MoveDepartmentData", GetType(MoveDepartmentData)},
            {"MoveDocumentActivityData", GetType(MoveDocumentActivityData)},
            {"MoveFileActivityData", GetType(MoveFileActivityData)},
            {"MoveFormActivityData", GetType(MoveFormActivityData)},
            {"PublishDocumentActivityData", GetType(PublishDocumentActivityData)},
            {"ReadDocumentContentActivityData", GetType(ReadDocumentContentActivityData)},
            {"RemergeDocumentActivityData", GetType(RemergeDocumentActivityData)},
            {"SendDocumentByEmailActivityData", GetType(SendDocumentByEmailActivityData)},
            {"SendEmailActivityData", GetType(SendEmailActivityData)},
            {"SendFormActivityData", GetType(SendFormActivityData)},
            {"SetMetaFormFieldsActivityData", GetType(SetMetaFormFieldsActivityData)},
            {"SignDocumentActivityData", GetType(SignDocumentActivityData)},
            {"StartWorkflowActivityData", GetType(StartWorkflowActivityData)}
        }

        ' Peek at root element name.
        Using sr As New StringReader(serializedActivityData)
            Using xr As XmlReader = XmlReader.Create(sr, New XmlReaderSettings() With {.CheckCharacters = False})
                xr.MoveToContent()
                ' After MoveToContent, LocalName is the root element's name without prefix or
                ' namespace, for example "SendEmailActivityData".
                Dim rootName As String = xr.LocalName
                Dim rootType As Type = Nothing
                If Not typeMap.TryGetValue(rootName, rootType) Then
                    Throw New SerializationException(String.Format("Unknown activity data type: {0}", rootName))
                End If

                ' A second reader over a fresh StringReader is needed because the first reader has
                ' already moved past the start of the document.
                Using reader As XmlReader = XmlReader.Create(New StringReader(serializedActivityData), New XmlReaderSettings() With {.CheckCharacters = False})
                    Dim serializer As New DataContractSerializer(rootType, knownTypes)
                    Dim deserializedObject As Object = serializer.ReadObject(reader)
                    ' The exception message embeds the whole XML text.
                    If Not TypeOf deserializedObject Is IActivityData Then
                        Throw New Exception("Passed activity data is not IActivityData: " & serializedActivityData)
                    Else
                        Return CType(deserializedObject, IActivityData)
                    End If
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Typed variant: the caller names the expected type, so there is no root-name lookup and no
    ''' known-types list; the serializer expects the root element to match TData's data contract.
    ''' </summary>
    Public Shared Function Deserialize(Of TData As IActivityData)(serializedActivityData As String) As TData
        serializedActivityData = TransformLegacyXml(serializedActivityData)
        Using reader As XmlReader = XmlReader.Create(New StringReader(serializedActivityData), New XmlReaderSettings() With {.CheckCharacters = False})
            Dim serializer As New DataContractSerializer(GetType(TData))
            Dim deserializedObject As Object = serializer.ReadObject(reader)
            Return CType(deserializedObject, TData)
        End Using
    End Function

End Class


''' <summary>
''' Result of the SQL activity, serialized independently of ActivityData and without
''' TransformLegacyXml.
''' </summary>
<Serializable()>
<DataContract>
Public Class ExecuteSqlActivityResultData

    <DataMember>
    Public Property WorkflowPropertySqlList As WorkflowPropertyList


    <DataMember>
    Public Property OperationResult As GartaNia.OperationResult = Nothing

    ''' <summary>
    ''' Uses default XmlWriter settings, so an XML declaration is written and invalid XML characters
    ''' in values cause an error, unlike ActivityData.Serialize.
    ''' </summary>
    Public Shared Function Serialize(activityData As ExecuteSqlActivityResultData) As String
        Dim sb As New System.Text.StringBuilder()
        Using writer As XmlWriter = XmlWriter.Create(sb)
            Dim serializer As New DataContractSerializer(GetType(ExecuteSqlActivityResultData))
            serializer.WriteObject(writer, activityData)
        End Using
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Reads with default XmlReader settings; input must be XML this class's contract accepts, with
    ''' no reference rewriting applied first.
    ''' </summary>
    Public Shared Function Deserialize(serializedActivityData As String) As ExecuteSqlActivityResultData
        Dim serializer As New DataContractSerializer(GetType(ExecuteSqlActivityResultData))
        Using reader As XmlReader = XmlReader.Create(New StringReader(serializedActivityData))
            Return CType(serializer.ReadObject(reader), ExecuteSqlActivityResultData)
        End Using
    End Function

End Class


''' <summary>
''' Result of the web request activity: Status and Message hold what came back, and ExecutionFailed
''' with ExceptionMessage report a failure; Serialize and Deserialize use default settings.
''' </summary>
<Serializable()>
<DataContract>
Public Class ExecuteWebRequestResultData

    <DataMember>
    Public Property Status As Integer

    <DataMember>
    Public Property Message As String

    <DataMember>
    Public Property ExecutionFailed As Boolean

    <DataMember>
    Public Property ExceptionMessage As String

    Public Shared Function Serialize(resultData As ExecuteWebRequestResultData) As String
        Dim sb As New StringBuilder()
        Using writer As XmlWriter = XmlWriter.Create(sb)
            Dim serializer As New DataContractSerializer(GetType(ExecuteWebRequestResultData))
            serializer.WriteObject(writer, resultData)
        End Using
        Return sb.ToString()
    End Function

    Public Shared Function Deserialize(serializeResultData As String) As ExecuteWebRequestResultData
        Dim serializer As New DataContractSerializer(GetType(ExecuteWebRequestResultData))
        Using reader As XmlReader = XmlReader.Create(New StringReader(serializeResultData))
            Return CType(serializer.ReadObject(reader), ExecuteWebRequestResultData)
        End Using
    End Function


End Class


''' <summary>
''' Result of the external program activity, holding only ExecutionString; it round-trips through
''' the same default-settings pattern as the other result classes.
''' </summary>
<Serializable()>
<DataContract>
Public Class ExternalProgramActivityResultData

    <DataMember>
    Public Property ExecutionString As String

    Public Shared Function Serialize(activityData As ExternalProgramActivityResultData) As String
        Dim sb As New System.Text.StringBuilder()
        Using writer As XmlWriter = XmlWriter.Create(sb)
            Dim serializer As New DataContractSerializer(GetType(ExternalProgramActivityResultData))
            serializer.WriteObject(writer, activityData)
        End Using
        Return sb.ToString()
    End Function

    Public Shared Function Deserialize(serializedActivityData As String) As ExternalProgramActivityResultData
        Dim serializer As New DataContractSerializer(GetType(ExternalProgramActivityResultData))
        Using reader As XmlReader = XmlReader.Create(New StringReader(serializedActivityData))
            Return CType(serializer.ReadObject(reader), ExternalProgramActivityResultData)
        End Using
    End Function

End Class
