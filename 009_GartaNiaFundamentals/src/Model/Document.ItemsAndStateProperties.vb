' Supplies the Document class's lazily loaded lists and its derived state and path properties.
' Most getters load through the Provider on first read, when the backing field is Nothing, an
' unset nullable or the -1 sentinel. They cache that result, and when nothing loads they return an
' empty list or string instead of Nothing. The path properties build a folder from a root, the
' number series display name, the two-digit current year and the document number after
' FixFileName, and they throw unless NumberSeriesDisplayName resolves first. Setting Parts
' recomputes Responsible from the parts, and shared helpers build a throwaway Document so the
' instance rules answer merge and mail-list questions.
#Region "Imports"

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports GartaNia.Fundamentals.Functions.String
Imports GartaNia.Fundamentals.Model.Basic.Attribute
Imports GartaNia.Fundamentals.Model.ConversationV2
Imports GartaNia.Fundamentals.Model.EditSession
Imports GartaNia.Fundamentals.Model.ExternalPublish
Imports GartaNia.Fundamentals.Model.HierachyItems.Taxonomy
Imports GartaNia.Fundamentals.Model.IndexSearch
Imports GartaNia.Fundamentals.Model.LetterMergeDocument
Imports GartaNia.Fundamentals.Model.License
Imports GartaNia.Fundamentals.Model.MailList
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Settings
Imports GartaNia.Fundamentals.Model.Signature
Imports GartaNia.Fundamentals.Model.SingleSignin
Imports GartaNia.Fundamentals.Model.Task
Imports GartaNia.Fundamentals.Model.Users
Imports Newtonsoft.Json.Linq
Imports GartaNia.Fundamentals.Model.IndexSearch.Recipe
Imports GartaNia.Fundamentals.Model.Tracking


#End Region

Namespace Model
Partial Public Class Document
    Inherits GartaNiaObject

#Region "Methods/Properties"

