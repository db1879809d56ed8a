' Carries one search hit together with the paging, count and timing figures of the search that
' produced it, and converts it to and from an XML element. ToXml writes the shared attributes and
' then tests the runtime type to append the file, document, file-folder or OU-folder payload of
' the subclass. FromXml reads the "type" attribute first to pick which subclass to build, fills
' the shared fields, and then reads back the payload that subclass carries. The two methods must
' stay in step: every attribute or child name written by one has to be read by the other under the
' same name.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Documents
Imports GartaNia.Fundamentals.Model.FileFolders
Imports GartaNia.Fundamentals.Model.OUs
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Users

Namespace Model
    Public Class SearchResult
        Inherits GartaNiaObject

        ''' <summary>
        ''' Throws ArgumentNullException for a Nothing provider before constructing; FromXml makes
        ''' no such check and passes its provider straight on.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As SearchResult
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New SearchResult(provider)
        End Function

        Public Property RecordId As Integer
        Public Property Type As Integer
        Public Property DisplayName As String
        Public Property LastEditedById As Integer
        Public Property Relevance As Integer
        Public Property LastEditedBy As UserInformation
        Public Property Words As String
        Public Property Summary As String

        Public Property LastEdited As Date

        ''' <summary>
        ''' Local-time view over LastEdited, which is held in UTC. The getter converts on read and
        ''' the setter converts back, so a Local or Unspecified value is shifted to UTC while a
        ''' value already of Utc kind is stored unchanged.
        ''' </summary>
        Public Property LastEdited_LocalTime As Date
            Get
                Return LastEdited.ToLocalTime()
            End Get
            Set(value As Date)
                LastEdited = value.ToUniversalTime()
            End Set
        End Property

        Public Property PageCount As Integer

        Public Property SearchPreferences As SearchUserPreferences

        Public Property TotalFound As Integer

        Public Property SearchEngineTime As Long

        Public Property SQLServerTime As Long

        Public Property WebServerNetworkTime As Long

        Public Property UITime As Long

        Public Property IsPublishedOnExternalSite As Boolean

        Public Property MoreResultsPresent As Boolean

        Public Overrides Sub Reload()
        End Sub

        ''' <summary>
        ''' Writes the shared attributes onto the element returned by the base class, then appends
        ''' the nested payload for whichever subclass checks match; the four timing values are
        ''' written through CDbl.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(currentElement, "displayName", DisplayName)
            SetAttribute(currentElement, "lastEdited", LastEdited)
            SetAttribute(currentElement, "lastEditedById", LastEditedById)
            SetAttribute(currentElement, "recordId", RecordId)
            SetAttribute(currentElement, "relevance", Relevance)
            SetAttribute(currentElement, "summary", Summary)
            SetAttribute(currentElement, "type", Type)
            SetAttribute(currentElement, "words", Words)
            SetAttribute(currentElement, "pageCount", PageCount)
            SetAttribute(currentElement, "totalFound", TotalFound)
            SetAttribute(currentElement, "engineTime", CDbl(SearchEngineTime))
            SetAttribute(currentElement, "sqlTime", CDbl(SQLServerTime))
            SetAttribute(currentElement, "webServerTime", CDbl(WebServerNetworkTime))
            SetAttribute(currentElement, "uiTime", CDbl(UITime))
            SetAttribute(currentElement, "isPublishedOnExternalSite", IsPublishedOnExternalSite)
            SetAttribute(currentElement, "moreResultsPresent", MoreResultsPresent)

            ' The editor is written as a child named "lastEditedBy" only when set; FromXml reads
            ' it back under the same name.
            If LastEditedBy IsNot Nothing Then
                LastEditedBy.ToXml(currentElement, "lastEditedBy")
            End If

            ' TryCast yields Nothing unless this instance is a FileSearchResult or derives from
            ' it, so other results skip this block.
            Dim fileResult As FileSearchResult = TryCast(Me, FileSearchResult)

            If fileResult IsNot Nothing Then
                If fileResult.File IsNot Nothing Then
                    fileResult.File.ToXml(currentElement, "file")
                End If
            End If

            Dim documentResult As DocumentSearchResult = TryCast(Me, DocumentSearchResult)

            ' The preview and thumbnail paths are written only together with the document, so a
            ' document result whose Document is Nothing produces neither attribute, while FromXml
            ' still reads both.
            If documentResult IsNot Nothing Then
                If documentResult.Document IsNot Nothing Then
                    documentResult.Document.ToXml(currentElement, "document")
                    SetAttribute(currentElement, "pathToPreviewList", documentResult.PathToPreviewList)
                    SetAttribute(currentElement, "pathToThumbnailList", documentResult.PathToThumbnailList)
                End If
            End If

            ' Folder payloads use the one-argument ToXml, so no child name is given here; FromXml
            ' looks them up by the FileFolder and OUFolder type names, and the two sides have to
            ' agree.
            If TypeOf Me Is FileFolderSearchResult Then
                If CType(Me, FileFolderSearchResult).FileFolder IsNot Nothing Then
                    CType(Me, FileFolderSearchResult).FileFolder.ToXml(currentElement)
                End If
            End If

            If TypeOf Me Is OuFolderSearchResult Then
                If CType(Me, OuFolderSearchResult).OuFolder IsNot Nothing Then
                    CType(Me, OuFolderSearchResult).OuFolder.ToXml(currentElement)
                End If
            End If

            Return currentElement
        End Function

        ''' <summary>
        ''' Builds the subclass chosen by the "type" attribute and then fills it; the element name
        ''' is not checked here.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchResult
            Dim result As New SearchResult(provider)
            Dim resultType As Integer = GetInteger(currentElement, "type")

            ' Type 5 builds a DocumentSearchResult, 3 a FileFolderSearchResult and 1 an
            ' OuFolderSearchResult, and every other value falls through to FileSearchResult; for
            ' example, type 2 yields a FileSearchResult whose File is read from the "file" child.
            If resultType = 5 Then
                result = New DocumentSearchResult(provider)
            ElseIf resultType = 3 Then
                result = New FileFolderSearchResult(provider)
            ElseIf resultType = 1 Then
                result = New OuFolderSearchResult(provider)
            Else
                result = New FileSearchResult(provider)
            End If

            result.DisplayName = GetString(currentElement, "displayName")
            result.LastEdited = GetDate(currentElement, "lastEdited")
            result.LastEditedById = GetInteger(currentElement, "lastEditedById")
            result.RecordId = GetInteger(currentElement, "recordId")
            result.Relevance = GetInteger(currentElement, "relevance")
            result.Summary = GetString(currentElement, "summary")
            result.Type = GetInteger(currentElement, "type")
            result.Words = GetString(currentElement, "words")
            result.PageCount = GetInteger(currentElement, "pageCount")
            result.TotalFound = GetInteger(currentElement, "totalFound")
            result.LastEditedBy = UserInformation.FromXml(provider, currentElement, "lastEditedBy")

            ' ToXml wrote the timings as Double; they are read back here with GetLong.
            result.SearchEngineTime = GetLong(currentElement, "engineTime")
            result.SQLServerTime = GetLong(currentElement, "sqlTime")
            result.WebServerNetworkTime = GetLong(currentElement, "webServerTime")
            result.UITime = GetLong(currentElement, "uiTime")

            ' These two flags are read only when their attribute exists, so an element lacking
            ' them leaves the Boolean default of False.
            If currentElement.Attributes("isPublishedOnExternalSite") IsNot Nothing Then
                result.IsPublishedOnExternalSite = GetBoolean(currentElement, "isPublishedOnExternalSite")
            End If


            If currentElement.Attributes("moreResultsPresent") IsNot Nothing Then
                result.MoreResultsPresent = GetBoolean(currentElement, "moreResultsPresent")
            End If

            ' The payload blocks test the object just built, so only the branches matching the
            ' subclass chosen above run.
            Dim fileResult As FileSearchResult = TryCast(result, FileSearchResult)

            If fileResult IsNot Nothing Then
                fileResult.File = File.FromXml(provider, currentElement, "file")
            End If

            Dim documentResult As DocumentSearchResult = TryCast(result, DocumentSearchResult)

            If documentResult IsNot Nothing Then
                documentResult.Document = Document.FromXml(provider, currentElement, "document")
                documentResult.PathToPreviewList = GetString(currentElement, "pathToPreviewList")
                documentResult.PathToThumbnailList = GetString(currentElement, "pathToThumbnailList")
            End If

            If TypeOf result Is FileFolderSearchResult Then
                Dim fileFolderElement As XmlElement = TryCast(currentElement.SelectSingleNode(GetType(FileFolder).Name), XmlElement)

                ' A missing FileFolder child leaves FileFolder as Nothing rather than failing; the
                ' OU-folder block below behaves the same way.
                If fileFolderElement IsNot Nothing Then
                    CType(result, FileFolderSearchResult).FileFolder = FileFolder.FromXml(provider, fileFolderElement)
                End If
            End If

            If TypeOf result Is OuFolderSearchResult Then
                Dim ouFolderElement As XmlElement = TryCast(currentElement.SelectSingleNode(GetType(OUFolder).Name), XmlElement)

                If ouFolderElement IsNot Nothing Then
                    CType(result, OuFolderSearchResult).OuFolder = OUFolder.FromXml(provider, ouFolderElement)
                End If
            End If

            Return result
        End Function

#Region "Friend sub"

        ''' <summary>
        ''' Friend, so code outside this assembly obtains instances only through Create or FromXml.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region
    End Class

    Public Class SearchResultList
        Inherits GartaNiaObjectList(Of SearchResult)
        Public Shared Function FromXml(currentElement As XmlElement) As SearchResultList

        End Function

    End Class
End Namespace
