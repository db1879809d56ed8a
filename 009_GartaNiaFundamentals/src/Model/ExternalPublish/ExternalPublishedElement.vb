' Represents one item published to an external site and wraps the provider's operations on it:
' save, delete, load, publish, unpublish and republish. Static methods check the provider for
' Nothing and delegate. Instance methods reuse ExternalPublishedElementId, so Save must have set
' it, or the object must come from a load, before Delete, Unpublish or Republish reach the right
' row. The related site and document status are loaded on first access and cached on the instance.
' Dates are held in UTC with local-time views, and ToXml/FromXml round-trip the properties as
' attributes, accepting XML that lacks the last three attributes.
Imports System.Text.RegularExpressions
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.ExternalPublish
Public Class ExternalPublishedElement
    Inherits GartaNiaObject

    ''' <summary>
    ''' Private, so callers go through Create, which rejects a Nothing provider, or through FromXml.
    ''' </summary>
    Private Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Overrides the base reload with no action, so the cached site, status and grey-tone values
    ''' stay as first loaded.
    ''' </summary>
    Public Overrides Sub Reload()

    End Sub

    Public Shared Function Create(provider As Provider) As ExternalPublishedElement
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return New ExternalPublishedElement(provider)
    End Function

    ''' <summary>
    ''' Returns the provider's id but does not write it into the passed object; the instance Save
    ''' below does that.
    ''' </summary>
    Public Shared Function Save(provider As Provider, externalPublishedElement As ExternalPublishedElement) As Integer
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.ExternalPublishedElement.Save(externalPublishedElement)
    End Function

    Public Function Save() As Integer
        ' Storing the returned id lets later instance calls such as Delete, Unpublish and
        ' Republish target the saved row.
        ExternalPublishedElementId = Save(Provider, Me)

        Return ExternalPublishedElementId
    End Function

    Public Shared Sub Delete(provider As Provider, id As Integer)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        provider.ExternalPublishedElement.Delete(id)
    End Sub

    ''' <summary>
    ''' IsDeleted is set only after the provider call returns, so if the delete throws the flag
    ''' stays False.
    ''' </summary>
    Public Sub Delete()
        Provider.ExternalPublishedElement.Delete(ExternalPublishedElementId)

        IsDeleted = True
    End Sub

    ''' <summary>
    ''' Targets the row by record, table and site together instead of by its own id; LoadByElement
    ''' uses the same key.
    ''' </summary>
    Public Shared Sub DeleteByElement(provider As Provider, recordId As Integer, tableId As TableId, externalPublishSiteId As Integer)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        provider.ExternalPublishedElement.DeleteByElement(recordId, tableId, externalPublishSiteId)
    End Sub

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of ExternalPublishedElement)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.ExternalPublishedElement.LoadAll()
    End Function

    Public Shared Function LoadById(provider As Provider, id As Integer) As ExternalPublishedElement
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.ExternalPublishedElement.LoadById(id)
    End Function

    Public Shared Function LoadByElement(provider As Provider, recordId As Integer, tableId As TableId, externalPublishSiteId As Integer) As ExternalPublishedElement
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.ExternalPublishedElement.LoadByElement(recordId, tableId, externalPublishSiteId)
    End Function

    ''' <summary>
    '''  Loads all the publishing elements for a great record
    ''' </summary>
    ''' <returns>Loads all the publishing elements for a great record</returns>
    Public Shared Function LoadByRecordId(provider As Provider, recordId As Integer, tableId As TableId, Optional ignorePermissions As Boolean = False) As GartaNiaObjectList(Of ExternalPublishedElement)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.ExternalPublishedElement.LoadByRecordId(recordId, tableId, ignorePermissions)
    End Function

    Public Shared Function LoadFiltered(provider As Provider, searchQuery As SearchQuery) As GartaNiaObjectList(Of ExternalPublishedElement)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.ExternalPublishedElement.LoadFiltered(searchQuery)
    End Function

    ''' <summary>
    ''' The encryption key is passed through unchanged, and the provider builds and returns the
    ''' resulting element.
    ''' </summary>
    Public Shared Function Publish(provider As Provider, itemId As Integer, itemTableId As TableId, externalPublishSiteId As Integer, externalPublishNode As ExternalPublishNode, encryptionKey As String) As ExternalPublishedElement
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.ExternalPublishedElement.Publish(itemId, itemTableId, externalPublishSiteId, externalPublishNode, encryptionKey)
    End Function

    Public Shared Function ResolvePublishAsName(provider As Provider, documentId As Integer, externalPublishSiteId As Integer) As String
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.ExternalPublishedElement.ResolvePublishAsName(documentId, externalPublishSiteId)
    End Function

    ''' <summary>
    ''' The static overload always passes an empty access token; use the instance overload to supply
    ''' one.
    ''' </summary>
    Public Shared Sub Unpublish(provider As Provider, id As Integer)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        provider.ExternalPublishedElement.Unpublish(id, "")
    End Sub

    ''' <summary>
    ''' Marks the object deleted just like Delete, since an unpublished element no longer exists on
    ''' the site.
    ''' </summary>
    Public Sub Unpublish(Optional ByVal graphAPIAccessToken As String = "")
        Provider.ExternalPublishedElement.Unpublish(ExternalPublishedElementId, graphAPIAccessToken)

        IsDeleted = True
    End Sub

    Public Shared Function Republish(provider As Provider, id As Integer, encryptionKey As String, Optional ByVal graphAPIAccessToken As String = "") As ExternalPublishedElement
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.ExternalPublishedElement.Republish(id, encryptionKey, graphAPIAccessToken)
    End Function

    ''' <summary>
    ''' Passes an empty access token and returns the provider's result, leaving this instance's
    ''' properties unchanged.
    ''' </summary>
    Public Function Republish(encryptionKey As String) As ExternalPublishedElement
        Return Provider.ExternalPublishedElement.Republish(ExternalPublishedElementId, encryptionKey, "")
    End Function

#Region "Serialization"

    ''' <summary>
    ''' TableId and OutlookItemKind are written as integers, and each key must match the one FromXml
    ''' reads.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(element, "externalPublishedElementId", ExternalPublishedElementId)
        SetAttribute(element, "recordId", RecordId)
        SetAttribute(element, "tableId", CType(TableId, Integer))
        SetAttribute(element, "externalPublishSiteId", ExternalPublishSiteId)
        SetAttribute(element, "externalPublishSiteName", ExternalPublishSiteName)
        SetAttribute(element, "remoteRecordId", RemoteRecordId)
        SetAttribute(element, "remoteParentId", RemoteParentId)
        SetAttribute(element, "destinationGuid", DestinationGuid)
        SetAttribute(element, "externalPublishNode", ExternalPublishNode)
        SetAttribute(element, "remoteParentName", RemoteParentName)
        SetAttribute(element, "publishDate", PublishDate)
        SetAttribute(element, "publishVersion", PublishVersion)
        SetAttribute(element, "publishName", PublishName)
        SetAttribute(element, "publishedBy", PublishedBy)
        SetAttribute(element, "publishedByName", PublishedByName)
        SetAttribute(element, "lastEdited", LastEdited)
        SetAttribute(element, "lastEditedBy", LastEditedBy)
        SetAttribute(element, "lastEditedBy_DisplayName", LastEditedBy_DisplayName)
        SetAttribute(element, "majorVersion", MajorVersion)
        SetAttribute(element, "title", Title)
        SetAttribute(element, "extension", Extension)
        SetAttribute(element, "location", Location)
        SetAttribute(element, "documentStatusId", DocumentStatusId)
        SetAttribute(element, "outlookItemKind", CType(OutlookItemKind, Integer))
        SetAttribute(element, "publishedAsPdf", PublishedAsPdf)

        Return element
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As ExternalPublishedElement

        ' The tag must equal the class name, ExternalPublishedElement; any other tag raises
        ' ArgumentException.
        If currentElement.Name <> GetType(ExternalPublishedElement).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(ExternalPublishedElement).Name, currentElement.Name))
        Dim item As New ExternalPublishedElement(provider)

        With item

            .ExternalPublishedElementId = GetInteger(currentElement, "externalPublishedElementId")
            .RecordId = GetInteger(currentElement, "recordId")
            .TableId = GetInteger(currentElement, "tableId")
            .ExternalPublishSiteId = GetInteger(currentElement, "externalPublishSiteId")
            .ExternalPublishSiteName = GetString(currentElement, "externalPublishSiteName")
            .RemoteRecordId = GetInteger(currentElement, "remoteRecordId")
            .RemoteParentId = GetInteger(currentElement, "remoteParentId")
            .ExternalPublishNode = GetString(currentElement, "externalPublishNode")
            .DestinationGuid = GetString(currentElement, "destinationGuid")
            .RemoteParentName = GetString(currentElement, "remoteParentName")
            .PublishDate = GetDate(currentElement, "publishDate")
            .PublishVersion = GetInteger(currentElement, "publishVersion")
            .PublishName = GetString(currentElement, "publishName")
            .PublishedBy = GetInteger(currentElement, "publishedBy")
            .PublishedByName = GetString(currentElement, "publishedByName")
            .LastEdited = GetDate(currentElement, "lastEdited")
            .LastEditedBy = GetInteger(currentElement, "lastEditedBy")
            .LastEditedBy_DisplayName = GetString(currentElement, "lastEditedBy_DisplayName")
            .MajorVersion = GetInteger(currentElement, "majorVersion")
            .Title = GetString(currentElement, "title")
            .Extension = GetString(currentElement, "extension")
            .Location = GetString(currentElement, "location")

            ' These three attributes are read only when present, so a missing one leaves its
            ' default: 0, the enum's zero value, or False.
            If currentElement.HasAttribute("documentStatusId") Then
                .DocumentStatusId = GetInteger(currentElement, "documentStatusId")
            End If

            If currentElement.HasAttribute("outlookItemKind") Then .OutlookItemKind = GetInteger(currentElement, "outlookItemKind")
            If currentElement.HasAttribute("publishedAsPdf") Then
                .PublishedAsPdf = GetBoolean(currentElement, "publishedAsPdf")
            End If
        End With

        Return item
    End Function