#Region "Items (PartList)"

    ''' ---------------------------------------------------------------------------------------------
    ''' <summary>
    ''' JournalItems Property
    ''' </summary>
    ''' ---------------------------------------------------------------------------------------------
    Public Property JournalItems(Optional isLoadJournalItems As Boolean = True) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item)
        Get

            ' Unsaved non-template documents with a nonzero Type get their journal items from the
            ' taxonomies of the taxonomy types under _DocumentTypeId. Only a Nothing field
            ' triggers loading, so a list that was set or loaded earlier, even an empty one, is
            ' returned as it is.
            If isLoadJournalItems AndAlso _JournalItems Is Nothing AndAlso _Id = 0 AndAlso _Type <> Enums.DocumentType.Template And (Type <> 0) Then


                ' The list is created only when at least one taxonomy type exists, so an empty
                ' result leaves the field Nothing and the later fallback supplies an empty list.
                Dim documentTypes As GartaNiaObjectList(Of TaxonomyType) = TaxonomyType.LoadByParent(Provider, TableId.DocumentType, _DocumentTypeId)
                If (Not documentTypes Is Nothing) AndAlso (documentTypes.Count > 0) Then
                    _JournalItems = New GartaNiaObjectList(Of HierachyItems.Taxonomy.Item)
                    For Each t As TaxonomyType In documentTypes
                        _JournalItems.Add(t.Taxonomy)
                    Next
                End If
            End If

            ' Unsaved non-template documents with Type 0 take the same taxonomy-type items and
            ' then merge in the selection stored for the template given by _TemplateId.
            If isLoadJournalItems AndAlso _JournalItems Is Nothing AndAlso _Id = 0 AndAlso _Type <> Enums.DocumentType.Template And Type = 0 Then
                Dim documentTypes = TaxonomyType.LoadByParent(Provider, TableId.DocumentType, _DocumentTypeId)
                If (Not documentTypes Is Nothing) AndAlso (documentTypes.Count > 0) Then
                    _JournalItems = New GartaNiaObjectList(Of HierachyItems.Taxonomy.Item)
                    For Each t As TaxonomyType In documentTypes
                        _JournalItems.Add(t.Taxonomy)
                    Next
                End If
                ' The template's items are appended after the taxonomy-type items. The list may
                ' still be Nothing here when no taxonomy types were found, which is why it is
                ' created below if needed.
                Dim templateItems = Provider.Item.LoadSelection(TableId.Document, _TemplateId)
                'Add the template's choice list and exclude the item that would be added by a taxonomy type:
                If (Not templateItems Is Nothing) AndAlso (templateItems.Count > 0) Then
                    If _JournalItems Is Nothing Then
                        _JournalItems = New GartaNiaObjectList(Of HierachyItems.Taxonomy.Item)
                    End If
                    For Each templateItem In templateItems
                        ' Skips a template item whose taxonomy is already in the list, so the same
                        ' taxonomy is never added twice; for example, a template item of a
                        ' taxonomy already added from a taxonomy type is dropped.
                        If Not HierachyItems.Taxonomy.Item.IsTaxonomyInList(_JournalItems, templateItem) Then
                            _JournalItems.Add(templateItem)
                        End If
                    Next
                End If
            End If
            ' A saved document (_Id > 0) loads its own stored selection instead of using its
            ' document type or template.
            If isLoadJournalItems AndAlso _JournalItems Is Nothing AndAlso _Id > 0 Then
                _JournalItems = Provider.Item.LoadSelection(TableId.Document, _Id)
            End If
            ' Passing False while the field is Nothing caches this empty list, so a later read
            ' with True finds a non-Nothing field and does not load.
            If _JournalItems Is Nothing Then
                _JournalItems = New GartaNiaObjectList(Of HierachyItems.Taxonomy.Item)
            End If
            Return _JournalItems
        End Get
        Set(value As GartaNiaObjectList(Of HierachyItems.Taxonomy.Item))
            _JournalItems = value
        End Set
    End Property
    ''' <summary>
    ''' Loads the parts only for a saved document (_Id &gt; 0) and only when IsLoadParts is True;
    ''' loadAllData and loadContactData are passed to the load and matter only on that first load.
    ''' </summary>
    Public Property Parts(Optional IsLoadParts As Boolean = True, Optional loadAllData As Boolean = False, Optional loadContactData As Boolean = False) As GartaNiaObjectList(Of Part.Part)
        Get
            If _Parts Is Nothing AndAlso _Id > 0 Then
                If IsLoadParts Then
                    _Parts = Part.Part.LoadByParent(Provider, _Id, TableId.Document, loadAllData, loadContactData)
                End If
            End If
            ' An unsaved document, or a read with IsLoadParts False, caches an empty list, and
            ' later reads return it without loading.
            If _Parts Is Nothing Then
                _Parts = New GartaNiaObjectList(Of Part.Part)
            End If
            Return _Parts
        End Get
        Set(value As GartaNiaObjectList(Of Part.Part))

            _Parts = value
            ' Keeps Responsible in step with the assigned list. Because PartList reads the field
            ' just set, the sync sees the new parts; assigning Nothing to a saved document makes
            ' that read load the stored parts instead.
            SynchronizeResponsibleFromParts()
        End Set
    End Property

    ''' <summary>
    ''' Routes the IObjectWithParts interface through Parts with loading enabled, so interface
    ''' callers get the same caching and Responsible sync.
    ''' </summary>
    Public Property PartList As GartaNiaObjectList(Of Part.Part) Implements Interfaces.IObjectWithParts.PartList
        Get
            Return Parts(True)
        End Get
        Set(value As GartaNiaObjectList(Of Part.Part))
            Parts(True) = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the field directly, so callers can test whether parts exist without making the Parts
    ''' getter load them.
    ''' </summary>
    Public ReadOnly Property PartsAreLoaded As Boolean
        Get
            Return _Parts IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Derives Responsible from the first part that links a User record to this Document under
    ''' RESPONSIBLE_FIELDNAME. For example, such a part with PartRecordId 42 sets Responsible to 42;
    ''' with no matching part, or no parts, it becomes 0.
    ''' </summary>
    Public Sub SynchronizeResponsibleFromParts()
        ' Reading PartList can load the parts from the provider when they have not been loaded yet
        ' for a saved document.
        If PartList Is Nothing OrElse PartList.Count = 0 Then
            Responsible = 0
            Exit Sub
        End If

        For Each documentPart In PartList
            If documentPart.FieldName = Document.RESPONSIBLE_FIELDNAME AndAlso documentPart.PartTableId = TableId.User AndAlso documentPart.TableId = TableId.Document Then
                Responsible = documentPart.PartRecordId
                Return
            End If
        Next

        Responsible = 0

    End Sub


#End Region

