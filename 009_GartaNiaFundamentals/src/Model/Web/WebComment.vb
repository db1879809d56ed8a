
Namespace Model.Web
    ''' <summary>
    ''' WebComment record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class WebComment
        Inherits GartaNiaObject

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property WebCommentId As Integer
        Public Property ParentId As Integer
        Public Property ParentType As Integer
        Public Property Subject As String
        Public Property Text As String
        Public Property Url As String
        Public Property CreatedDate As Date
        Public Property CreatedBy As Integer
        Public Property CreatedByName As String
        Public Property LastEditedDate As Date
        Public Property LastEditedBy As Integer
        Public Property LastEditedByName As String
        Public Property Deleted As Boolean
        Public Property DeletedDate As Date
        Public Property DeletedBy As Integer
        Public Property DeletedByName As String
        Public Property HasAttachments As Boolean
        Public Property Level As Integer
        Public Property SqlServerUtcDate As Date
        Public Property VisitStatus As Model.Web.VisitStatus
        Public Property DocumentId As Integer

        Public Shared Function Create(ByVal provider As Provider) As WebComment
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New WebComment(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "webCommentId", WebCommentId)
            SetAttribute(element, "parentId", ParentId)
            SetAttribute(element, "parentType", ParentType)
            SetAttribute(element, "subject", Subject)
            SetAttribute(element, "text", Text)
            SetAttribute(element, "url", Url)
            SetAttribute(element, "createdDate", CreatedDate)
            SetAttribute(element, "createdBy", CreatedBy)
            SetAttribute(element, "createdByName", CreatedByName)
            SetAttribute(element, "lastEditedDate", LastEditedDate)
            SetAttribute(element, "lastEditedBy", LastEditedBy)
            SetAttribute(element, "lastEditedByName", LastEditedByName)
            SetAttribute(element, "deleted", Deleted)
            SetAttribute(element, "deletedDate", DeletedDate)
            SetAttribute(element, "deletedBy", DeletedBy)
            SetAttribute(element, "deletedByName", DeletedByName)
            SetAttribute(element, "hasAttachments", HasAttachments)
            SetAttribute(element, "level", Level)
            SetAttribute(element, "sqlServerUtcDate", SqlServerUtcDate)
            SetAttribute(element, "visitStatus", CInt(VisitStatus))
            SetAttribute(element, "documentId", DocumentId)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebComment
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New WebComment(provider)
            result.WebCommentId = GetInteger(currentElement, "webCommentId")
            result.ParentId = GetInteger(currentElement, "parentId")
            result.ParentType = GetInteger(currentElement, "parentType")
            result.Subject = GetString(currentElement, "subject")
            result.Text = GetString(currentElement, "text")
            result.Url = GetString(currentElement, "url")
            result.CreatedDate = GetDate(currentElement, "createdDate")
            result.CreatedBy = GetInteger(currentElement, "createdBy")
            result.CreatedByName = GetString(currentElement, "createdByName")
            result.LastEditedDate = GetDate(currentElement, "lastEditedDate")
            result.LastEditedBy = GetInteger(currentElement, "lastEditedBy")
            result.LastEditedByName = GetString(currentElement, "lastEditedByName")
            result.Deleted = GetBoolean(currentElement, "deleted")
            result.DeletedDate = GetDate(currentElement, "deletedDate")
            result.DeletedBy = GetInteger(currentElement, "deletedBy")
            result.DeletedByName = GetString(currentElement, "deletedByName")
            result.HasAttachments = GetBoolean(currentElement, "hasAttachments")
            result.Level = GetInteger(currentElement, "level")
            result.SqlServerUtcDate = GetDate(currentElement, "sqlServerUtcDate")
            result.VisitStatus = CType(GetInteger(currentElement, "visitStatus"), Model.Web.VisitStatus)
            result.DocumentId = GetInteger(currentElement, "documentId")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As WebComment
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As WebComment
            Return FromXml(provider, currentElement)
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, webCommentId As Int32)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.WebComment.Delete(webCommentId)
        End Sub

        Public Shared Function Save(ByVal provider As Provider, webComment As GartaNia.Fundamentals.Model.Web.WebComment, skipLastEdited As Boolean) As Int32
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebComment.Save(webComment, skipLastEdited)
        End Function

        Public Function Save(Optional skipLastEdited As Boolean = False) As Int32
            Return Provider.WebComment.Save(Me, skipLastEdited)
        End Function

        Public Shared Function LoadById(ByVal provider As Provider, webCommentId As Int32) As GartaNia.Fundamentals.Model.Web.WebComment
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebComment.LoadById(webCommentId)
        End Function

        Public Shared Function LoadBranchById(ByVal provider As Provider, webCommentParentId As Int32, webCommentParentType As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebComment)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebComment.LoadBranchById(webCommentParentId, webCommentParentType)
        End Function

        Public Shared Function LoadBranchByIds(ByVal provider As Provider, parentIds As String, parentType As Int32, webCommentCountToLoad As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebComment)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebComment.LoadBranchByIds(parentIds, parentType, webCommentCountToLoad)
        End Function

        Public Shared Function LoadByParentId(ByVal provider As Provider, parentId As Int32, parentType As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebComment)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebComment.LoadByParentId(parentId, parentType)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider, webSiteId As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebComment)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebComment.LoadAll(webSiteId)
        End Function

        Public Shared Function CheckUrl(ByVal provider As Provider, id As Int32, url As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebComment.CheckUrl(id, url)
        End Function

        Public Shared Function LoadByUrl(ByVal provider As Provider, url As String) As GartaNia.Fundamentals.Model.Web.WebComment
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebComment.LoadByUrl(url)
        End Function
    End Class
End Namespace
