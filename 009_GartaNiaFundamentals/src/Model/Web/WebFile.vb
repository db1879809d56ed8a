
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
    End Class
End Namespace