#Region "ConversationItems"
    ''' <summary>
    ''' Holds the comments for the document (the ConversationItems).
    ''' </summary>
    Public Property ConversationItems As GartaNiaObjectList(Of Model.ConversationV2.Conversation) Implements IObjectWithConversations.ConversationItems
#End Region


    Public Property Number As String
        Get
            ' Never returns Nothing, so path builders and FixFileName can use the number directly.
            If _Number Is Nothing Then Return ""
            Return _Number
        End Get
        Set(Value As String)

            _Number = Value

        End Set
    End Property
#Region "IObjectWithOffline"
    Public Property IsOffline As Boolean Implements Interfaces.IObjectWithOffline.IsOffline

    Public Property OfflineState As Enums.OfflineState Implements Interfaces.IObjectWithOffline.OfflineState

#End Region
    ''' <summary>
    ''' Prefers the provider's current user and falls back to loading the user by Provider.UserId;
    ''' returns an empty string when neither yields a user.
    ''' </summary>
    Public ReadOnly Property CurrentUserRealHomeDirectory As String
        Get
            Dim loadedUser As User = Provider.CurrentUser
            If loadedUser Is Nothing Then
                loadedUser = Provider.User.LoadById(Provider.UserId, False, False)
            End If
            If loadedUser IsNot Nothing Then
                Return loadedUser.RealHomeDirectory
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Resolves the user in the same order as CurrentUserRealHomeDirectory, then delegates to the
    ''' overload that takes the home directory string.
    ''' </summary>
    Public ReadOnly Property HomeDirectoryPath(pathType As PathType, Optional user As User = Nothing) As String
        Get
            If user Is Nothing Then user = Provider.CurrentUser
            If user Is Nothing Then user = Provider.User.LoadById(Provider.UserId, False, False)
            Return HomeDirectoryPath(pathType, user.RealHomeDirectory)
        End Get
    End Property

    ''' <summary>
    ''' Builds root, optional OneNote folder, series display name, two-digit year and fixed number,
    ''' such as CheckedOutRoot\OneNote\SeriesName\yy\number for a OneNote document. The root comes
    ''' from the GartaNia checked-out or read-only path helpers.
    ''' </summary>
    Public ReadOnly Property HomeDirectoryPath(pathType As PathType, homeDirectory As String) As String
        Get
            ' Forces the number series to load; an empty display name would drop a folder level
            ' from the path, so it is rejected here.
            If String.IsNullOrEmpty(NumberSeriesDisplayName(True)) Then
                Throw New ArgumentNullException("NumberSeriesDisplayName")
            End If

            Dim res As String
            ' Only CheckOut selects the checked-out root; every other PathType, ReadOnlyDraft and
            ' ReadOnlyPublished included, uses the read-only root.
            Select Case pathType
                Case PathType.CheckOut
                    res = Functions.IO.Path.GartaNiaCheckedOut(homeDirectory)
                Case Else
                    res = Functions.IO.Path.GartaNiaReadOnly(homeDirectory)
            End Select

            ' The OneNote subfolder is added only when the document has a non-empty extension and
            ' IsOneNoteDocument is True.
            If Not String.IsNullOrEmpty(Extension) AndAlso IsOneNoteDocument Then
                res = System.IO.Path.Combine(res, "OneNote")
            End If

            ' FixFileName works on a copy, so the stored Number is left unchanged.
            Dim fixedNumber = Number
            FixFileName(fixedNumber)

            res = System.IO.Path.Combine(res, NumberSeriesDisplayName(True))
            ' Substring(2) keeps the last two digits of the current four-digit year, so the folder
            ' follows the clock at call time rather than any stored document date.
            res = System.IO.Path.Combine(res, System.DateTime.Now.Year.ToString.Substring(2))
            res = System.IO.Path.Combine(res, fixedNumber)
            Return res

        End Get
    End Property

    ''' <summary>
    ''' Joins the folder from HomeDirectoryPath with a file name produced by the class's default
    ''' property, called with the same path type, version and license.
    ''' </summary>
    Public ReadOnly Property HomeDirectoryFilePath(pathType As PathType, version As String, user As User, license As Model.License.License) As String
        Get
            Dim path = HomeDirectoryPath(pathType, user)
            Dim res As String = Me(pathType, version, license, "", "", False, False, 50)
            Return System.IO.Path.Combine(path, res)
        End Get
    End Property

    ''' <summary>
    ''' Same as HomeDirectoryPath but here we look in edit-> Draft instead - do not return null here!
    ''' </summary>
    Public ReadOnly Property GetDestinationContentPath(license As Model.License.License, version As String) As String
        Get
            ' Returns an empty string rather than Nothing when no logged-in user is in use, as the
            ' summary requires.
            Dim path As String = ""
            If Provider.LoggedUserUsed Then
                Dim readOnlyPath As String
                Dim readOnlyfileName As String

                ' A minor version of 0 selects the published read-only folder and any other minor
                ' version selects the draft folder; the file name is built the same way in both
                ' cases.
                If LatestVersion.MinorVersion = 0 Then
                    readOnlyPath = HomeDirectoryPath(PathType.ReadOnlyPublished, Provider.CurrentUser)
                    readOnlyfileName = GetFileName(PathType.CheckOut, version, license, "", "", False)
                Else
                    readOnlyPath = HomeDirectoryPath(PathType.ReadOnlyDraft, Provider.CurrentUser)
                    readOnlyfileName = GetFileName(PathType.CheckOut, version, license, "", "", False)
                End If

                path = System.IO.Path.Combine(readOnlyPath, readOnlyfileName)
            End If
            Return path
        End Get
    End Property

    ''' <summary>
    ''' When the cached name is Nothing or empty and loading is requested, the series is resolved
    ''' and its DisplayName cached. An empty cached name is therefore looked up again on each
    ''' loading read, and a read without loading never touches the provider.
    ''' </summary>
    Public Property NumberSeriesDisplayName(Optional isLoadNumberSerices As Boolean = False) As String
        Get

            If String.IsNullOrEmpty(_NumberSeriesDisplayName) Then
                If isLoadNumberSerices Then
                    Dim series As NumberSeries

                    ' Templates and documents without a file (FileId <= 0) use the template number
                    ' series; others use the series set on their file's file type.
                    If Type = Enums.DocumentType.Template Or FileId <= 0 Then
                        series = NumberSeries.GetTemplateNumberSeries(Provider)
                    Else

                        ' Throws when the file or its file type is missing, so the path properties
                        ' that call this fail instead of building a path without the series.
                        If Me.File(True, False, False, False) Is Nothing Then
                            Throw New ArgumentNullException("Model.Document.NumberSeriesDisplayName.File is empty")
                        End If
                        If Me.File(True, False, False, False).FileType Is Nothing Then
                            Throw New ArgumentNullException("Model.Document.NumberSeriesDisplayName.File.FileType")
                        End If
                        series = GartaNia.Fundamentals.Model.NumberSeries.LoadById(Provider, Me.File(True, False, False, False).FileType.DocumentNumberSeriesId)
                    End If
                    If series Is Nothing Then
                        Throw New ArgumentNullException("Model.Document.NumberSeriesDisplayName.NumberSeries")
                    End If

                    _NumberSeriesDisplayName = series.DisplayName
                End If
            End If
            ' Never returns Nothing, even when loading was not requested.
            If _NumberSeriesDisplayName Is Nothing Then _NumberSeriesDisplayName = String.Empty
            Return _NumberSeriesDisplayName
        End Get
        Set(Value As String)
            _NumberSeriesDisplayName = Value
        End Set
    End Property

    ''' <summary>
    ''' Roots the layout in the local GartaNia folder under the given instance name, with fixed
    ''' Checked Out and Read Only subfolders in place of the home-directory roots.
    ''' </summary>
    Public ReadOnly Property LocalDecryptionPath(gartaniaInstance As String, pathType As PathType, version As String) As String
        Get
            Dim res As String
            res = GartaNia.Fundamentals.Functions.IO.Path.GetGartaniaFolder
            res = System.IO.Path.Combine(res, gartaniaInstance)
            ' This follows the same series, year and number layout as HomeDirectoryPath, but under
            ' the instance folder inside the GartaNia folder.
            If pathType = PathType.CheckOut Then
                res = System.IO.Path.Combine(res, "Checked Out")
            Else
                res = System.IO.Path.Combine(res, "Read Only")
            End If

            Provider.User.LoadById(Provider.UserId, False, False)

            ' NumberSeriesDisplayName(True) may itself throw when the file, file type or series is
            ' missing, before this check runs.
            If String.IsNullOrEmpty(NumberSeriesDisplayName(True)) Then
                Throw New ArgumentNullException("NumberSeriesDisplayName")
            End If

            Dim fixedNumber = Number
            FixFileName(fixedNumber)

            ' Same series, two-digit year and fixed-number layout as HomeDirectoryPath, so both
            ' paths stay aligned for the same document.
            res = System.IO.Path.Combine(res, NumberSeriesDisplayName(True))
            res = System.IO.Path.Combine(res, System.DateTime.Now.Year.ToString.Substring(2))
            res = System.IO.Path.Combine(res, fixedNumber)

            Return res

        End Get

    End Property

    Public Property Responsible As Integer

    Public Property Status As Integer

    Public ReadOnly Property DocumentStatus() As Model.DocumentStatus
        Get
            ' Loads only for a positive Status; the loaded status stays cached in the field for
            ' later reads.
            If _DocumentStatus Is Nothing AndAlso Status > 0 Then
                _DocumentStatus = Model.DocumentStatus.LoadById(Provider, Status)
            End If
            Return _DocumentStatus
        End Get
    End Property

    Public Property ShowIconInGreyTone As Boolean
        Get
            ' The nullable field marks whether a value was set. Unset, it defaults to False or
            ' copies the document status flag, and a value from the setter takes precedence over
            ' the status.
            If Not _ShowIconInGreyTone.HasValue Then
                _ShowIconInGreyTone = False

                If DocumentStatus IsNot Nothing Then
                    _ShowIconInGreyTone = DocumentStatus.ShowIconInGreyTone
                End If
            End If
            Return _ShowIconInGreyTone.Value
        End Get
        Set(value As Boolean)
            _ShowIconInGreyTone = value
        End Set
    End Property

    Public Property ShowDocumentAsConfidential As Boolean
        Get
            ' Same rule as ShowIconInGreyTone: an explicit value wins, otherwise the flag comes
            ' from the document status, else False.
            If Not _ShowDocumentAsConfidential.HasValue Then
                _ShowDocumentAsConfidential = False

                If DocumentStatus IsNot Nothing Then
                    _ShowDocumentAsConfidential = DocumentStatus.ShowDocumentAsConfidential
                End If
            End If
            Return _ShowDocumentAsConfidential.Value
        End Get
        Set(value As Boolean)
            _ShowDocumentAsConfidential = value
        End Set
    End Property

    ''' ---------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Certified by signing module (used by the section/document forms to keep track of whether the document
    ''' is signed or not while checking it in or out.
    ''' </summary>
    ''' ---------------------------------------------------------------------------------------------
    Public Property CertifiedBySigning(Optional loadIfNotLoaded As Boolean = False) As SigningEnums.SigningType

        Get
            ' Only the NotLoaded state can trigger a load, and only with loadIfNotLoaded; if
            ' ActiveVersion is Nothing the value stays NotLoaded. Every other state returns the
            ' stored value as is.
            Select Case _CertifiedBySigning
                Case SigningEnums.SigningType.NotLoaded
                    If loadIfNotLoaded Then
                        If Not ActiveVersion Is Nothing Then
                            _CertifiedBySigning = ActiveVersion.CertifiedBySigning
                        End If
                    End If
                    Return _CertifiedBySigning
                Case SigningEnums.SigningType.No, SigningEnums.SigningType.Basic, SigningEnums.SigningType.Advanced, SigningEnums.SigningType.BasicAndAdvanced
                    Return _CertifiedBySigning
                Case Else
                    Return _CertifiedBySigning
            End Select
        End Get

        Set(value As SigningEnums.SigningType)
            _CertifiedBySigning = value
        End Set

    End Property


    ''' <summary>
    ''' ReadOnlyExtension : Used by the client applications (MS Office extensions)
    ''' Always use "FALSE" here due to the variables name (ReadOnly)
    ''' Similar read-only functionality is controlled by the HomeDirectoryRealAccessRights
    ''' property from the document's license (pk) (=Content2/3/4 etc.)
    ''' </summary>
    Public Property ReadOnlyExtension As Boolean

    ''' <summary>
    ''' Stored as UTC; the _LocalTime property converts on read and write so callers can work in
    ''' local time.
    ''' </summary>
    Public Property DeletedDate As System.DateTime
    Public Property DeletedDate_LocalTime As System.DateTime
        Get
            Return DeletedDate.ToLocalTime
        End Get
        Set(Value As System.DateTime)
            ' Converts to UTC before storing, so a local value read back through
            ' DeletedDate_LocalTime round-trips.
            DeletedDate = Value.ToUniversalTime
        End Set
    End Property

    Public Property DeletedById As Integer
    Public Property DeletedBy As UserInformation


    Public Property DeletedRefNodeId As Integer
    Public Property DeletedRefNodeType As GartaNia.Fundamentals.Enums.NodeType

    ''' <summary>
    ''' Never returns Nothing, even before a value is set.
    ''' </summary>
    Public Property EntryId As String
        Get
            If _EntryId Is Nothing Then Return String.Empty
            Return _EntryId
        End Get
        Set(value As String)
            _EntryId = value
        End Set
    End Property
    ''' <summary>
    ''' Loaded once for this document's Id and then cached; the property has no setter, so the list
    ''' cannot be replaced from outside.
    ''' </summary>
    Public ReadOnly Property DocumentVersions As GartaNiaObjectList(Of DocumentVersion)
        Get
            If _DocumentVersions Is Nothing Then
                _DocumentVersions = DocumentVersion.LoadAll(Provider, Id)
            End If
            Return _DocumentVersions
        End Get
    End Property

    Public Property UploadFile As String

#Region "Properties below is only stored/used for the microsoft office extension add-in"
    Public Property Properties_LastEdited As System.DateTime


    ''' <summary>
    ''' Same UTC storage and local-time conversion as DeletedDate_LocalTime.
    ''' </summary>
    Public Property Properties_LastEdited_LocalTime As System.DateTime
        Get
            Return Properties_LastEdited.ToLocalTime
        End Get
        Set(Value As System.DateTime)
            Properties_LastEdited = Value.ToUniversalTime
        End Set
    End Property

    Public Property Properties_LastEditedBy As Integer
    Public Property Properties_LastEditedBy_Name As String
    Public Property Properties_LastEditedBy_DisplayName As String
    ''' <summary>
    ''' A letter-merge source never supports merge. Otherwise the lower-cased extension decides, so
    ''' for example ".XLSX" matches ".xlsx" and returns True.
    ''' </summary>
    Public ReadOnly Property SupportMerge As Boolean
        Get
            If IsLetterMergeSource Then
                Return False
            End If
            Select Case Extension.ToLower
                Case LetterMergeDocument_Extension, ".xlsx", ".docm", ExcelReferencedMacroDocument_Extension
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property
    Public Property Viewed As Boolean

