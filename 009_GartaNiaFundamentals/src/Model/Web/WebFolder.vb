
Namespace Model.Web
    ''' <summary>
    ''' WebFolder record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class WebFolder
        Inherits GartaNiaObject

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property WebFolderId As Integer
        Public Property Name As String
        Public Property ParentId As Integer
        Public Property Created As Date
        Public Property CreatedBy As Integer
        Public Property WebFolderGuid As Guid
        Public Property LastEdited As Date
        Public Property LastEditedBy As Integer

        Public Shared Function Create(ByVal provider As Provider) As WebFolder
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New WebFolder(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "webFolderId", WebFolderId)
            SetAttribute(element, "name", Name)
            SetAttribute(element, "parentId", ParentId)
            SetAttribute(element, "created", Created)
            SetAttribute(element, "createdBy", CreatedBy)
            SetAttribute(element, "webFolderGuid", WebFolderGuid)
            SetAttribute(element, "lastEdited", LastEdited)
            SetAttribute(element, "lastEditedBy", LastEditedBy)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebFolder
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New WebFolder(provider)
            result.WebFolderId = GetInteger(currentElement, "webFolderId")
            result.Name = GetString(currentElement, "name")
            result.ParentId = GetInteger(currentElement, "parentId")
            result.Created = GetDate(currentElement, "created")
            result.CreatedBy = GetInteger(currentElement, "createdBy")
            result.WebFolderGuid = GetGuid(currentElement, "webFolderGuid")
            result.LastEdited = GetDate(currentElement, "lastEdited")
            result.LastEditedBy = GetInteger(currentElement, "lastEditedBy")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As WebFolder
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As WebFolder
            Return FromXml(provider, currentElement)
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, webFolderId As Int32)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.WebFolder.Delete(webFolderId)
        End Sub

        Public Shared Function Save(ByVal provider As Provider, webFolder As GartaNia.Fundamentals.Model.Web.WebFolder) As Int32
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebFolder.Save(webFolder)
        End Function

        Public Function Save() As Int32
            Return Provider.WebFolder.Save(Me)
        End Function

        Public Shared Function LoadById(ByVal provider As Provider, webFolderId As Int32) As GartaNia.Fundamentals.Model.Web.WebFolder
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebFolder.LoadById(webFolderId)
        End Function

        Public Shared Function LoadByPath(ByVal provider As Provider, webFolderPath As String) As GartaNia.Fundamentals.Model.Web.WebFolder
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebFolder.LoadByPath(webFolderPath)
        End Function

        Public Shared Function GetPathById(ByVal provider As Provider, webFolderId As Int32) As String
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebFolder.GetPathById(webFolderId)
        End Function

        Public Shared Function LoadByParent(ByVal provider As Provider, parentId As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFolder)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebFolder.LoadByParent(parentId)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebFolder)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebFolder.LoadAll()
        End Function

        Public Shared Function LoadByGuid(ByVal provider As Provider, webFolderGuid As Guid) As GartaNia.Fundamentals.Model.Web.WebFolder
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebFolder.LoadByGuid(webFolderGuid)
        End Function

        ''' <summary>Id of the folder that uploaded and imported images go into (path "Images/Upload"); 0 (the root) when there is none.</summary>
        Public Shared Function GetImagesUploadFolderId(ByVal provider As Provider) As Integer
            Return GetFolderIdByPath(provider, "Images/Upload")
        End Function

        ''' <summary>Id of the folder that generated style sheets go into (path "Stylesheets"); 0 (the root) when there is none.</summary>
        Public Shared Function GetStylesheetsFolderId(ByVal provider As Provider) As Integer
            Return GetFolderIdByPath(provider, "Stylesheets")
        End Function

        Private Shared Function GetFolderIdByPath(ByVal provider As Provider, ByVal webFolderPath As String) As Integer
            Dim folder As WebFolder = LoadByPath(provider, webFolderPath)
            If folder Is Nothing Then Return 0
            Return folder.WebFolderId
        End Function
    End Class
End Namespace
