
Namespace Model.Web
    ''' <summary>
    ''' WebFile record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class WebFile
        Inherits GartaNiaObject

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property WebFileId As Integer
        Public Property Name As String
        Public Property ParentId As Integer
        Public Property Created As Date
        Public Property CreatedBy As Integer
        Public Property Data As Byte()
        Public Property DataSize As Integer
        Public Property Extension As String
        Public Property IsImage As Boolean
        Public Property ImageHeight As Integer
        Public Property ImageWidth As Integer
        Public Property ImageThumb As Byte()
        Public Property WebFileGuid As Guid
        Public Property LastEdited As Date
        Public Property LastEditedBy As Integer
        Public Property LastUploaded As Date
        Public Property LastUploadedBy As Integer
        Public Property DocumentId As Integer

        Public Shared Function Create(ByVal provider As Provider) As WebFile
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New WebFile(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "webFileId", WebFileId)
            SetAttribute(element, "name", Name)
            SetAttribute(element, "parentId", ParentId)
            SetAttribute(element, "created", Created)
            SetAttribute(element, "createdBy", CreatedBy)
            SetAttribute(element, "data", Data)
            SetAttribute(element, "dataSize", DataSize)
            SetAttribute(element, "extension", Extension)
            SetAttribute(element, "isImage", IsImage)
            SetAttribute(element, "imageHeight", ImageHeight)
            SetAttribute(element, "imageWidth", ImageWidth)
            SetAttribute(element, "imageThumb", ImageThumb)
            SetAttribute(element, "webFileGuid", WebFileGuid)
            SetAttribute(element, "lastEdited", LastEdited)
            SetAttribute(element, "lastEditedBy", LastEditedBy)
            SetAttribute(element, "lastUploaded", LastUploaded)
            SetAttribute(element, "lastUploadedBy", LastUploadedBy)
            SetAttribute(element, "documentId", DocumentId)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebFile
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New WebFile(provider)
            result.WebFileId = GetInteger(currentElement, "webFileId")
            result.Name = GetString(currentElement, "name")
            result.ParentId = GetInteger(currentElement, "parentId")
            result.Created = GetDate(currentElement, "created")
            result.CreatedBy = GetInteger(currentElement, "createdBy")
            result.Data = GetByteArray(currentElement, "data")
            result.DataSize = GetInteger(currentElement, "dataSize")
            result.Extension = GetString(currentElement, "extension")
            result.IsImage = GetBoolean(currentElement, "isImage")
            result.ImageHeight = GetInteger(currentElement, "imageHeight")
            result.ImageWidth = GetInteger(currentElement, "imageWidth")
            result.ImageThumb = GetByteArray(currentElement, "imageThumb")
            result.WebFileGuid = GetGuid(currentElement, "webFileGuid")
            result.LastEdited = GetDate(currentElement, "lastEdited")
            result.LastEditedBy = GetInteger(currentElement, "lastEditedBy")
            result.LastUploaded = GetDate(currentElement, "lastUploaded")
            result.LastUploadedBy = GetInteger(currentElement, "lastUploadedBy")
            result.DocumentId = GetInteger(currentElement, "documentId")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As WebFile
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As WebFile
            Return FromXml(provider, currentElement)
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, webFileId As Int32)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.WebFile.Delete(webFileId)
        End Sub

        Public Shared Function Save(ByVal provider As Provider, webFile As GartaNia.Fundamentals.Model.Web.WebFile) As Int32
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebFile.Save(webFile)
        End Function

        Public Function Save() As Int32
            Return Provider.WebFile.Save(Me)
        End Function

        Public Shared Function LoadById(ByVal provider As Provider, webFileId As Int32, loadData As Boolean) As GartaNia.Fundamentals.Model.Web.WebFile
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebFile.LoadById(webFileId, loadData)
        End Function

        Public Shared Function LoadByPath(ByVal provider As Provider, webFilePath As String, loadData As Boolean) As GartaNia.Fundamentals.Model.Web.WebFile
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebFile.LoadByPath(webFilePath, loadData)
        End Function

        Public Shared Function LoadByParent(ByVal provider As Provider, parentId As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFile)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebFile.LoadByParent(parentId)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFile)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebFile.LoadAll()
        End Function

        Public Shared Function LoadByGuid(ByVal provider As Provider, webFileGuid As Guid, loadData As Boolean) As GartaNia.Fundamentals.Model.Web.WebFile
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebFile.LoadByGuid(webFileGuid, loadData)
        End Function

        Public Shared Function LoadDocumentStreamImagesByDocumentId(ByVal provider As Provider, documentId As Integer, loadData As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFile)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebFile.LoadDocumentStreamImagesByDocumentId(documentId, loadData)
        End Function

        Public Shared Function LoadDocumentStreamImagesByDocumentIds(ByVal provider As Provider, documentIds As String, loadData As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFile)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebFile.LoadDocumentStreamImagesByDocumentIds(documentIds, loadData)
        End Function

        ''' <summary>Matches the id of a web file in an img src of the form "~/fs/18.png" (the digits only).</summary>
        Public Shared ReadOnly WebFileIdImgSrcRegEx As New System.Text.RegularExpressions.Regex("(?<=<img\b[^>]*src\s*=\s*['""]~/fs/)\d+(?=\.[^'""]*['""])", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        ''' <summary>Matches the guid of a web file in an img src of the form "~/fs/{guid}.png" (the guid only).</summary>
        Public Shared ReadOnly GuidImgSrcRegEx As New System.Text.RegularExpressions.Regex("(?<=<img\b[^>]*src\s*=\s*['""]~/fs/)[0-9a-f]{8}-[0-9a-f]{4}-[0-9a-f]{4}-[0-9a-f]{4}-[0-9a-f]{12}(?=\.[^'""]*['""])", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        ''' <summary>The path under which the site serves the file: relativePath &amp; "fs/" &amp; id &amp; extension.</summary>
        Public Function GetVirtualPath(ByVal relativePath As String) As String
            Return relativePath & "fs/" & WebFileId.ToString() & Extension
        End Function

        ''' <summary>The file's place on disk under the application root (appRoot\fs\id.extension).</summary>
        Private Function GetPhysicalPath(ByVal appRoot As String) As String
            Return System.IO.Path.Combine(System.IO.Path.Combine(appRoot, "fs"), WebFileId.ToString() & Extension)
        End Function

        ''' <summary>Writes the data to appRoot\fs when an application root is given.</summary>
        Private Sub WriteToDisk(ByVal appRoot As String)
            If String.IsNullOrEmpty(appRoot) OrElse Data Is Nothing OrElse WebFileId <= 0 Then Return
            Dim path As String = GetPhysicalPath(appRoot)
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(path))
            System.IO.File.WriteAllBytes(path, Data)
        End Sub

        Public Shared Function LoadById(ByVal provider As Provider, webFileId As Int32, appRoot As String, relativePath As String) As GartaNia.Fundamentals.Model.Web.WebFile
            Return LoadById(provider, webFileId, False, appRoot, relativePath)
        End Function

        ''' <summary>Loads the file; with an application root the file is also written to disk
        ''' when it is not there yet, so that its virtual path can be served.</summary>
        Public Shared Function LoadById(ByVal provider As Provider, webFileId As Int32, loadData As Boolean, appRoot As String, relativePath As String) As GartaNia.Fundamentals.Model.Web.WebFile
            Dim result As WebFile = LoadById(provider, webFileId, loadData)
            If result IsNot Nothing AndAlso Not String.IsNullOrEmpty(appRoot) AndAlso Not System.IO.File.Exists(result.GetPhysicalPath(appRoot)) Then
                If result.Data Is Nothing Then result = LoadById(provider, webFileId, True)
                If result IsNot Nothing Then result.WriteToDisk(appRoot)
            End If
            Return result
        End Function

        ''' <summary>Saves the file and, with an application root, writes it to disk under its new id.</summary>
        Public Function Save(ByVal appRoot As String, ByVal relativePath As String) As Int32
            WebFileId = Provider.WebFile.Save(Me)
            WriteToDisk(appRoot)
            Return WebFileId
        End Function

        ''' <summary>The file as a WebFile element; webFileId and parentId are written as "0" so the XML
        ''' holds no database ids (the import places the file by the parentGuid the caller adds).</summary>
        Public Function ExportToXml(ByVal provider As Provider, ByVal currentXmlDocument As System.Xml.XmlDocument) As String
            Dim currentElement As System.Xml.XmlElement = currentXmlDocument.CreateElement("WebFile")
            Dim workElement As System.Xml.XmlElement = ToXml(currentElement)
            If workElement.HasAttribute("webFileId") Then workElement.Attributes("webFileId").Value = "0"
            If workElement.HasAttribute("parentId") Then workElement.Attributes("parentId").Value = "0"
            Return workElement.OuterXml
        End Function

        Public Shared Function ImportFromXml(ByVal provider As Provider, ByVal webFileXmlString As String, ByRef webSerializableObject As WebSerializableObject) As WebFile
            Dim xmlDocument As New System.Xml.XmlDocument()
            xmlDocument.XmlResolver = Nothing
            xmlDocument.LoadXml(webFileXmlString)
            Dim currentElement As System.Xml.XmlElement = xmlDocument.DocumentElement
            If currentElement.Name <> GetType(WebFile).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebFile).Name, currentElement.Name))

            Dim result As New WebFile(provider)
            result.Name = webSerializableObject.GetStringWithDefault(currentElement, "name")
            result.Created = webSerializableObject.GetDateWithDefault(currentElement, "created")
            result.CreatedBy = webSerializableObject.GetIntegerWithDefault(currentElement, "createdBy")
            result.Data = webSerializableObject.GetByteArrayWithDefault(currentElement, "data")
            result.DataSize = webSerializableObject.GetIntegerWithDefault(currentElement, "dataSize")
            result.Extension = webSerializableObject.GetStringWithDefault(currentElement, "extension")
            result.IsImage = webSerializableObject.GetBooleanWithDefault(currentElement, "isImage")
            result.ImageHeight = webSerializableObject.GetIntegerWithDefault(currentElement, "imageHeight")
            result.ImageWidth = webSerializableObject.GetIntegerWithDefault(currentElement, "imageWidth")
            result.ImageThumb = webSerializableObject.GetByteArrayWithDefault(currentElement, "imageThumb")
            result.WebFileGuid = webSerializableObject.GetGuidWithDefault(currentElement, "webFileGuid")
            result.LastEdited = webSerializableObject.GetDateWithDefault(currentElement, "lastEdited")
            result.LastEditedBy = webSerializableObject.GetIntegerWithDefault(currentElement, "lastEditedBy")
            result.LastUploaded = webSerializableObject.GetDateWithDefault(currentElement, "lastUploaded")
            result.LastUploadedBy = webSerializableObject.GetIntegerWithDefault(currentElement, "lastUploadedBy")
            ' Ids of the exporting installation are not kept; the caller places the file.
            result.WebFileId = 0
            result.ParentId = 0
            result.DocumentId = 0
            Return result
        End Function
    End Class
End Namespace