#End Region

#End Region


    ''' <summary>
    ''' Builds a throwaway document from type, parent type and extension so that SupportMerge, which
    ''' also reads IsLetterMergeSource, decides without loading a stored document.
    ''' </summary>
    Public Shared Function IsSupportMerge(provider As Provider, type As Enums.DocumentType, parentType As GartaNia.Fundamentals.Enums.NodeType, extension As String) As Boolean

        ' A missing provider raises NullReferenceException, since Document.Create needs the
        ' provider.
        If provider Is Nothing Then Throw New NullReferenceException("provider")
        Dim newDocument As Document = Document.Create(provider)
        newDocument.Type = type
        newDocument.ParentType = parentType
        newDocument.Extension = extension
        Return newDocument.SupportMerge

    End Function

#Region "is Letter Merge Document"
    Public Property LetterMailingListId As Integer
    Public ReadOnly Property IsLetterMergeDocument As Boolean
        Get
            ' Requires both the Merge document type and an extension accepted by
            ' IsLetterMergeDocumentExtension.
            Return Me.Type = Enums.DocumentType.Merge AndAlso Document.IsLetterMergeDocumentExtension(Me.Extension)
        End Get
    End Property
    Public ReadOnly Property IsLetterMergeSource As Boolean
        Get
            ' A letter-merge source must be a Merge or MergeTemplate document placed under a
            ' Section or FolderSection and have a source extension; anything else is False.
            If Me.Type = Enums.DocumentType.Merge OrElse Me.Type = Enums.DocumentType.MergeTemplate Then

                If Me.ParentType = GartaNia.Fundamentals.Enums.NodeType.Section OrElse Me.ParentType = GartaNia.Fundamentals.Enums.NodeType.FolderSection Then
                    Return Document.IsLetterMergeSourceDocumentExtension(Me.Extension)
                End If
            End If
            Return False
        End Get
    End Property
    Public Property IsUsedAsLetterMergeSource As Boolean
    Public Property IsLetterMergeSourceShortcut As Boolean

