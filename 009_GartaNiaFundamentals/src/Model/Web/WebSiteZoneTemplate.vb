' Holds one web site zone template: a name, an XML layout definition, an in-use flag and audit
' fields. It moves the template between the provider-backed store, XML elements and a standalone
' export file. Static methods check the provider and pass the work to
' provider.WebSiteZoneTemplate; the instance Save and Delete use the object's own provider. ToXml
' and FromXml mirror each other attribute by attribute, and ExportToXml wraps the ToXml output in
' a versioned root that ImportFromXml unwraps, checks and saves as a new template. ParseDefinition
' loads a definition and stamps every element with a widthPercent derived from its width relative
' to its parent.
Imports System.IO
Imports System.Xml

Namespace Model.Web
Public Class WebSiteZoneTemplate
    Inherits GartaNiaObject

    ''' <summary>
    ''' Written to the export root's version attribute and compared on import; a file whose version
    ''' differs or is missing is still imported, but the result message reports a wrong format.
    ''' </summary>
    Private Const WebSiteZoneTemplateVersion As Integer = 1

    Private _WebSiteZoneTemplateId As Integer
    Public Property WebSiteZoneTemplateId As Integer
        Get
            Return Me._WebSiteZoneTemplateId
        End Get
        Set(value As Integer)
            Me._WebSiteZoneTemplateId = value
        End Set
    End Property

    Public Const NameMaxLength As Integer = 50
    Private _Name As String = ""
    Public Property Name As String
        Get
            Return Me._Name
        End Get
        Set(value As String)
            Me._Name = value
        End Set
    End Property

    Private _Definition As String = ""
    Public Property Definition As String
        Get
            Return Me._Definition
        End Get
        Set(value As String)
            Me._Definition = value
        End Set
    End Property

    Private _InUse As Boolean
    Public Property InUse As Boolean
        Get
            Return Me._InUse
        End Get
        Set(value As Boolean)
            Me._InUse = value
        End Set
    End Property

    Private _Created As Date
    Public Property Created As Date
        Get
            Return Me._Created
        End Get
        Set(value As Date)
            Me._Created = value
        End Set
    End Property

    Private _CreatedBy As Integer
    Public Property CreatedBy As Integer
        Get
            Return Me._CreatedBy
        End Get
        Set(value As Integer)
            Me._CreatedBy = value
        End Set
    End Property

    Private _LastEdited As Date
    Public Property LastEdited As Date
        Get
            Return Me._LastEdited
        End Get
        Set(value As Date)
            Me._LastEdited = value
        End Set
    End Property

    Private _LastEditedBy As Integer
    Public Property LastEditedBy As Integer
        Get
            Return Me._LastEditedBy
        End Get
        Set(value As Integer)
            Me._LastEditedBy = value
        End Set
    End Property