#End Region

#Region "Properties"

    Public Property ExternalPublishedElementId As Integer
    Public Property RecordId As Integer
    Public Property TableId As TableId
    Public Property ExternalPublishSiteId As Integer
    Public Property RemoteRecordId As Integer
    Public Property RemoteParentId As Integer

    ''' <summary>
    ''' Declared limit for DestinationGuid; the property setter itself applies no length check.
    ''' </summary>
    Public Const DestinationGuidMaxLength As Integer = 100
    Public Property DestinationGuid As String

    ''' <summary>
    ''' Integer.MaxValue gives ExternalPublishNode no practical length limit.
    ''' </summary>
    Public Const ExternalPublishNodeMaxLength As Integer = Integer.MaxValue
    Public Property ExternalPublishNode As String
    Public Const RemoteParentNameMaxLength As Integer = 255
    Public Property RemoteParentName As String = ""
    ''' <summary>
    ''' Held in UTC; PublishDate_LocalTime converts on read and write.
    ''' </summary>
    Public Property PublishDate As Date
    ''' <summary>
    ''' ToLocalTime treats a value of unspecified kind as UTC, while ToUniversalTime treats one as
    ''' local time, so set local values through this property and UTC values through PublishDate.
    ''' </summary>
    Public Property PublishDate_LocalTime As Date
        Get
            Return PublishDate.ToLocalTime()
        End Get
        Set(value As Date)
            PublishDate = value.ToUniversalTime()
        End Set
    End Property

    Public Property PublishedBy As Integer
    Public Property PublishVersion As Integer

    ''' <summary>
    ''' Only whole versions are shown: PublishVersion 3 gives "3.0".
    ''' </summary>
    Public ReadOnly Property PublishVersionString As String
        Get
            Return PublishVersion & ".0"
        End Get
    End Property

    Private _ExternalPublishSite As ExternalPublishSite
    ''' <summary>
    ''' Loaded once from ExternalPublishSiteId and cached, so a later change of the id does not
    ''' refresh it. A Nothing result is fetched again on the next access.
    ''' </summary>
    Public ReadOnly Property ExternalPublishSite As ExternalPublishSite
        Get
            If _ExternalPublishSite Is Nothing Then
                _ExternalPublishSite = ExternalPublishSite.LoadById(Provider, ExternalPublishSiteId)
            End If
            Return _ExternalPublishSite
        End Get
    End Property

    ''' <summary>
    '''  The name the user chose (or default if he didn't change) under which the document will be published to the site. He can publish the same fle multiple times if he wants as long as he gives it a different name each time.
    ''' </summary>
    ''' <returns>Maxlength is stored in variable PublishNameMaxLength. Max length is 255 characters.</returns>
    Public Const PublishNameMaxLength As Integer = 255
    Public Property PublishName As String = ""
    Public Property PublishedAsPdf As Boolean
    Public Property LastEdited As Date
    ''' <summary>
    ''' Same UTC storage and conversion rules as PublishDate_LocalTime.
    ''' </summary>
    Public Property LastEdited_LocalTime As Date
        Get
            Return LastEdited.ToLocalTime()
        End Get
        Set(value As Date)
            LastEdited = value.ToUniversalTime()
        End Set
    End Property

    Public Property LastEditedBy As Integer

    Public Property LastEditedBy_DisplayName As String

    Public Property MajorVersion As Integer

    Public Property Title As String


    ''' <summary>
    ''' Matches a separator, a segment, a separator and a final segment at the end of the string, so
    ''' it captures the last two folder names, with either slash.
    ''' </summary>
    Private Shared ReadOnly PathTailRegex As Regex = New Regex("[/\\][^/\\]+[/\\][^/\\]+$", RegexOptions.Compiled)
    Public Property Extension As String

    Public Property Location As String
    ''' <summary>
    ''' For Location "C:\a\b\c\r.docx" and Title "r.docx", folderPath is "C:\a\b\c", the match is
    ''' "\b\c", and the result is "...\b\c".
    ''' </summary>
    Public ReadOnly Property LocationPathTail As String
        Get
            ' Nothing means the data is missing, while an empty string means Location does not end
            ' with Title.
            If Location Is Nothing OrElse Title Is Nothing Then Return Nothing
            If Not Location.EndsWith(Title) Then Return ""
            ' Only trailing backslashes are removed before matching, not forward slashes.
            Dim folderPath As String = Location.Substring(0, Location.Length - Title.Length).TrimEnd("\".ToCharArray())

            Dim match As Match = PathTailRegex.Match(folderPath)
            ' With fewer than two separators, as in "C:\x", there is nothing to shorten and the
            ' whole folder path is returned.
            If (Not match.Success) Then
                Return folderPath
            End If
            Return "..." + match.Value
        End Get
    End Property

    Public Property PublishedByName As String

    Public Property ExternalPublishSiteName As String

    Public Property IsDeleted As Boolean = False

    Public Property DocumentStatusId As Integer
    Private _documentStatus As DocumentStatus
    ''' <summary>
    ''' Loaded only when DocumentStatusId is positive. A successful load is cached; a Nothing result
    ''' is looked up again on each access.
    ''' </summary>
    Public ReadOnly Property DocumentStatus As DocumentStatus
        Get
            If _documentStatus Is Nothing AndAlso DocumentStatusId > 0 Then
                _documentStatus = DocumentStatus.LoadById(Provider, DocumentStatusId)
            End If
            Return _documentStatus
        End Get
    End Property

    ''' <summary>
    ''' A nullable cache separates "not computed yet" from a computed False, so the status is
    ''' consulted only once.
    ''' </summary>
    Private _ShowIconInGreyTone As Boolean? = Nothing
    Public ReadOnly Property ShowIconInGreyTone As Boolean
        Get
            If Not _ShowIconInGreyTone.HasValue Then
                ' Falls back to False when there is no document status.
                _ShowIconInGreyTone = False

                If DocumentStatus IsNot Nothing Then
                    _ShowIconInGreyTone = DocumentStatus.ShowIconInGreyTone
                End If
            End If

            Return _ShowIconInGreyTone.Value
        End Get
    End Property

    Public Property OutlookItemKind As OutlookItemKind
#End Region
End Class
End Namespace