#End Region
    Public ReadOnly Property MergeFormat As MergeFormat
        Get
            ' A document registration always merges as Word, whatever its extension.
            If IsDocumentRegistration Then Return Enums.MergeFormat.Word
            ' Matches the lower-cased extension: Word, Excel and PowerPoint formats map to their
            ' merge formats, and any other extension gives Other.
            Select Case Me.Extension.ToLower
                Case ".doc", ".docm", LetterMergeDocument_Extension
                    Return Enums.MergeFormat.Word
                Case ".xls", ".xlsx", ExcelReferencedMacroDocument_Extension
                    Return Enums.MergeFormat.Excel
                Case ".ppt", ".pptm", ".pptx"
                    Return Enums.MergeFormat.PowerPoint
                Case Else
                    Return Enums.MergeFormat.Other
            End Select
        End Get
    End Property

#Region "AttachmentCount Property"
    Public Property AttachmentCount As Integer
        Get
            ' -1 marks the count as not loaded; setting -1 makes the next read query the provider
            ' again.
            If _AttachmentCount = -1 Then
                _AttachmentCount = Provider.Document.GetAttachmentCount(Me._Id)
            End If
            Return _AttachmentCount
        End Get
        Set(value As Integer)
            _AttachmentCount = value
        End Set
    End Property