#Region "Public Methods"

    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' The constructor is Friend, so code outside the assembly gets new instances here; a null
    ''' provider throws instead of producing an object that fails on its first Save.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider) As WebSiteZoneTemplate
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return New WebSiteZoneTemplate(provider)
    End Function

    ''' <summary>
    ''' The attribute names written here are the same names FromXml and FromXmlWithDefault read, so
    ''' renaming one side breaks the round trip.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
        Dim element As XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(element, "webSiteZoneTemplateId", WebSiteZoneTemplateId)
        SetAttribute(element, "name", Name)
        SetAttribute(element, "definition", Definition)
        SetAttribute(element, "inUse", InUse)
        SetAttribute(element, "created", Created)
        SetAttribute(element, "createdBy", CreatedBy)
        SetAttribute(element, "lastEdited", LastEdited)
        SetAttribute(element, "lastEditedBy", LastEditedBy)

        Return element
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As WebSiteZoneTemplate
        ' The element name must equal the class name, WebSiteZoneTemplate; any other tag throws
        ' before any attribute is read.
        If currentElement.Name <> GetType(WebSiteZoneTemplate).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebSiteZoneTemplate).Name, currentElement.Name))
        End If

        Return New WebSiteZoneTemplate(provider) With {
            .WebSiteZoneTemplateId = GetInteger(currentElement, "webSiteZoneTemplateId"),
            .Name = GetString(currentElement, "name"),
            .Definition = GetString(currentElement, "definition"),
            .InUse = GetBoolean(currentElement, "inUse"),
            .Created = GetDate(currentElement, "created"),
            .CreatedBy = GetInteger(currentElement, "createdBy"),
            .LastEdited = GetDate(currentElement, "lastEdited"),
            .LastEditedBy = GetInteger(currentElement, "lastEditedBy")
        }
    End Function

    ''' <summary>
    ''' Same tag check as FromXml, but every attribute is read through the passed object's
    ''' WithDefault getters; ImportFromXml passes its own instance and later reads that instance's
    ''' SerializationProblemExist.
    ''' </summary>
    Public Shared Function FromXmlWithDefault(provider As Provider, currentElement As XmlElement, ByRef webSerializableObject As WebSerializableObject) As WebSiteZoneTemplate
        If currentElement.Name <> GetType(WebSiteZoneTemplate).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebSiteZoneTemplate).Name, currentElement.Name))
        End If

        Return New WebSiteZoneTemplate(provider) With {
            .WebSiteZoneTemplateId = webSerializableObject.GetIntegerWithDefault(currentElement, "webSiteZoneTemplateId"),
            .Name = webSerializableObject.GetStringWithDefault(currentElement, "name"),
            .Definition = webSerializableObject.GetStringWithDefault(currentElement, "definition"),
            .InUse = webSerializableObject.GetBooleanWithDefault(currentElement, "inUse"),
            .Created = webSerializableObject.GetDateWithDefault(currentElement, "created"),
            .CreatedBy = webSerializableObject.GetIntegerWithDefault(currentElement, "createdBy"),
            .LastEdited = webSerializableObject.GetDateWithDefault(currentElement, "lastEdited"),
            .LastEditedBy = webSerializableObject.GetIntegerWithDefault(currentElement, "lastEditedBy")
        }
    End Function

    Public Shared Function LoadById(ByVal provider As Provider, ByVal webSiteZoneTemplateId As Integer) As WebSiteZoneTemplate
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return provider.WebSiteZoneTemplate.LoadById(webSiteZoneTemplateId)
    End Function

    Public Overrides Sub Reload()
    End Sub

    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of WebSiteZoneTemplate)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return provider.WebSiteZoneTemplate.LoadAll()
    End Function

    Public Shared Sub Delete(ByVal provider As Provider, ByVal webSiteZoneTemplateId As Integer)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        provider.WebSiteZoneTemplate.Delete(webSiteZoneTemplateId)
    End Sub

    ''' <summary>
    ''' After the stored row is removed, the id is reset to 0 so the object no longer carries the
    ''' deleted key.
    ''' </summary>
    Public Sub Delete()
        Me.Provider.WebSiteZoneTemplate.Delete(Me.WebSiteZoneTemplateId)
        Me.WebSiteZoneTemplateId = 0
    End Sub

    ''' <summary>
    ''' Builds a file with a "GartaNiaWebSiteZoneTemplate" root holding the export time (UTC), the
    ''' application version and the format version. The template element sits under it, with its
    ''' identity and audit values blanked.
    ''' </summary>
    Public Function ExportToXml() As String
        Dim xmlDoc As New XmlDocument

        Dim rootElement = xmlDoc.CreateElement("GartaNiaWebSiteZoneTemplate")
        xmlDoc.AppendChild(rootElement)
        Dim createdAttribute = xmlDoc.CreateAttribute("created")
        createdAttribute.Value = Date.UtcNow.ToString("yyyy-MM-dd HH:mm:ss")
        rootElement.Attributes.Append(createdAttribute)

        Dim gartaNiaVersion = xmlDoc.CreateAttribute("gartaNiaVersion")
        gartaNiaVersion.Value = General.GetApplicationVersion()
        rootElement.Attributes.Append(gartaNiaVersion)
        Dim version = xmlDoc.CreateAttribute("version")
        version.Value = WebSiteZoneTemplateVersion.ToString()
        rootElement.Attributes.Append(version)

        xmlDoc.AppendChild(rootElement)
        Dim element As XmlElement = Me.ToXml(rootElement)

        ' These blanks match the values ImportFromXml sets again on import, so an exported file
        ' carries no source id, usage flag or authorship.
        If element.HasAttribute("webSiteZoneTemplateId") Then element.Attributes("webSiteZoneTemplateId").Value = "0"
        If element.HasAttribute("inUse") Then element.Attributes("inUse").Value = "false"
        If element.HasAttribute("created") Then element.Attributes("created").Value = Date.MinValue.ToString()
        If element.HasAttribute("createdBy") Then element.Attributes("createdBy").Value = "0"
        If element.HasAttribute("lastEdited") Then element.Attributes("lastEdited").Value = Date.MinValue.ToString()
        If element.HasAttribute("lastEditedBy") Then element.Attributes("lastEditedBy").Value = "0"

        rootElement.AppendChild(element)

        ' Only the root element's markup is returned, so the string has no XML declaration.
        Return rootElement.OuterXml
    End Function

    Public Shared Function ImportFromXml(provider As Provider, xmlContentStream As Stream, zoneTemplateName As String, ByRef importResult As String) As WebSiteZoneTemplate
        ' A single instance serves every read in this import, so its SerializationProblemExist
        ' flag gathers problems from the whole file.
        Dim webSerializableObject As New WebSerializableObject(True)
        Dim rootVersion As Integer = 0
        importResult = String.Empty

        Dim zoneTemplate As WebSiteZoneTemplate
        Dim zoneTemplateSaved As Boolean = False
        Try
            Dim document As New XmlDocument
            ' With no resolver, external resources referenced by the file are not fetched while it
            ' loads.
            document.XmlResolver = Nothing

            Try
                document.Load(xmlContentStream)
            Catch ex As Exception
                ' A file that cannot be parsed returns Nothing with a message rather than
                ' throwing, so callers must check both the return value and importResult.
                importResult = Label.GetLabel("@General_InvalidFileFormat")
                Return Nothing
            End Try

            Dim rootElement As XmlElement = document.DocumentElement
            ' Expects the export layout: the root named GartaNiaWebSiteZoneTemplate, with a
            ' WebSiteZoneTemplate element as its first child; anything else gives the same
            ' invalid-format result.
            If rootElement.Name <> "GartaNiaWebSiteZoneTemplate" OrElse rootElement.FirstChild.Name <> "WebSiteZoneTemplate" Then
                importResult = Label.GetLabel("@General_InvalidFileFormat")
                Return Nothing
            End If

            'Check the version
            If rootElement.HasAttribute("version") Then
                ' Without the attribute, rootVersion stays 0, which never equals the format
                ' version, so such files are reported as wrong format.
                rootVersion = webSerializableObject.GetIntegerWithDefault(rootElement, "version")
            End If

            'Import settings one by one
            For Each childNode As XmlNode In rootElement.ChildNodes
                ' Every matching child overwrites zoneTemplate, so when several are present only
                ' the last one is saved.
                If (childNode.Name = "WebSiteZoneTemplate") Then
                    Dim templateDocument = New XmlDocument
                    ' The child is copied into its own document so that it becomes a document
                    ' element.
                    templateDocument.LoadXml(childNode.OuterXml)
                    Dim webSiteZoneTemplateElement = templateDocument.DocumentElement
                    zoneTemplate = FromXmlWithDefault(provider, webSiteZoneTemplateElement, webSerializableObject)

                    Dim parseDefinition As New XmlDocument
                    parseDefinition.XmlResolver = Nothing
                    ' The definition must be well-formed XML; a parse error here falls into the
                    ' outer Catch and aborts the import.
                    parseDefinition.LoadXml(zoneTemplate.Definition)

                    ' An unexpected root name only flags a problem and the import goes on, but an
                    ' unexpected name deeper down throws from ValidateDefinition. For example, a
                    ' definition of foo imports with a warning, while zone containing foo aborts.
                    If parseDefinition.DocumentElement.Name = "columns" Or
                        parseDefinition.DocumentElement.Name = "zone" Or
                        parseDefinition.DocumentElement.Name = "rows" Then

                        If parseDefinition.DocumentElement.HasChildNodes Then
                            For Each columnNode As XmlNode In parseDefinition.DocumentElement.ChildNodes
                                ValidateDefinition(columnNode)
                            Next
                        End If
                    Else
                        webSerializableObject.SerializationProblemExist = True
                    End If


                    'Always import as new
                    zoneTemplate.Name = zoneTemplateName
                    ' With the id at 0 and the audit fields cleared, Save stores a new record
                    ' under the caller's name, whatever name and id the file held.
                    zoneTemplate.WebSiteZoneTemplateId = 0
                    zoneTemplate.Created = Date.MinValue
                    zoneTemplate.CreatedBy = 0
                    zoneTemplate.LastEdited = Date.MinValue
                    zoneTemplate.LastEditedBy = 0
                End If
            Next
            ' The save happens even when a problem was flagged; the flag only changes the message
            ' set below.
            zoneTemplate.Save()
            zoneTemplateSaved = True

            ' The version message wins over the problem message, so the problem message appears
            ' only when the versions match; an empty importResult means a clean import.
            If rootVersion <> WebSiteZoneTemplateVersion Then
                importResult = Label.GetLabel("@DNWE_ImportedXWrongFormat", Label.GetLabel("@dnwe_zonetemplate"))
            Else
                If webSerializableObject.SerializationProblemExist Then
                    importResult = Label.GetLabel("@DNWE_ObjectPartsNotImportedCorrectly")
                End If
            End If

            Return zoneTemplate
        Catch ex As Exception
            ' If Save already succeeded, the new record is deleted so a failed import leaves
            ' nothing behind. Callers then receive a plain Exception carrying only the original
            ' message.
            If zoneTemplateSaved AndAlso zoneTemplate IsNot Nothing Then zoneTemplate.Delete()
            Throw New Exception(ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Returns the id the provider reports but does not write it back into the passed object,
    ''' unlike the instance Save below.
    ''' </summary>
    Public Shared Function Save(ByVal provider As Provider, ByVal webSiteZoneTemplate As WebSiteZoneTemplate) As Integer
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return provider.WebSiteZoneTemplate.Save(webSiteZoneTemplate)
    End Function

    Public Sub Save()
        ' The id the provider returns replaces the current one, so a template imported or created
        ' with id 0 carries its stored id afterwards.
        Me.WebSiteZoneTemplateId = Provider.WebSiteZoneTemplate.Save(Me)
    End Sub

    Public Shared Function CheckName(provider As Provider, webSiteZoneTemplateId As Integer, name As String) As Boolean
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return provider.WebSiteZoneTemplate.CheckName(webSiteZoneTemplateId, name)
    End Function

    ''' <summary>
    ''' The cast below uses FirstChild, so the definition string must start directly with its root
    ''' element; a leading declaration or comment makes the cast fail.
    ''' </summary>
    Public Shared Function ParseDefinition(zoneTemplateDefinition As String) As XmlDocument
        Dim parsedDefinition As New XmlDocument
        parsedDefinition.XmlResolver = Nothing
        parsedDefinition.LoadXml(zoneTemplateDefinition)

        'Calculate the widths of the child elements
        FillDefinitionElementWidths(DirectCast(parsedDefinition.FirstChild, XmlElement))

        Return parsedDefinition
    End Function

#End Region

#Region "Helper Functions"

    ''' <summary>
    ''' Walks the whole subtree and throws unless every node is named columns, zone or rows. Text or
    ''' comment nodes have names such as #text, so they fail as well.
    ''' </summary>
    Private Shared Sub ValidateDefinition(node As XmlNode)
        If node.Name = "columns" Or
            node.Name = "zone" Or
            node.Name = "rows" Then

            If node.HasChildNodes Then
                For Each columnNode As XmlNode In node.ChildNodes
                    ValidateDefinition(columnNode)
                Next
            End If
        Else
            Throw New ArgumentException(Label.GetLabel("@General_IncorrectXMLFormat"))
        End If
    End Sub

    Private Shared Sub FillDefinitionElementWidths(element As XmlElement)
        'First set the width of the current element
        If TypeOf element.ParentNode Is XmlDocument Then
            ' The root element always spans the full width, and its descendants get percentages
            ' relative to their parents.
            element.SetAttribute("widthPercent", "100")
        Else
            ' For example, columns holding zones of width 2 and 1 gets width 3, so the zones get
            ' 66.66667 and 33.33333. The comma is replaced with a period so the value uses a
            ' period whatever the current culture is.
            element.SetAttribute("widthPercent", (100.0F * GetDefinitionElementWidth(element) / GetDefinitionElementWidth(DirectCast(element.ParentNode, XmlElement))).ToString().Replace(",", "."))
        End If

        'Then set the width of all child elements
        For Each childNode As XmlElement In element.ChildNodes
            ' Every child node is cast to XmlElement, so definitions must contain only element
            ' children here.
            FillDefinitionElementWidths(childNode)
        Next
    End Sub

    ''' <summary>
    ''' Each width computed here is written back as a width attribute, so later lookups, such as the
    ''' parent's width used in each child's percentage, read it directly instead of recomputing it.
    ''' </summary>
    Private Shared Function GetDefinitionElementWidth(element As XmlElement) As Integer
        'Get the value of the width attribute.
        'If no width attribute can be found,
        '   then calculate the width by adding together the width values of the child elements.
        If element.Attributes("width") IsNot Nothing Then
            ' An explicit width wins and must be an integer string; a non-numeric value makes CInt
            ' throw.
            Return CInt(element.Attributes("width").Value)
        Else
            Dim width As Integer
            ' Only rows and columns are derived from their children; any other element without a
            ' width, such as a bare zone, gets 0.
            Select Case element.Name
                Case "rows"
                    ' A rows element takes the width of its first child alone; later children do
                    ' not change it.
                    width = GetDefinitionElementWidth(DirectCast(element.FirstChild, XmlElement))
                Case "columns"
                    ' A columns element's width is the sum of its children's widths, each of which
                    ' may itself be derived recursively.
                    width = Aggregate childElement As XmlElement In element.ChildNodes
                            Into Sum(GetDefinitionElementWidth(childElement))
            End Select

            'Add the calculated width to the element.
            element.SetAttribute("width", width.ToString)

            Return width
        End If
    End Function

#End Region

End Class
End Namespace
