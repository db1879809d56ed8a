' Represents a named content template for web parts, holding a main Template and an
' EvenRowTemplate text plus audit fields, and moves it between the provider, XML elements and a
' self-contained package. ToXml, FromXml and FromXmlWithDefault share one set of attribute names.
' ExportToXml builds a GartaNiaWebPartContentTemplate package. It first rewrites image and color
' references in both templates to guid form through WebMenuDesign, then writes the template
' element, then each collected WebFile and WebColorType. ImportFromXml reads such a package back:
' it stores or reuses the files and color types, rebuilds the template under a name the caller
' chooses, saves it, and deletes it again if a later step throws.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Web
    Public Class WebPartContentTemplate
        Inherits GartaNiaObject

        ''' <summary>
        ''' Format version written into the package's version attribute; ImportFromXml compares the
        ''' package value with it and reports a wrong-format message on any difference.
        ''' </summary>
        Private Const WebPartContentTemplateVersion As Integer = 1

#Region "Properties"

        Private _WebPartContentTemplateId As Integer
        ''' <summary>
        ''' Upper bound for Name; the Name setter does not enforce it.
        ''' </summary>
        Public Const NameMaxLength As Integer = 200
        Private _Name As String
        Private _Type As WebPartContentTemplateType
        Private _Template As String
        Private _EvenRowTemplate As String
        ''' <summary>
        ''' InUse is not among the attributes ToXml writes, so a template rebuilt by FromXml or
        ''' FromXmlWithDefault keeps the default False.
        ''' </summary>
        Private _InUse As Boolean
        Private _Created As Date
        Private _CreatedBy As Integer
        Private _LastEdited As Date
        Private _LastEditedBy As Integer

#End Region

#Region "Constuctor"
        Friend Sub New(ByVal provider As Provider)
            MyBase.new(provider)
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As WebPartContentTemplate
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return New WebPartContentTemplate(provider)
        End Function
#End Region

        Public Property WebPartContentTemplateId() As Integer
            Get
                Return _WebPartContentTemplateId
            End Get
            Set(ByVal value As Integer)
                _WebPartContentTemplateId = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Public Property Type() As WebPartContentTemplateType
            Get
                Return _Type
            End Get
            Set(ByVal value As WebPartContentTemplateType)
                _Type = value
            End Set
        End Property

        Public Property Template() As String
            Get
                Return _Template
            End Get
            Set(ByVal value As String)
                _Template = value
            End Set
        End Property

        Public Property EvenRowTemplate() As String
            Get
                Return _EvenRowTemplate
            End Get
            Set(ByVal value As String)
                _EvenRowTemplate = value
            End Set
        End Property

        Public Property InUse() As Boolean
            Get
                Return _InUse
            End Get
            Set(ByVal value As Boolean)
                _InUse = value
            End Set
        End Property

        Public Property Created() As Date
            Get
                Return _Created
            End Get
            Set(ByVal value As Date)
                _Created = value
            End Set
        End Property

        Public Property CreatedBy() As Integer
            Get
                Return _CreatedBy
            End Get
            Set(ByVal value As Integer)
                _CreatedBy = value
            End Set
        End Property

        Public Property LastEdited() As Date
            Get
                Return _LastEdited
            End Get
            Set(ByVal value As Date)
                _LastEdited = value
            End Set
        End Property

        Public Property LastEditedBy() As Integer
            Get
                Return _LastEditedBy
            End Get
            Set(ByVal value As Integer)
                _LastEditedBy = value
            End Set
        End Property

        Public Overrides Sub Reload()

        End Sub

        ''' <summary>
        ''' Writes all properties except InUse onto the element from the base ToXml, with Type as
        ''' its integer value; the names must match those read in FromXml and FromXmlWithDefault.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "webPartContentTemplateId", WebPartContentTemplateId)
            SetAttribute(currentElement, "name", Name)
            SetAttribute(currentElement, "type", CInt(Type))
            SetAttribute(currentElement, "template", Template)
            SetAttribute(currentElement, "evenRowTemplate", EvenRowTemplate)
            SetAttribute(currentElement, "created", Created)
            SetAttribute(currentElement, "createdBy", CreatedBy)
            SetAttribute(currentElement, "lastEdited", LastEdited)
            SetAttribute(currentElement, "lastEditedBy", LastEditedBy)

            Return currentElement
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebPartContentTemplate
            ' The element's tag must be exactly "WebPartContentTemplate", or ArgumentException is
            ' thrown before any value is read.
            If currentElement.Name <> GetType(WebPartContentTemplate).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebPartContentTemplate).Name, currentElement.Name))

            Dim obj As New WebPartContentTemplate(provider)

            obj.WebPartContentTemplateId = SerializableObject.GetInteger(currentElement, "webPartContentTemplateId")
            obj.Name = SerializableObject.GetString(currentElement, "name")
            obj.Type = CType(SerializableObject.GetInteger(currentElement, "type"), WebPartContentTemplateType)
            obj.Template = SerializableObject.GetString(currentElement, "template")
            obj.EvenRowTemplate = SerializableObject.GetString(currentElement, "evenRowTemplate")
            obj.Created = SerializableObject.GetDate(currentElement, "created")
            obj.CreatedBy = SerializableObject.GetInteger(currentElement, "createdBy")
            obj.LastEdited = SerializableObject.GetDate(currentElement, "lastEdited")
            obj.LastEditedBy = SerializableObject.GetInteger(currentElement, "lastEditedBy")

            Return obj
        End Function

        ''' <summary>
        ''' Reads the same attributes as FromXml through the supplied serializer's WithDefault
        ''' helpers, reading Type by enum type instead of casting an integer; ImportFromXml passes
        ''' its own serializer, whose SerializationProblemExist it checks afterward.
        ''' </summary>
        Public Shared Function FromXmlWithDefault(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByRef webSerializableObject As WebSerializableObject) As WebPartContentTemplate
            If currentElement.Name <> GetType(WebPartContentTemplate).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebPartContentTemplate).Name, currentElement.Name))

            Dim obj As New WebPartContentTemplate(provider)

            obj.WebPartContentTemplateId = webSerializableObject.GetIntegerWithDefault(currentElement, "webPartContentTemplateId")
            obj.Name = webSerializableObject.GetStringWithDefault(currentElement, "name")
            obj.Type = CType(webSerializableObject.GetEnumValueWithDefault(currentElement, "type", GetType(WebPartContentTemplateType)), WebPartContentTemplateType)
            obj.Template = webSerializableObject.GetStringWithDefault(currentElement, "template")
            obj.EvenRowTemplate = webSerializableObject.GetStringWithDefault(currentElement, "evenRowTemplate")
            obj.Created = webSerializableObject.GetDateWithDefault(currentElement, "created")
            obj.CreatedBy = webSerializableObject.GetIntegerWithDefault(currentElement, "createdBy")
            obj.LastEdited = webSerializableObject.GetDateWithDefault(currentElement, "lastEdited")
            obj.LastEditedBy = webSerializableObject.GetIntegerWithDefault(currentElement, "lastEditedBy")

            Return obj
        End Function
        ''' <summary>
        ''' Builds the whole package in a new document; the root carries created (the current UTC
        ''' time as yyyy-MM-dd HH:mm:ss), gartaNiaVersion and the format version.
        ''' </summary>
        Public Function ExportToXml(provider As Provider) As String

            Dim webColorTypes As New GartaNiaObjectList(Of WebColorType)
            Dim webFiles As New List(Of WebFile)

            Dim xmlDoc As New System.Xml.XmlDocument()
            Dim xmlPackageElement = xmlDoc.CreateElement("GartaNiaWebPartContentTemplate")
            xmlDoc.AppendChild(xmlPackageElement)
            Dim xmlCreatedDateAttribute As System.Xml.XmlAttribute = xmlDoc.CreateAttribute("created")
            xmlCreatedDateAttribute.Value = DateTime.UtcNow.ToString("yyyy-MM-dd HH:mm:ss")
            xmlPackageElement.Attributes.Append(xmlCreatedDateAttribute)

            Dim xmlWebDesignVersionAttribute As System.Xml.XmlAttribute = xmlDoc.CreateAttribute("gartaNiaVersion")
            xmlWebDesignVersionAttribute.Value = Global.GartaNia.Fundamentals.Model.General.GetApplicationVersion
            xmlPackageElement.Attributes.Append(xmlWebDesignVersionAttribute)

            Dim xmlVersionAttribute As System.Xml.XmlAttribute = xmlDoc.CreateAttribute("version")
            xmlVersionAttribute.Value = WebPartContentTemplateVersion.ToString()
            xmlPackageElement.Attributes.Append(xmlVersionAttribute)

            xmlDoc.AppendChild(xmlPackageElement)

            'Replace image src with guid
            Me.Template = WebMenuDesign.ReplaceItemTemplateSrcWithGuid(provider, Me.Template, webFiles)
            'Replace color id with guid
            Me.Template = WebMenuDesign.ReplaceItemTemplateColorTypeIdWithGuid(provider, Me.Template, webColorTypes)

            'Replace image src with guid
            Me.EvenRowTemplate = WebMenuDesign.ReplaceItemTemplateSrcWithGuid(provider, Me.EvenRowTemplate, webFiles)
            'Replace color id with guid
            Me.EvenRowTemplate = WebMenuDesign.ReplaceItemTemplateColorTypeIdWithGuid(provider, Me.EvenRowTemplate, webColorTypes)

            ' Serialized only after both templates were rewritten, so the element carries the guid
            ' form; the rewrites were assigned to Me.Template and Me.EvenRowTemplate, so this
            ' instance keeps the converted text after export.
            Dim workElement As System.Xml.XmlElement = Me.ToXml(xmlPackageElement)

            ' Clear the id and audit fields so the package carries no row id or user ids; both
            ' dates become the text of DateTime.MinValue.
            If workElement.HasAttribute("webPartContentTemplateId") Then workElement.Attributes("webPartContentTemplateId").Value = "0"
            If workElement.HasAttribute("created") Then workElement.Attributes("created").Value = DateTime.MinValue.ToString()
            If workElement.HasAttribute("createdBy") Then workElement.Attributes("createdBy").Value = "0"
            If workElement.HasAttribute("lastEdited") Then workElement.Attributes("lastEdited").Value = DateTime.MinValue.ToString()
            If workElement.HasAttribute("lastEditedBy") Then workElement.Attributes("lastEditedBy").Value = "0"

            ' The template element must be appended before any file or color type, because
            ' ImportFromXml rejects a package whose first child is not WebPartContentTemplate.
            xmlPackageElement.AppendChild(workElement)


            ' Each file in webFiles, the list handed to the image-source rewrite, is parsed from
            ' its own export text into a fragment so it becomes a node of xmlDoc. It is then
            ' tagged with its parent folder's guid, which ImportFromXml matches against existing
            ' folders.
            For Each exportFile As WebFile In webFiles
                Dim xmlFragment As Xml.XmlDocumentFragment = xmlDoc.CreateDocumentFragment()
                xmlFragment.InnerXml = exportFile.ExportToXml(provider, xmlDoc)
                Dim xmlWebFileElement As System.Xml.XmlElement = xmlFragment.FirstChild

                Dim parentFolder As WebFolder = WebFolder.LoadById(provider, exportFile.ParentId)
                Dim xmlParentGuidAttribute As System.Xml.XmlAttribute = xmlDoc.CreateAttribute("parentGuid")
                xmlParentGuidAttribute.Value = parentFolder.WebFolderGuid.ToString
                xmlWebFileElement.Attributes.Append(xmlParentGuidAttribute)
                xmlPackageElement.AppendChild(xmlWebFileElement)
            Next

            ' Color types come last; ImportFromXml picks out both kinds from the root's children
            ' by element name, so their relative order does not matter there.
            For Each colorType As WebColorType In webColorTypes
                Dim xmlFragment As Xml.XmlDocumentFragment = xmlDoc.CreateDocumentFragment()
                xmlFragment.InnerXml = colorType.ExportToXml(provider, xmlDoc)
                Dim xmlWebColorTypeElement As System.Xml.XmlElement = xmlFragment.FirstChild
                xmlPackageElement.AppendChild(xmlWebColorTypeElement)
            Next

            Return xmlDoc.OuterXml
        End Function

        ''' <summary>
        ''' importResult is empty after a clean import. Otherwise it holds a label text: invalid
        ''' format (Nothing is returned), wrong version, or parts not imported correctly; the last
        ''' two still return the saved template.
        ''' </summary>
        Public Shared Function ImportFromXml(provider As Provider, xmlContentStream As System.IO.Stream, webPartContentTemplateName As String, ByRef importResult As String, appRoot As String, relativePath As String) As WebPartContentTemplate
            Dim importedTemplate As WebPartContentTemplate = Nothing
            Dim serializer As New WebSerializableObject(True)
            Dim version = 0

            importResult = String.Empty

            Try
                Dim xmlDoc As New Xml.XmlDocument
                xmlDoc.XmlResolver = Nothing
                Try
                    ' A stream that does not parse as XML is reported through importResult with
                    ' Nothing returned, instead of reaching the outer Catch.
                    xmlDoc.Load(xmlContentStream)
                Catch ex As Exception
                    importResult = Fundamentals.Label.GetLabel("@General_InvalidFileFormat")
                    Return Nothing
                End Try

                Dim xmlPackageElement = xmlDoc.DocumentElement

                ' Only the root name and the first child's name are checked, matching the order in
                ' which ExportToXml appends elements.
                If xmlPackageElement.Name <> "GartaNiaWebPartContentTemplate" OrElse xmlPackageElement.FirstChild.Name <> "WebPartContentTemplate" Then
                    importResult = Fundamentals.Label.GetLabel("@General_InvalidFileFormat")
                    Return Nothing
                End If

                ' Without a version attribute, version stays 0, which differs from
                ' WebPartContentTemplateVersion and so yields the wrong-format message after
                ' saving.
                If xmlPackageElement.HasAttribute("version") Then
                    version = serializer.GetIntegerWithDefault(xmlPackageElement, "version")
                End If

                Dim webFiles As New GartaNiaObjectList(Of WebFile)
                Dim webColorTypes As New GartaNiaObjectList(Of WebColorType)

                ' The first pass handles files and color types, so they are stored before the
                ' second pass builds and saves the template.
                For Each xmlNode As System.Xml.XmlNode In xmlPackageElement.ChildNodes
                    If xmlNode.Name = "WebFile" Then
                        Dim webFileImportFromXml = WebFile.ImportFromXml(provider, xmlNode.OuterXml, serializer)

                        ' A file whose guid is already stored is reused as loaded; only files not
                        ' found are placed in a folder and saved.
                        Dim webFileLoadedByGuid = WebFile.LoadByGuid(provider, webFileImportFromXml.WebFileGuid, False)
                        If webFileLoadedByGuid Is Nothing Then
                            ' The new file goes into the first folder whose guid equals the
                            ' parentGuid attribute that ExportToXml adds to each file element.
                            Dim parentGuid = New Guid(xmlNode.Attributes("parentGuid").Value)
                            Dim webFolders = WebFolder.LoadAll(provider)
                            For Each folder As WebFolder In webFolders
                                If folder.WebFolderGuid = parentGuid Then
                                    webFileImportFromXml.ParentId = folder.WebFolderId
                                    Exit For
                                End If
                            Next

                            ' If no folder matched and ParentId is still 0, the file falls back to
                            ' the images upload folder.
                            If webFileImportFromXml.ParentId = 0 Then
                                webFileImportFromXml.ParentId = WebFolder.GetImagesUploadFolderId(provider)
                            End If

                            ' The guid check against webFiles keeps a file listed twice in the
                            ' package from being saved twice: a second node with the same guid is
                            ' skipped.
                            If webFiles.Where(Function(x) x.WebFileGuid = webFileImportFromXml.WebFileGuid).Count() <= 0 Then
                                webFileImportFromXml.Save(appRoot, relativePath)
                                webFiles.Add(webFileImportFromXml)
                            End If
                        Else
                            If webFiles.Where(Function(x) x.WebFileGuid = webFileLoadedByGuid.WebFileGuid).Count() <= 0 Then
                                webFiles.Add(webFileLoadedByGuid)
                            End If
                        End If
                    ElseIf xmlNode.Name = "WebColorType" Then
                        ' Color types are only collected here; saving waits for the next loop.
                        webColorTypes.Add(WebColorType.ImportFromXml(provider, xmlNode.OuterXml, serializer))
                    End If
                Next

                For Each colorType As WebColorType In webColorTypes
                    ' Only color types whose guid is not already stored are saved; existing ones
                    ' are left unchanged.
                    Dim loadColorType = WebColorType.LoadByGuid(provider, colorType.WebColorTypeGuid)
                    If loadColorType Is Nothing Then
                        colorType.Save()
                    End If
                Next

                ' The second pass builds the template; if the package held several
                ' WebPartContentTemplate elements, each would overwrite importedTemplate and the
                ' last one would be kept.
                For Each xmlNode As System.Xml.XmlNode In xmlPackageElement.ChildNodes
                    If xmlNode.Name = "WebPartContentTemplate" Then
                        Dim xmlWebTemplateDocument As New Xml.XmlDocument
                        ' Reparsing the node's OuterXml gives a standalone document whose root
                        ' element is passed to FromXmlWithDefault.
                        xmlWebTemplateDocument.LoadXml(xmlNode.OuterXml)
                        Dim currentElement As System.Xml.XmlElement = xmlWebTemplateDocument.DocumentElement

                        importedTemplate = WebPartContentTemplate.FromXmlWithDefault(provider, currentElement, serializer)

                        ' The caller's name replaces the exported one, and the id and audit fields
                        ' are cleared to 0 and the default Date, so nothing from the package's row
                        ' values is kept.
                        importedTemplate.Name = webPartContentTemplateName
                        importedTemplate.WebPartContentTemplateId = Nothing
                        importedTemplate.Created = Nothing
                        importedTemplate.CreatedBy = Nothing
                        importedTemplate.LastEdited = Nothing
                        importedTemplate.LastEditedBy = Nothing
                    End If
                Next

                WebMenuDesign.ReplaceItemTemplateSrcWithId(provider, importedTemplate.Template)
                WebMenuDesign.ReplaceItemTemplateColorGuidWithId(provider, importedTemplate.Template)

                WebMenuDesign.ReplaceItemTemplateSrcWithId(provider, importedTemplate.EvenRowTemplate)
                WebMenuDesign.ReplaceItemTemplateColorGuidWithId(provider, importedTemplate.EvenRowTemplate)

                ' The save comes before the version check, so a package with a mismatched version
                ' is still stored and returned, and only importResult reports the mismatch.
                importedTemplate.Save()

                If version <> WebPartContentTemplateVersion Then
                    importResult = Fundamentals.Label.GetLabel("@DNWE_ImportedXWrongFormat", Label.GetLabel("@dnwe_webpartcontenttemplate"))
                Else
                    If serializer.SerializationProblemExist Then
                        importResult = Fundamentals.Label.GetLabel("@DNWE_ObjectPartsNotImportedCorrectly")
                    End If
                End If

                Return importedTemplate
            Catch ex As Exception
                ' On failure, only the template is deleted, using the id Save assigned; files and
                ' color types already saved in this call stay in place. The new exception carries
                ' only the original message.
                If importedTemplate IsNot Nothing Then
                    importedTemplate.Delete()
                End If

                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Unlike WebPartAreaSideDesign.LoadById, the provider is checked before the 0 test, so a
        ''' null provider throws even for id 0; checkInUse is passed through unchanged.
        ''' </summary>
        Public Shared Function LoadById(ByVal provider As Provider, ByVal WebPartContentTemplateId As Integer, Optional checkInUse As Boolean = False) As WebPartContentTemplate
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            If WebPartContentTemplateId = 0 Then Return Nothing

            Dim contentTemplate As WebPartContentTemplate = provider.WebPartContentTemplate.LoadById(WebPartContentTemplateId, checkInUse)

            Return contentTemplate
        End Function

        Public Shared Function CheckName(ByVal provider As Provider,
                                         ByVal webPartContentTemplateId As Integer,
                                         ByVal name As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.WebPartContentTemplate.CheckName(webPartContentTemplateId, name)
        End Function

        Public Shared Function LoadByType(provider As Provider, type As Integer) As GartaNiaObjectList(Of WebPartContentTemplate)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.WebPartContentTemplate.LoadByType(type)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of WebPartContentTemplate)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.WebPartContentTemplate.LoadAll
        End Function

        Public Shared Function LoadByName(ByVal provider As Provider, ByVal Name As String, type As WebPartContentTemplateType) As WebPartContentTemplate
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' Nothing or an empty name throws ArgumentOutOfRangeException before the provider is
            ' queried.
            If String.IsNullOrEmpty(Name) = True Then Throw New ArgumentOutOfRangeException("Name", Name, "The parameter is empty")

            Dim contentTemplate As WebPartContentTemplate = provider.WebPartContentTemplate.LoadByName(Name, type)

            Return contentTemplate
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, ByVal WebPartContentTemplateId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            provider.WebPartContentTemplate.Delete(WebPartContentTemplateId)
        End Sub

        Public Sub Delete()
            Me.Provider.WebPartContentTemplate.Delete(WebPartContentTemplateId)

            ' Resets the id to 0, so the instance no longer points at the deleted row.
            WebPartContentTemplateId = Nothing
        End Sub

        Public Shared Function Save(ByVal provider As Provider, ByVal WebPartContentTemplate As WebPartContentTemplate) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.WebPartContentTemplate.Save(WebPartContentTemplate)
        End Function

        Public Sub Save()
            ' Keeps the id the provider returns; ImportFromXml's Catch relies on this to delete a
            ' template it has already saved.
            WebPartContentTemplateId = Me.Provider.WebPartContentTemplate.Save(Me)
        End Sub

        ''' <summary>
        ''' Returns the stored template as an unsaved copy: the name is rebuilt through the copy-of
        ''' label with the original name as its parameter, and the id is cleared to 0; checkInUse is
        ''' always False here.
        ''' </summary>
        Public Shared Function LoadByIdCopy(provider As Provider, WebPartContentTemplateId As Integer) As WebPartContentTemplate
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Dim contentTemplate As WebPartContentTemplate = provider.WebPartContentTemplate.LoadById(WebPartContentTemplateId, False)

            'Copy name
            contentTemplate.Name = Label.GetLabel("@propertyprofile_copyofparam", contentTemplate.Name)

            'Change Id
            contentTemplate.WebPartContentTemplateId = Nothing

            Return contentTemplate
        End Function

    End Class
End Namespace