#End Region

    Public ReadOnly Property IsLinkedDocument As Boolean
        Get
            ' Any non-empty Link makes the document a linked document, whatever LinkType holds.
            Return Not String.IsNullOrEmpty(Link)
        End Get
    End Property

    Public Property Link As String
    Public Property LinkType As LinkType

#Region "Description"

    Public Overrides ReadOnly Property IsNewObject As Boolean
        Get
            ' A document counts as new exactly while its Id is 0.
            Return Id = 0
        End Get
    End Property

    Public Property Description As String
        Get
            ' Caches an empty string in place of Nothing, so later reads return the same empty
            ' string.
            If _Description Is Nothing Then _Description = String.Empty
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Shared form lets callers test a DocumentType value without creating a Document.
    ''' </summary>
    Public Shared ReadOnly Property IsDocumentRegistration(documentType As Enums.DocumentType) As Boolean
        Get
            Return documentType = Enums.DocumentType.DocumentRegistration
        End Get
    End Property

    Public ReadOnly Property IsDocumentRegistration As Boolean
        Get
            Return IsDocumentRegistration(Me.Type)
        End Get
    End Property

#Region "FirstInstance"
    Public Property FirstInstance() As Boolean
        Get
            Return _FirstInstance
        End Get
        Set(value As Boolean)
            _FirstInstance = value
        End Set
    End Property
#End Region


#Region "DocumentMailList"

    Public Property MailListId As Integer
    Public Property DocumentMailList As DocumentMailList
        Get
            ' Loads only for a saved document that has a mail list id; otherwise it returns
            ' whatever the field holds, possibly Nothing.
            If _DocumentMailList Is Nothing AndAlso Id > 0 AndAlso MailListId > 0 Then
                _DocumentMailList = MailList.DocumentMailList.LoadByDocumentId(Provider, Id)
            End If
            Return _DocumentMailList
        End Get
        Set(value As DocumentMailList)
            _DocumentMailList = value
        End Set
    End Property
    ''' <summary>
    ''' Used when loading a document to check if it should be handled as a document mail list
    ''' </summary>
    Public Function IsDocumentMailList() As Boolean
        ' A document under a Section defers to its parent document, which may defer to its own
        ' parent in turn. A parent that cannot be loaded gives False.
        If ParentType = GartaNia.Fundamentals.Enums.NodeType.Section Then
            Dim doc = Document.LoadById(Provider, ParentId, False, False, False, False, False, False, False)
            If Not doc Is Nothing Then
                Return doc.IsDocumentMailList
            Else
                Return False
            End If
        End If
        ' Otherwise it needs no file, an Email parent and a mail list id; for example FileId 0,
        ' parent Email and MailListId 7 gives True.
        Return FileId = 0 And ParentType = GartaNia.Fundamentals.Enums.NodeType.Email And MailListId > 0
    End Function

    ''' <summary>
    ''' Builds a throwaway document with only these values, so the instance rule decides without a
    ''' database load unless the parent type is Section.
    ''' </summary>
    Public Shared Function IsDocumentMailList(provider As Provider, fileId As Integer, parentType As GartaNia.Fundamentals.Enums.NodeType, MailListId As Integer) As Boolean
        If provider Is Nothing Then Throw New NullReferenceException("provider")
        Dim newDocument As Document = Document.Create(provider)
        newDocument.FileId = fileId
        newDocument.ParentType = parentType
        newDocument.MailListId = MailListId
        Return newDocument.IsDocumentMailList
    End Function

#End Region
    Public Property DefaultNameFormat As String
    Public Property DisableMerge As Boolean

    Public Property DisabledMergeExtension As Boolean
        Get
            ' Looked up once from the settings for this document's extension and cached; an
            ' extension with no setting counts as not disabled.
            If _DisabledMergeExtension Is Nothing Then
                Dim extensionSetting As DocumentExtension = DocumentExtension.LoadByExtension(Provider, Extension)
                If extensionSetting Is Nothing Then
                    _DisabledMergeExtension = False
                Else
                    _DisabledMergeExtension = extensionSetting.DisableMerge
                End If
            End If
            Return _DisabledMergeExtension.Value
        End Get
        Set(value As Boolean)
            _DisabledMergeExtension = value
        End Set
    End Property
    Public Property ExternalPublishList As GartaNiaObjectList(Of ExternalPublishedElement)
        Get
            ' Creates and caches an empty list on first read, so callers can add to it without a
            ' Nothing check.
            If _ExternalPublishList Is Nothing Then
                _ExternalPublishList = New GartaNiaObjectList(Of ExternalPublishedElement)
            End If
            Return _ExternalPublishList
        End Get
        Set(value As GartaNiaObjectList(Of ExternalPublishedElement))
            _ExternalPublishList = value
        End Set
    End Property
    Public Property ExternalPublishSitePath As String
        Get
            ' Caches an empty string in place of Nothing, as Description does.
            If _ExternalPublishSitePath Is Nothing Then _ExternalPublishSitePath = ""
            Return _ExternalPublishSitePath
        End Get
        Set(value As String)
            _ExternalPublishSitePath = value
        End Set
    End Property

    ''' ---------------------------------------------------------------------------------------------
    ''' <summary>
    ''' CheckOutDate Property
    ''' </summary>
    ''' ---------------------------------------------------------------------------------------------
    Public Property CheckOutDate As System.DateTime


    ''' ---------------------------------------------------------------------------------------------
    ''' <summary>
    ''' CheckOutDate_LocalTime Property
    ''' </summary>
    ''' ---------------------------------------------------------------------------------------------
    Public Property CheckOutDate_LocalTime As System.DateTime
        Get
            ' Same UTC storage and local-time conversion as DeletedDate_LocalTime.
            Return CheckOutDate.ToLocalTime
        End Get
        Set(value As System.DateTime)
            CheckOutDate = value.ToUniversalTime
        End Set
    End Property

    Public ReadOnly Property IsOffice2007Document As Boolean
        Get
            ' An empty or Nothing extension is False; otherwise only the lower-cased extensions
            ' listed below count.
            If Not String.IsNullOrEmpty(Me.Extension) Then
                Select Case Me.Extension.ToLower
                    Case LetterMergeDocument_Extension, ".xlsx", ".pptx"
                        Return True
                    Case Else
                        Return False
                End Select

            Else
                Return False
            End If
        End Get
    End Property

    Public Property SubscriptionId As Integer

    Public Property CreationPath As String

    Public Property ReferencedExcelDocuments As GartaNiaObjectList(Of Document)
        Get
            ' Like ExternalPublishList, it never returns Nothing and caches the new empty list.
            If _ReferencedExcelDocuments Is Nothing Then
                _ReferencedExcelDocuments = New GartaNiaObjectList(Of Document)
            End If
            Return _ReferencedExcelDocuments
        End Get
        Set(value As GartaNiaObjectList(Of Document))
            _ReferencedExcelDocuments = value
        End Set
    End Property


    Public Property CanViewDocument As Boolean

    Public Property OutlookItemKind As GartaNia.Fundamentals.Enums.OutlookItemKind

#Region "Shortcuts"

    Public Property HasShortcut As Boolean

    Public Property IsShortcut As Boolean

    Public Property ShortcutId As Integer

#End Region

End Class
End Namespace
