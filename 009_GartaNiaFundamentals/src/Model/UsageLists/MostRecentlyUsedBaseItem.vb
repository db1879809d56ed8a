' Represents one entry of a per-user usage list (recently or frequently used documents, files,
' templates, subjects, searches, move targets and similar) and gives the rest of the program a
' single static entry point for loading, logging and deleting such entries. Every shared Load,
' LogUsage and Delete method hands its work to provider.MostRecentlyUsed and returns that
' component's result unchanged, so ranking, limits and storage all live behind the provider. The
' instance side holds the columns common to all entry kinds, and concrete subclasses add
' kind-specific fields. ToXml and FromXml switch on MostRecentlyUsedType to decide which subclass
' fields to write or which subclass to build, so that type code and the runtime subclass must stay
' consistent.
Imports System.Xml

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.UsageLists
Imports GartaNia.Fundamentals.Provider.SQL

Namespace Model.UsageLists

    ''' <summary>
    ''' Base of the usage-list entry hierarchy. The MostRecentlyUsedType value acts as the
    ''' discriminator for XML round trips. For the File through SearchFreeText branches of ToXml,
    ''' the TryCast result is used without a check, so an instance whose type code names a subclass
    ''' it is not an instance of will end in a NullReferenceException there. Only the Document and
    ''' Template branches tolerate a mismatch by writing nothing extra.
    ''' </summary>
    Public Class MostRecentlyUsedBaseItem
        Inherits GartaNiaObject
        Implements IObjectWithPermissions


#Region " Public Factory Methods "

        ''' <summary>
        ''' Loads the items from the Most Recently Used database table list
        ''' </summary>
        ''' <param name="provider">Reference to current Provider</param>
        ''' <param name="numberOfDocuments">The maximum number most recently edited documents to be returned</param>
        ''' <param name="numberOfFiles">The maximum number most recently selected files to be returned</param>
        ''' <returns>Return a list with most recently used documents and files</returns>
        Public Shared Function LoadMostRecentlyUsedDocumentsAndFiles(provider As Provider, numberOfDocuments As Integer, numberOfFiles As Integer) As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            ' Checking here gives callers an ArgumentNullException that names the parameter,
            ' instead of a NullReferenceException from the provider.MostRecentlyUsed member access
            ' on the next line.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' The two limits are forwarded untouched; this layer does not validate, clamp, sort or
            ' merge the documents and files, so what a zero or negative count means is decided by
            ' the provider.
            Return provider.MostRecentlyUsed.LoadMostRecentlyUsedDocumentsAndFiles(numberOfDocuments, numberOfFiles)
        End Function

        ''' <summary>
        ''' Loads the items from the Most Recently Used database table list
        ''' </summary>
        ''' <param name="provider">Reference to current Provider</param>
        ''' <param name="numberOfDocuments">The maximum number most recently edited documents to be returned</param>
        ''' <returns>Return a list with most recently used documents</returns>
        Public Shared Function LoadMostRecentlyUsedDocuments(provider As Provider, numberOfDocuments As Integer, includeAgendaItems As Boolean) As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' includeAgendaItems is passed through as given; which rows it adds or removes is
            ' decided entirely inside provider.MostRecentlyUsed.
            Return provider.MostRecentlyUsed.LoadMostRecentlyUsedDocuments(numberOfDocuments, includeAgendaItems)
        End Function

        ''' <summary>
        ''' Loads the items from the Most Recently Used database table list
        ''' </summary>
        ''' <param name="provider">Reference to current Provider</param>
        ''' <param name="numberOfDocuments">The maximum number most recently edited favourite documents to be returned</param>
        ''' <param name="numberOfFiles">The maximum number most recently edited favourite files to be returned</param>
        ''' <returns>Return a list with favourites documents and files</returns>
        Public Shared Function LoadFavouriteDocumentsAndFiles(provider As Provider, numberOfDocuments As Integer, numberOfFiles As Integer) As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            ' Short-circuits before any provider access when neither kind is wanted. For example,
            ' counts (0, -3) return a new empty list at once, and because this test comes before
            ' the null check, a Nothing provider is accepted in that case without an exception.
            If numberOfDocuments <= 0 AndAlso numberOfFiles <= 0 Then
                Return New GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            End If
            ' Reached only when at least one count is positive, so a call such as (Nothing, 5, 0)
            ' does throw here while (Nothing, 0, 0) does not.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            Return provider.MostRecentlyUsed.LoadFavouriteDocumentsAndFiles(numberOfDocuments, numberOfFiles)
        End Function

        ''' <summary>
        ''' Same delegation pattern as the other document loaders, with documentFormatId forwarded
        ''' unchanged as a raw Integer; the filtering by format happens in the provider.
        ''' </summary>
        Public Shared Function LoadMostRecentlyUsedDocumentsByDocumentFormat(provider As Provider, numberOfDocuments As Integer, documentFormatId As Integer) As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            Return provider.MostRecentlyUsed.LoadMostRecentlyUsedDocumentsByDocumentFormat(numberOfDocuments, documentFormatId)
        End Function

        ''' <summary>
        ''' Loads the items from the Most Recently Used database table list
        ''' </summary>
        ''' <param name="provider">Reference to current Provider</param>
        ''' <param name="numberOfRecords">The maximum number of records to be returned</param>
        ''' <returns>Returns a list with all most recently select subjects from the user logged in</returns>
        Public Shared Function LoadMostRecentlyUsedSubject(provider As Provider, numberOfRecords As Integer) As GartaNiaObjectList(Of MostRecentlyUsedSubject)
            ' Returns the typed subclass list rather than base items, so callers can read the
            ' subject fields directly without casting.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' Each returned MostRecentlyUsedSubject carries the SubjectId, Subject, Description
            ' and UserGroups values that ToXml writes in its Subject branch.
            Return provider.MostRecentlyUsed.LoadMostRecentlyUsedSubject(numberOfRecords)
        End Function

        ''' <summary>
        ''' Loads the items based on the most number of used subjects from the Most Recently Used database table list
        ''' </summary>
        ''' <param name="provider">Reference to current Provider</param>
        ''' <param name="numberOfRecords">The maximum number of records to be returned</param>
        ''' <returns>Returns a list with all most frequently select subjects from the user logged in</returns>
        Public Shared Function LoadMostFrequentlyUsedSubject(provider As Provider, numberOfRecords As Integer) As GartaNiaObjectList(Of MostRecentlyUsedSubject)
            ' Same guard as the recency loader; this one differs only in which provider method it
            ' calls.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' Ordering by frequency rather than recency is done by the provider; this method adds
            ' nothing beyond the null check.
            Return provider.MostRecentlyUsed.LoadMostFrequentlyUsedSubject(numberOfRecords)
        End Function

        ''' <summary>
        ''' Loads the items from the Most Recently Used database table list
        ''' </summary>
        ''' <param name="provider">Reference to current Provider</param>
        ''' <param name="numberOfDocuments">The maximum number of records to be returned</param>
        ''' <param name="numberOfFiles">The maximum number of records to be returned</param>
        Public Shared Function LoadMostFrequentlyUsedDocumentsAndFiles(provider As Provider, numberOfDocuments As Integer, numberOfFiles As Integer) As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            ' Fails before the provider is dereferenced, so a Nothing provider reports the
            ' parameter name.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' Both limits are forwarded as given, mirroring LoadMostRecentlyUsedDocumentsAndFiles
            ' but ranked by the provider's frequency query.
            Return provider.MostRecentlyUsed.LoadMostFrequentlyUsedDocumentsAndFiles(numberOfDocuments, numberOfFiles)
        End Function

        ''' <summary>
        ''' Loads the items from the Most Recently Used database table list
        ''' </summary>
        ''' <param name="provider">Reference to current Provider</param>
        ''' <param name="numberOfRecords">The maximum number of records to be returned</param>
        ''' <returns>Returns a list with all most recently searched titles by the user logged in</returns>
        Public Shared Function LoadMostRecentlyUsedSearchTitle(provider As Provider, numberOfRecords As Integer) As GartaNiaObjectList(Of MostRecentlyUsedSearchTitle)
            ' Same null guard used by the other loaders.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' Items come back as MostRecentlyUsedSearchTitle, whose Title is the only extra value
            ' ToXml and FromXml carry for that type.
            Return provider.MostRecentlyUsed.LoadMostRecentlyUsedSearchTitle(numberOfRecords)
        End Function

        ''' <summary>
        ''' Loads the items from the Most Recently Used database table list
        ''' </summary>
        ''' <param name="provider">Reference to current Provider</param>
        ''' <param name="numberOfRecords">The maximum number of records to be returned</param>
        ''' <returns>Returns a list with all most recently searched free texts by the user logged in</returns>
        Public Shared Function LoadMostRecentlyUsedSearchFreeText(provider As Provider, numberOfRecords As Integer) As GartaNiaObjectList(Of MostRecentlyUsedSearchFreeText)
            ' Same null guard used by the other loaders.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' Items come back as MostRecentlyUsedSearchFreeText, whose FreeText is the only extra
            ' value serialized for that type.
            Return provider.MostRecentlyUsed.LoadMostRecentlyUsedSearchFreeText(numberOfRecords)
        End Function

        ''' <summary>
        ''' Loads the items from the Most Recently Used database table list
        ''' </summary>
        ''' <param name="provider">Reference to current Provider</param>
        ''' <param name="numberOfDocuments">The maximum number of records to be returned</param>
        Public Shared Function LoadDraftDocuments(provider As Provider, numberOfDocuments As Integer) As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            ' Same null guard used by the other loaders.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' Returns base-typed items; callers needing document-specific members must cast, for
            ' example to MostRecentlyUsedDocument.
            Return provider.MostRecentlyUsed.LoadDraftDocuments(numberOfDocuments)
        End Function

        ''' <summary>
        ''' Loads the items from the Most Recently Used database table list
        ''' </summary>
        ''' <param name="provider">Reference to current Provider</param>
        ''' <param name="numberOfDocuments">The maximum number of records to be returned</param>
        Public Shared Function LoadCheckedOutDocuments(provider As Provider, loadTemplatesOnCheckOut As Boolean, loadAllAgendaDocumentsOnCheckOut As Boolean, Optional numberOfDocuments As Integer = -1) As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            ' Same null guard used by the other loaders.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' The two flags and the count are forwarded in the same order they are declared. When
            ' the caller omits numberOfDocuments, the value -1 is what reaches the provider; this
            ' method gives it no meaning of its own.
            Return provider.MostRecentlyUsed.LoadCheckedOutDocuments(loadTemplatesOnCheckOut, loadAllAgendaDocumentsOnCheckOut, numberOfDocuments)
        End Function

        Public Shared Function LoadMostRecentlyUsedTemplates(provider As Provider, numberOfTemplates As Integer, loadOnlyDocx As Boolean) As GartaNiaObjectList(Of MostRecentlyUsedTemplate)
            ' There is no null check in this method, so a Nothing provider surfaces as a
            ' NullReferenceException from the member access rather than as an
            ' ArgumentNullException.
            Return provider.MostRecentlyUsed.LoadMostRecentlyUsedTemplates(numberOfTemplates, loadOnlyDocx)
        End Function

        ''' <summary>
        ''' Loads the most recently used file and document folder locations for moving files and folders database table list
        ''' </summary>
        Public Shared Function LoadMostRecentlyMoveFileDocumentFolderLocation(provider As Provider, numberOfLocations As Integer) As GartaNiaObjectList(Of MostRecentlyMoveFileDocumentFolderLocation)
            ' Same null guard used by the other loaders.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' Returns MostRecentlyMoveFileDocumentFolderLocation items, whose display name, table
            ' id, description, folder type, file id and lock flags are round-tripped by the
            ' MoveFileLocation branches below.
            Return provider.MostRecentlyUsed.LoadMostRecentlyMoveFileDocumentFolderLocation(numberOfLocations)
        End Function

        ''' <summary>
        '''  Loads the most recently used OU locations for moving OUs and OU folders database table list
        ''' </summary>
        Public Shared Function LoadMostRecentlyMoveOULocation(provider As Provider, numberOfLocations As Integer) As GartaNiaObjectList(Of MostRecentlyMoveOULocation)
            ' Same null guard used by the other loaders.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' Returns MostRecentlyMoveOULocation items, round-tripped by the MoveOULocation
            ' branches with display name, table id, description and OUId.
            Return provider.MostRecentlyUsed.LoadMostRecentlyMoveOULocation(numberOfLocations)
        End Function

        ''' <summary>
        ''' Same null guard used by the other loaders.
        ''' </summary>
        Public Shared Function LoadMostRecentlyKeywordAttachFileDocument(provider As Provider, numberOfRecords As Integer) As GartaNiaObjectList(Of MostRecentlyUsedKeywordAttach)
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' The numberOfRecords limit is forwarded unchanged; the returned list is typed as
            ' MostRecentlyUsedKeywordAttach.
            Return provider.MostRecentlyUsed.LoadMostRecentlyKeywordAttachFileDocument(numberOfRecords)
        End Function

        ''' <summary>
        ''' Convenience overload that logs a document by its Id. The document is checked before the
        ''' provider, so when both are Nothing the exception names document.
        ''' </summary>
        Public Shared Sub LogUsage(provider As Provider, document As Document)
            If document Is Nothing Then
                Throw New ArgumentNullException(NameOf(document))
            End If
            ' Delegates to the (provider, type, recordId) overload, which performs the provider
            ' null check, so that check is not repeated here.
            LogUsage(provider, MostRecentlyUsedId.Document, document.Id)
        End Sub

        ''' <summary>
        ''' Same pattern as the Document overload, using MostRecentlyUsedId.File and the file's Id.
        ''' </summary>
        Public Shared Sub LogUsage(provider As Provider, file As Model.File)
            If file Is Nothing Then
                Throw New ArgumentNullException(NameOf(file))
            End If
            ' Delegates to the (provider, type, recordId) overload, which performs the provider
            ' null check.
            LogUsage(provider, MostRecentlyUsedId.File, file.Id)
        End Sub
#End Region

#Region " Private members "

#End Region

#Region " Public Properties "

        ''' <summary>
        ''' Discriminator that selects the subclass-specific branch in ToXml and the concrete type
        ''' built by FromXml.
        ''' </summary>
        Private _MostRecentlyUsedType As MostRecentlyUsedId
        ''' <summary>
        ''' The setter is Friend, so only code in this assembly, such as FromXml and the provider
        ''' loaders, can change an item's kind.
        ''' </summary>
        Public Property MostRecentlyUsedType() As MostRecentlyUsedId
            Get
                Return _MostRecentlyUsedType
            End Get
            Friend Set(value As MostRecentlyUsedId)
                _MostRecentlyUsedType = value
            End Set
        End Property

        ''' <summary>
        ''' Identifier of the record this usage entry points at; its meaning depends on
        ''' MostRecentlyUsedType.
        ''' </summary>
        Private _RecordId As Integer
        ''' <summary>
        ''' Friend setter, like MostRecentlyUsedType, so the pointed-to record can only be
        ''' reassigned from inside this assembly.
        ''' </summary>
        Public Property RecordId() As Integer
            Get
                Return _RecordId
            End Get
            Friend Set(value As Integer)
                _RecordId = value
            End Set
        End Property

        ''' <summary>
        ''' Publicly settable. FromXml assigns it from the displayName attribute after the subclass
        ''' branch, so the value read here is the one the item ends up with.
        ''' </summary>
        Private _DisplayName As String
        Public Property DisplayName() As String
            Get
                Return _DisplayName
            End Get
            Set(value As String)
                _DisplayName = value
            End Set
        End Property

        ''' <summary>
        ''' Cache for Version_GridDisplayText. Nothing means not yet computed; any other value,
        ''' including String.Empty, is returned as is on later reads.
        ''' </summary>
        Private _Version_GridDisplayText As String
        ''' <summary>
        ''' Returns the version of a document you can display in Win UI
        ''' </summary>
        Public Property Version_GridDisplayText() As String
            Get
                ' Computed lazily on first read and then cached. Assigning Nothing through the
                ' setter makes the next read compute it again.
                If _Version_GridDisplayText Is Nothing Then
                    ' Only document entries have versions. Every other subclass, and the base
                    ' class itself, gets an empty string.
                    If TypeOf Me Is MostRecentlyUsedDocument Then
                        Dim mrudoc = DirectCast(Me, MostRecentlyUsedDocument)
                        Dim majorAndMinor As Boolean = False
                        Dim majorvOnly As Boolean = False
                        Dim minorvOnly As Boolean = False
                        ' Classifies the version into one of three shapes. For example, 3.0 is
                        ' major-only, 3.2 is major-and-minor, and 0.2 is minor-only.
                        If mrudoc.MajorVersion > 0 AndAlso mrudoc.MinorVersion = 0 Then
                            majorvOnly = True
                        ElseIf mrudoc.MajorVersion > 0 AndAlso mrudoc.MinorVersion > 0 Then
                            majorAndMinor = True
                        ElseIf mrudoc.MajorVersion = 0 AndAlso mrudoc.MinorVersion > 0 Then
                            minorvOnly = True
                        End If

                        ' When both MajorVersion and MinorVersion are 0, none of the flags is set,
                        ' so the field stays Nothing. The getter then returns Nothing and tries
                        ' again on every read.
                        If majorvOnly Then
                            ' Minor is 0 here, so version 3 is rendered as "3.0" followed by a
                            ' line break and an empty second line, keeping the two-line layout of
                            ' the other cases.
                            _Version_GridDisplayText = mrudoc.MajorVersion & "." & mrudoc.MinorVersion & vbNewLine & String.Empty
                        ElseIf majorAndMinor Then
                            ' The first line shows the major version with ".0" and the second
                            ' shows the full version in brackets. For example, Major 3 and Minor 2
                            ' give "3.0", a line break, then "(3.2)".
                            _Version_GridDisplayText = mrudoc.MajorVersion & ".0" & vbNewLine & "(" & mrudoc.MajorVersion & "." & mrudoc.MinorVersion & ")"
                        ElseIf minorvOnly Then
                            ' With no major version, only the bracketed version is shown. For
                            ' example, Minor 2 gives "(0.2)" followed by a line break and an empty
                            ' line.
                            _Version_GridDisplayText = "(0." & mrudoc.MinorVersion & ")" & vbNewLine & String.Empty
                        End If
                    Else
                        ' Caching the empty string means the TypeOf test runs once per item for
                        ' non-document entries.
                        _Version_GridDisplayText = String.Empty
                    End If
                End If
                Return _Version_GridDisplayText
            End Get
            Set(value As String)
                _Version_GridDisplayText = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the time as stored. LastUsed_LocalTime treats it as UTC when converting.
        ''' </summary>
        Private _LastUsed As Date
        Public Property LastUsed() As Date
            Get
                Return _LastUsed
            End Get
            Set(value As Date)
                _LastUsed = value
            End Set
        End Property

        ''' <summary>
        ''' A view over LastUsed, not separate storage. Reading calls Date.ToLocalTime, which leaves
        ''' a value whose Kind is already Local unchanged and treats an Unspecified Kind as UTC.
        ''' </summary>
        Public Property LastUsed_LocalTime() As Date
            Get
                Return LastUsed.ToLocalTime
            End Get
            Set(value As Date)
                ' Writing converts back to UTC before storing. Date.ToUniversalTime treats an
                ' Unspecified Kind as local time, so setting then reading round-trips only for
                ' Local or Unspecified inputs.
                LastUsed = value.ToUniversalTime
            End Set
        End Property

        ''' <summary>
        ''' Id of the parent node; it is read together with ParentType, which says what kind of node
        ''' that Id refers to.
        ''' </summary>
        Private _ParentId As Integer
        Public Property ParentId() As Integer
            Get
                Return _ParentId
            End Get
            Set(value As Integer)
                _ParentId = value
            End Set
        End Property

        ''' <summary>
        ''' Written to XML as its Integer value and cast back to NodeType by FromXml, so the enum's
        ''' numeric values must stay stable for stored XML to read back correctly.
        ''' </summary>
        Private _ParentType As NodeType
        Public Property ParentType() As NodeType
            Get
                Return _ParentType
            End Get
            Set(value As NodeType)
                _ParentType = value
            End Set
        End Property

        ''' <summary>
        ''' Usage count as supplied by the loader; this class only stores it and round-trips it as
        ''' timesUsed.
        ''' </summary>
        Private _TimesUsed As Integer
        Public Property TimesUsed() As Integer
            Get
                Return _TimesUsed
            End Get
            Set(value As Integer)
                _TimesUsed = value
            End Set
        End Property

        ''' <summary>
        ''' Stored independently of OfflineState; nothing in this class keeps the two values in
        ''' step.
        ''' </summary>
        Private _IsOffline As Boolean
        Public Property IsOffline() As Boolean
            Get
                Return _IsOffline
            End Get
            Set(value As Boolean)
                _IsOffline = value
            End Set
        End Property

        ''' <summary>
        ''' Although declared on the base, it is written to and read from XML only in the File
        ''' branches, so other kinds lose this flag in an XML round trip.
        ''' </summary>
        Private _IsInFavourites As Boolean
        Public Property IsInFavourites() As Boolean
            Get
                Return _IsInFavourites
            End Get
            Set(value As Boolean)
                _IsInFavourites = value
            End Set
        End Property

        ''' <summary>
        ''' Serialized as its Integer value under offlineState and cast back in FromXml.
        ''' </summary>
        Private _OfflineState As OfflineState
        Public Property OfflineState() As OfflineState
            Get
                Return _OfflineState
            End Get
            Set(value As OfflineState)
                _OfflineState = value
            End Set
        End Property

        ''' <summary>
        ''' Pair with TypeId. Both are written on every ToXml and read unconditionally by FromXml.
        ''' </summary>
        Private _TypeName As String
        Public Property TypeName() As String
            Get
                Return _TypeName
            End Get
            Set(value As String)
                _TypeName = value
            End Set
        End Property

        ''' <summary>
        ''' Numeric counterpart of TypeName; round-tripped as typeId.
        ''' </summary>
        Private _TypeId As Integer
        Public Property TypeId() As Integer
            Get
                Return _TypeId
            End Get
            Set(value As Integer)
                _TypeId = value
            End Set
        End Property

        ''' <summary>
        ''' Optional when reading: FromXml sets it only if a statusId attribute is present,
        ''' otherwise it keeps its default of 0.
        ''' </summary>
        Private _Statusid As Integer
        Public Property StatusId() As Integer
            Get
                Return _Statusid
            End Get
            Set(value As Integer)
                _Statusid = value
            End Set
        End Property

        ''' <summary>
        ''' Optional when reading, like StatusId, so XML without recordString leaves it Nothing.
        ''' </summary>
        Private _RecordString As String
        Public Property RecordString() As String
            Get
                Return _RecordString
            End Get
            Set(value As String)
                _RecordString = value
            End Set
        End Property
#End Region

#Region " Constructor "

        ''' <summary>
        ''' The constructor is Friend, so instances, including subclass instances created through
        ''' MyBase.New, can only be constructed inside this assembly, for example by FromXml or the
        ''' provider.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)

        End Sub

#End Region

#Region " ReadOnly properties "


#End Region

#Region " Public Methods "

        Public Overrides Sub Reload()
            Throw New NotImplementedException
        End Sub

        ''' <summary>
        ''' Writes the common attributes first and then adds kind-specific ones chosen by
        ''' MostRecentlyUsedType. FromXml reads the same attribute names, so renaming any of them
        ''' breaks reading XML produced earlier.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            ' The base class produces the element; every attribute below is written into it, and
            ' that same element is returned.
            Dim element As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "displayName", DisplayName)
            SetAttribute(element, "lastUsed", LastUsed)
            SetAttribute(element, "timesUsed", TimesUsed)
            SetAttribute(element, "recordId", RecordId)
            ' Enums are stored as integers so that FromXml can rebuild them with
            ' CType(GetInteger(...)); the same applies to parentType and offlineState.
            SetAttribute(element, "mostRecentlyUsedType", CType(MostRecentlyUsedType, Integer))
            SetAttribute(element, "parentId", ParentId)
            SetAttribute(element, "parentType", CType(ParentType, Integer))
            SetAttribute(element, "isOffline", IsOffline)
            SetAttribute(element, "offlineState", CType(OfflineState, Integer))
            SetAttribute(element, "typeName", TypeName)
            SetAttribute(element, "typeId", TypeId)
            SetAttribute(element, "statusId", StatusId)
            SetAttribute(element, "recordString", RecordString)
            ' The branch follows the stored type code, not the runtime type. MoveOUFolderLocation,
            ' MoveFolderLocation, Unknown and any other unlisted value add no extra attributes.
            Select Case MostRecentlyUsedType
                Case MostRecentlyUsedId.Document
                    ' Document entries serialize their own extra fields through the subclass's
                    ' ToXml, which receives this element as its parent. If Me is not a
                    ' MostRecentlyUsedDocument, nothing more is written.
                    Dim mruDocument As MostRecentlyUsedDocument = TryCast(Me, MostRecentlyUsedDocument)
                    If Not mruDocument Is Nothing Then
                        mruDocument.ToXml(element)
                    End If
                Case MostRecentlyUsedId.Template
                    ' Same delegation as the Document branch, guarded the same way.
                    Dim mruTemplate As MostRecentlyUsedTemplate = TryCast(Me, MostRecentlyUsedTemplate)
                    If Not mruTemplate Is Nothing Then
                        mruTemplate.ToXml(element)
                    End If
                Case MostRecentlyUsedId.File
                    ' This branch uses the TryCast result directly, so it relies on the type code
                    ' File being set only on MostRecentlyUsedFile instances.
                    Dim mruFile As MostRecentlyUsedFile = TryCast(Me, MostRecentlyUsedFile)
                    ' Enum values such as SynchronizeSource are again written as integers so
                    ' FromXml can cast them back.
                    SetAttribute(element, "summary", mruFile.Summary)
                    SetAttribute(element, "synchronizeSource", CType(mruFile.SynchronizeSource, Integer))
                    SetAttribute(element, "number", mruFile.Number)
                    SetAttribute(element, "title", mruFile.Title)
                    SetAttribute(element, "displayNamePattern", mruFile.DisplayNamePattern)
                    SetAttribute(element, "description", mruFile.Description)
                    SetAttribute(element, "status", mruFile.Status)
                    SetAttribute(element, "fileId", mruFile.FileId)
                    SetAttribute(element, "createdBy", mruFile.CreatedBy)
                    SetAttribute(element, "hasChildren", mruFile.HasChildren)
                    SetAttribute(element, "hasDocuments", mruFile.HasDocuments)
                    SetAttribute(element, "hasShortcut", mruFile.HasShortcut)
                    SetAttribute(element, "hasWebPage", mruFile.HasWebPage)
                    SetAttribute(element, "pacReferenceId", mruFile.PACReferenceId)
                    SetAttribute(element, "hasAgendaFolder", mruFile.HasAgendaFolder)
                    ' The only place IsInFavourites, FileTypeIconId and FileStatusIconId are
                    ' serialized; the matching reads exist only in FromXml's File branch.
                    SetAttribute(element, "isInFavourites", mruFile.IsInFavourites)
                    SetAttribute(element, "locked", mruFile.Locked)
                    SetAttribute(element, "fileTypeIconId", mruFile.FileTypeIconId)
                    SetAttribute(element, "fileStatusIconId", mruFile.FileStatusIconId)
                Case MostRecentlyUsedId.MetaField
                    Dim mruMetaFields As MostRecentlyUsedMetaFields = TryCast(Me, MostRecentlyUsedMetaFields)
                    ' The id is always written for this type, while the field definition is nested
                    ' as a child named metaField only when one is loaded.
                    SetAttribute(element, "metaFieldId", mruMetaFields.MetaFieldId)
                    ' Skipping a Nothing MetaField avoids calling ToXml on Nothing; FromXml still
                    ' calls Field.FromXml for the same name in either case.
                    If Not mruMetaFields.MetaField Is Nothing Then
                        mruMetaFields.MetaField.ToXml(element, "metaField")
                    End If
                Case MostRecentlyUsedId.FileOutlook
                    Dim mruFileOutlook As MostRecentlyUsedFileOutlook = TryCast(Me, MostRecentlyUsedFileOutlook)
                    ' Outlook file entries carry only the summary and synchronize source beyond
                    ' the common attributes.
                    SetAttribute(element, "summary", mruFileOutlook.Summary)
                    SetAttribute(element, "synchronizeSource", CType(mruFileOutlook.SynchronizeSource, Integer))
                Case MostRecentlyUsedId.FileFolderOutlook
                    Dim mostRecentlyUsedFolderOutlook As MostRecentlyUsedFileFolderOutlook = TryCast(Me, MostRecentlyUsedFileFolderOutlook)
                    ' Outlook folder entries add only the owning file id.
                    SetAttribute(element, "fileId", mostRecentlyUsedFolderOutlook.FileId)
                Case MostRecentlyUsedId.FileType
                    Dim mruFileType As MostRecentlyUsedFileType = TryCast(Me, MostRecentlyUsedFileType)
                    ' Rewrites displayName, already written above, using the value as seen through
                    ' the subclass reference.
                    SetAttribute(element, "displayName", mruFileType.DisplayName)
                    SetAttribute(element, "iconId", mruFileType.IconId)
                Case MostRecentlyUsedId.SearchCriteria
                    Dim mruSearchCriteria As MostRecentlyUsedSearchCriteria = TryCast(Me, MostRecentlyUsedSearchCriteria)
                    SetAttribute(element, "displayName", mruSearchCriteria.DisplayName)
                Case MostRecentlyUsedId.FavouriteFolder
                    Dim mostRecentlyFavouriteFolder As MostRecentlyUsedFavouriteFolder = TryCast(Me, MostRecentlyUsedFavouriteFolder)
                    ' TableId is stored as its integer value and cast back to TableId by FromXml.
                    SetAttribute(element, "tableId", CType(mostRecentlyFavouriteFolder.TableId, Integer))
                Case MostRecentlyUsedId.MoveFileLocation
                    Dim mostRecentlyUsedMoveFileLocation As MostRecentlyMoveFileDocumentFolderLocation = TryCast(Me, MostRecentlyMoveFileDocumentFolderLocation)
                    SetAttribute(element, "displayName", mostRecentlyUsedMoveFileLocation.DisplayName)
                    SetAttribute(element, "tableId", CType(mostRecentlyUsedMoveFileLocation.TableId, Integer))
                    SetAttribute(element, "description", mostRecentlyUsedMoveFileLocation.Description)
                    ' Only folderType is written; FromXml also understands an isImageFolder
                    ' attribute and gives it precedence when present.
                    SetAttribute(element, "folderType", CType(mostRecentlyUsedMoveFileLocation.FolderType, Integer))
                    SetAttribute(element, "fileId", mostRecentlyUsedMoveFileLocation.FileId)
                    SetAttribute(element, "hasWebPage", mostRecentlyUsedMoveFileLocation.HasWebPage)
                    SetAttribute(element, "locked", mostRecentlyUsedMoveFileLocation.Locked)
                    SetAttribute(element, "parentFileIsLocked", mostRecentlyUsedMoveFileLocation.ParentFileIsLocked)
                Case MostRecentlyUsedId.MoveOULocation
                    ' OU move targets add display name, table id, description and OUId; FromXml
                    ' reads each of these only when present.
                    Dim mostRecentlyUsedMoveOULocation As MostRecentlyMoveOULocation = TryCast(Me, MostRecentlyMoveOULocation)
                    SetAttribute(element, "displayName", mostRecentlyUsedMoveOULocation.DisplayName)
                    SetAttribute(element, "tableId", CType(mostRecentlyUsedMoveOULocation.TableId, Integer))
                    SetAttribute(element, "description", mostRecentlyUsedMoveOULocation.Description)
                    SetAttribute(element, "OUId", mostRecentlyUsedMoveOULocation.OUId)
                Case MostRecentlyUsedId.AddressBookSearchMetaField
                    Dim mruAddressBookSearchMetaFields As MostRecentlyUsedAddressBookSearchMetaFields = TryCast(Me, MostRecentlyUsedAddressBookSearchMetaFields)
                    ' Same layout as the MetaField branch, so FromXml can read both with identical
                    ' code.
                    SetAttribute(element, "metaFieldId", mruAddressBookSearchMetaFields.MetaFieldId)
                    If Not mruAddressBookSearchMetaFields.MetaField Is Nothing Then
                        mruAddressBookSearchMetaFields.MetaField.ToXml(element, "metaField")
                    End If
                Case MostRecentlyUsedId.Subject
                    Dim mruSubject As MostRecentlyUsedSubject = TryCast(Me, MostRecentlyUsedSubject)
                    ' All four subject values are written; FromXml reads them without checking
                    ' that the attributes exist.
                    SetAttribute(element, "subjectId", mruSubject.SubjectId)
                    SetAttribute(element, "subject", mruSubject.Subject)
                    SetAttribute(element, "description", mruSubject.Description)
                    SetAttribute(element, "userGroups", mruSubject.UserGroups)
                Case MostRecentlyUsedId.Account
                    Dim mruAccount As MostRecentlyUsedAccount = TryCast(Me, MostRecentlyUsedAccount)
                    ' Account entries mirror the subject layout with account id and name in place
                    ' of subject id and name.
                    SetAttribute(element, "accountId", mruAccount.AccountId)
                    SetAttribute(element, "account", mruAccount.Account)
                    SetAttribute(element, "description", mruAccount.Description)
                    SetAttribute(element, "userGroups", mruAccount.UserGroups)
                Case MostRecentlyUsedId.SearchTitle
                    Dim mruSearchTitle As MostRecentlyUsedSearchTitle = TryCast(Me, MostRecentlyUsedSearchTitle)
                    ' The search title is the only extra value for this kind.
                    SetAttribute(element, "title", mruSearchTitle.Title)
                Case MostRecentlyUsedId.SearchFreeText
                    Dim mruSearchFreeText As MostRecentlyUsedSearchFreeText = TryCast(Me, MostRecentlyUsedSearchFreeText)
                    ' The free text is the only extra value for this kind.
                    SetAttribute(element, "freeText", mruSearchFreeText.FreeText)
            End Select
            Return element
        End Function

        ''' <summary>
        ''' Rebuilds an item from an element written by ToXml. It first picks and fills the concrete
        ''' subclass from the type code, then sets the common fields on whatever instance was
        ''' chosen.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As MostRecentlyUsedBaseItem
            ' The default base instance is what gets returned for type codes without a case below,
            ' such as MoveFolderLocation or MoveOUFolderLocation.
            Dim mru As New MostRecentlyUsedBaseItem(provider)
            ' The type code has to be read before anything else because it decides which class is
            ' instantiated; every case replaces the default instance.
            Dim mruId As MostRecentlyUsedId = CType(GetInteger(currentElement, "mostRecentlyUsedType"), MostRecentlyUsedId)
            Select Case mruId
                Case MostRecentlyUsedId.Template
                    mru = New MostRecentlyUsedTemplate(provider)
                    ' Document and template entries parse their own attributes through the
                    ' subclass's FromXml, mirroring the delegation in ToXml.
                    DirectCast(mru, MostRecentlyUsedTemplate).FromXml(currentElement)
                Case MostRecentlyUsedId.Document
                    mru = New MostRecentlyUsedDocument(provider)
                    DirectCast(mru, MostRecentlyUsedDocument).FromXml(currentElement)
                Case MostRecentlyUsedId.File
                    mru = New MostRecentlyUsedFile(provider)
                    With DirectCast(mru, MostRecentlyUsedFile)
                        .Summary = GetString(currentElement, "summary")
                        ' Optional attributes are read only when present, so absent ones leave the
                        ' new instance's defaults in place rather than depending on what
                        ' GetInteger or GetString return for a missing name.
                        If Not currentElement.Attributes("synchronizeSource") Is Nothing Then
                            .SynchronizeSource = CType(GetInteger(currentElement, "synchronizeSource"), SynchronizeSource)
                        End If
                        If Not currentElement.Attributes("number") Is Nothing Then
                            .Number = GetString(currentElement, "number")
                        End If
                        If Not currentElement.Attributes("title") Is Nothing Then
                            .Title = GetString(currentElement, "title")
                        End If
                        If Not currentElement.Attributes("displayNamePattern") Is Nothing Then
                            .DisplayNamePattern = GetString(currentElement, "displayNamePattern")
                        End If
                        If Not currentElement.Attributes("description") Is Nothing Then
                            .Description = GetString(currentElement, "description")
                        End If
                        ' Status and FileId are read without a presence check, unlike the
                        ' surrounding attributes, so this branch expects both to be in the
                        ' element.
                        .Status = GetInteger(currentElement, "status")
                        .FileId = GetInteger(currentElement, "fileId")
                        If Not currentElement.Attributes("createdBy") Is Nothing Then
                            .CreatedBy = GetInteger(currentElement, "createdBy")
                        End If
                        If Not currentElement.Attributes("hasChildren") Is Nothing Then
                            .HasChildren = GetBoolean(currentElement, "hasChildren")
                        End If
                        If Not currentElement.Attributes("hasDocuments") Is Nothing Then
                            .HasDocuments = GetBoolean(currentElement, "hasDocuments")
                        End If
                        If Not currentElement.Attributes("hasShortcut") Is Nothing Then
                            .HasShortcut = GetBoolean(currentElement, "hasShortcut")
                        End If
                        If Not currentElement.Attributes("hasWebPage") Is Nothing Then
                            .HasWebPage = GetBoolean(currentElement, "hasWebPage")
                        End If
                        If Not currentElement.Attributes("pacReferenceId") Is Nothing Then
                            .PACReferenceId = GetInteger(currentElement, "pacReferenceId")
                        End If
                        If Not currentElement.Attributes("hasAgendaFolder") Is Nothing Then
                            .HasAgendaFolder = GetBoolean(currentElement, "hasAgendaFolder")
                        End If
                        If Not currentElement.Attributes("isInFavourites") Is Nothing Then
                            ' The only place IsInFavourites is restored; for every other kind it
                            ' stays False after FromXml.
                            .IsInFavourites = GetBoolean(currentElement, "isInFavourites")
                        End If
                        If Not currentElement.Attributes("locked") Is Nothing Then
                            .Locked = GetBoolean(currentElement, "locked")
                        End If
                        If Not currentElement.Attributes("fileTypeIconId") Is Nothing Then
                            ' FileTypeIconId and FileStatusIconId are base-class properties
                            ' restored only here, matching where ToXml writes them.
                            .FileTypeIconId = GetInteger(currentElement, "fileTypeIconId")
                        End If
                        If Not currentElement.Attributes("fileStatusIconId") Is Nothing Then
                            .FileStatusIconId = GetInteger(currentElement, "fileStatusIconId")
                        End If
                    End With
                Case MostRecentlyUsedId.MetaField
                    mru = New MostRecentlyUsedMetaFields(provider)
                    With DirectCast(mru, MostRecentlyUsedMetaFields)
                        ' The meta field id is read unconditionally, matching ToXml, which always
                        ' writes it for this type.
                        .MetaFieldId = GetInteger(currentElement, "metaFieldId")
                        ' Field.FromXml is called whether or not a metaField child was written;
                        ' what it returns when that child is missing is determined by
                        ' Field.FromXml.
                        .MetaField = Model.MetaForms.Field.FromXml(provider, currentElement, "metaField")
                    End With
                Case MostRecentlyUsedId.FileOutlook
                    mru = New MostRecentlyUsedFileOutlook(provider)
                    With DirectCast(mru, MostRecentlyUsedFileOutlook)
                        ' The summary is read unconditionally while synchronizeSource is optional,
                        ' matching the File branch.
                        .Summary = GetString(currentElement, "summary")
                        If Not currentElement.Attributes("synchronizeSource") Is Nothing Then
                            .SynchronizeSource = CType(GetInteger(currentElement, "synchronizeSource"), SynchronizeSource)
                        End If
                    End With
                Case MostRecentlyUsedId.FileFolderOutlook
                    mru = New MostRecentlyUsedFileFolderOutlook(provider)
                    With DirectCast(mru, MostRecentlyUsedFileFolderOutlook)
                        ' The only extra value for Outlook folder entries.
                        .FileId = GetInteger(currentElement, "fileId")
                    End With
                Case MostRecentlyUsedId.FileType
                    mru = New MostRecentlyUsedFileType(provider)
                    With DirectCast(mru, MostRecentlyUsedFileType)
                        ' This displayName is overwritten by the unconditional assignment after
                        ' the Select, which reads the same attribute.
                        If Not currentElement.Attributes("displayName") Is Nothing Then
                            .DisplayName = GetString(currentElement, "displayName")
                        End If
                        ' HasAttribute is equivalent here to the Attributes(...) Is Nothing checks
                        ' used elsewhere.
                        If currentElement.HasAttribute("iconId") Then
                            .IconId = GetInteger(currentElement, "iconId")
                        End If
                    End With
                Case MostRecentlyUsedId.SearchCriteria
                    mru = New MostRecentlyUsedSearchCriteria(provider)
                    With DirectCast(mru, MostRecentlyUsedSearchCriteria)
                        If Not currentElement.Attributes("displayName") Is Nothing Then
                            .DisplayName = GetString(currentElement, "displayName")
                        End If
                    End With
                Case MostRecentlyUsedId.FavouriteFolder
                    mru = New MostRecentlyUsedFavouriteFolder(provider)
                    With DirectCast(mru, MostRecentlyUsedFavouriteFolder)
                        If Not currentElement.Attributes("tableId") Is Nothing Then
                            ' The integer is cast back to TableId; a value outside the enum's
                            ' named members is kept as is, as Visual Basic allows for enum casts.
                            .TableId = CType(GetInteger(currentElement, "tableId"), TableId)
                        End If
                    End With
                Case MostRecentlyUsedId.MoveFileLocation
                    mru = New MostRecentlyMoveFileDocumentFolderLocation(provider)
                    With DirectCast(mru, MostRecentlyMoveFileDocumentFolderLocation)
                        If Not currentElement.Attributes("displayName") Is Nothing Then
                            .DisplayName = GetString(currentElement, "displayName")
                        End If
                        If Not currentElement.Attributes("tableId") Is Nothing Then
                            .TableId = CType(GetInteger(currentElement, "tableId"), TableId)
                        End If
                        If Not currentElement.Attributes("description") Is Nothing Then
                            .Description = GetString(currentElement, "description")
                        End If
                        ' When both attributes exist, isImageFolder wins and folderType is
                        ' ignored. For example, isImageFolder=1 with folderType=2 gives FolderType
                        ' 1. ToXml writes only folderType.
                        If Not currentElement.Attributes("isImageFolder") Is Nothing Then
                            .FolderType = CType(GetInteger(currentElement, "isImageFolder"), FileFolder.FolderTypes)
                        ElseIf Not currentElement.Attributes("folderType") Is Nothing Then
                            .FolderType = CType(GetInteger(currentElement, "folderType"), FileFolder.FolderTypes)
                        End If
                        If Not currentElement.Attributes("fileId") Is Nothing Then
                            .FileId = GetInteger(currentElement, "fileId")
                        End If
                        If Not currentElement.Attributes("hasWebPage") Is Nothing Then
                            .HasWebPage = GetBoolean(currentElement, "hasWebPage")
                        End If
                        If Not currentElement.Attributes("locked") Is Nothing Then
                            .Locked = GetBoolean(currentElement, "locked")
                        End If
                        If Not currentElement.Attributes("parentFileIsLocked") Is Nothing Then
                            .ParentFileIsLocked = GetBoolean(currentElement, "parentFileIsLocked")
                        End If
                    End With
                Case MostRecentlyUsedId.MoveOULocation
                    mru = New MostRecentlyMoveOULocation(provider)
                    With DirectCast(mru, MostRecentlyMoveOULocation)
                        If Not currentElement.Attributes("displayName") Is Nothing Then
                            .DisplayName = GetString(currentElement, "displayName")
                        End If
                        If Not currentElement.Attributes("tableId") Is Nothing Then
                            .TableId = CType(GetInteger(currentElement, "tableId"), TableId)
                        End If
                        If Not currentElement.Attributes("description") Is Nothing Then
                            .Description = GetString(currentElement, "description")
                        End If
                        If Not currentElement.Attributes("OUId") Is Nothing Then
                            ' The OU id is optional on read; when absent it keeps the new
                            ' instance's default value.
                            .OUId = GetInteger(currentElement, "OUId")
                        End If
                    End With
                Case MostRecentlyUsedId.AddressBookSearchMetaField
                    mru = New MostRecentlyUsedAddressBookSearchMetaFields(provider)
                    With DirectCast(mru, MostRecentlyUsedAddressBookSearchMetaFields)
                        ' Same reading logic as the MetaField branch, since ToXml writes both
                        ' kinds the same way.
                        .MetaFieldId = GetInteger(currentElement, "metaFieldId")
                        .MetaField = Model.MetaForms.Field.FromXml(provider, currentElement, "metaField")
                    End With
                Case MostRecentlyUsedId.Subject
                    mru = New MostRecentlyUsedSubject(provider)
                    With DirectCast(mru, MostRecentlyUsedSubject)
                        ' Subject values are read without presence checks, matching ToXml, which
                        ' always writes all four for this kind.
                        .SubjectId = GetInteger(currentElement, "subjectId")
                        .Subject = GetString(currentElement, "subject")
                        .Description = GetString(currentElement, "description")
                        .UserGroups = GetString(currentElement, "userGroups")
                    End With
                Case MostRecentlyUsedId.Account
                    mru = New MostRecentlyUsedAccount(provider)
                    With DirectCast(mru, MostRecentlyUsedAccount)
                        ' Account values are read without presence checks, mirroring the Subject
                        ' branch.
                        .AccountId = GetInteger(currentElement, "accountId")
                        .Account = GetString(currentElement, "account")
                        .Description = GetString(currentElement, "description")
                        .UserGroups = GetString(currentElement, "userGroups")
                    End With
                Case MostRecentlyUsedId.SearchTitle
                    mru = New MostRecentlyUsedSearchTitle(provider)
                    With DirectCast(mru, MostRecentlyUsedSearchTitle)
                        ' The only extra value for search-title entries.
                        .Title = GetString(currentElement, "title")
                    End With
                Case MostRecentlyUsedId.SearchFreeText
                    mru = New MostRecentlyUsedSearchFreeText(provider)
                    With DirectCast(mru, MostRecentlyUsedSearchFreeText)
                        ' The only extra value for free-text search entries.
                        .FreeText = GetString(currentElement, "freeText")
                    End With
            End Select
            ' Common fields are set after the subclass branch. Because mru is declared as the base
            ' class and DisplayName is not Overridable, this assignment sets the base property and
            ' replaces any value given to it above.
            mru.DisplayName = GetString(currentElement, "displayName")
            mru.LastUsed = GetDate(currentElement, "lastUsed")
            mru.TimesUsed = GetInteger(currentElement, "timesUsed")
            ' The type code is read again and set through the Friend setter, so even the base
            ' instance returned for unhandled codes keeps its original MostRecentlyUsedType.
            mru.MostRecentlyUsedType = CType(GetInteger(currentElement, "mostRecentlyUsedType"), MostRecentlyUsedId)
            mru.RecordId = GetInteger(currentElement, "recordId")
            mru.ParentId = GetInteger(currentElement, "parentId")
            mru.ParentType = CType(GetInteger(currentElement, "parentType"), NodeType)
            mru.IsOffline = GetBoolean(currentElement, "isOffline")
            mru.OfflineState = CType(GetInteger(currentElement, "offlineState"), OfflineState)
            mru.TypeName = GetString(currentElement, "typeName")
            mru.TypeId = GetInteger(currentElement, "typeId")
            ' statusId and recordString are optional, so elements lacking them still load, with
            ' StatusId left at 0 and RecordString left Nothing.
            If Not currentElement.Attributes("statusId") Is Nothing Then
                mru.StatusId = GetInteger(currentElement, "statusId")
            End If
            If Not currentElement.Attributes("recordString") Is Nothing Then
                mru.RecordString = GetString(currentElement, "recordString")
            End If
            ' Permission properties, IsInFavourites for non-file kinds, and the cached version
            ' text are not restored here; they stay at their defaults or are recomputed.
            Return mru
        End Function

        ''' <summary>
        ''' Loads the most recently used file folders outlook database table list
        ''' </summary>
        ''' <param name="provider">Reference to current Provider</param>
        ''' <param name="number">Maximum number of records to return</param>
        ''' <returns> Returns a GartaNiaObjectList of MostRecentlyUsedBaseItem</returns>
        ''' <remarks>Loading based on type: MostRecentlyUsedFileFolderOutlook</remarks>
        Public Shared Function LoadMostRecentlyUsedFileFoldersOutlook(provider As Provider, number As Integer) As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            ' Same null guard used by the other loaders.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' The count is forwarded as given, and the list is returned base-typed even though the
            ' entries are described as Outlook folder items.
            Return provider.MostRecentlyUsed.LoadMostRecentlyUsedFileFoldersOutlook(number)
        End Function


        ''' <summary>
        ''' Loads by an enum type code, so any MostRecentlyUsedId, including kinds without a
        ''' dedicated loader, can be fetched.
        ''' </summary>
        Public Shared Function LoadMRUByType(provider As Provider, type As MostRecentlyUsedId, number As Integer) As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' Both the type and the limit are forwarded unchanged; the provider decides which
            ' subclass instances to produce.
            Return provider.MostRecentlyUsed.LoadMRUByType(type, number)
        End Function

        ''' <summary>
        ''' Takes the type as a raw Integer, so callers can pass codes that have no named
        ''' MostRecentlyUsedId member.
        ''' </summary>
        Public Shared Function LoadMRUByTypeId(provider As Provider, type As Integer, number As Integer) As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' The integer is forwarded without conversion to MostRecentlyUsedId.
            Return provider.MostRecentlyUsed.LoadMRUByTypeId(type, number)
        End Function

        ''' <summary>
        ''' Delete all items from the Most Recently Used database table list filtered by user id and MRU type
        ''' </summary>
        ''' <param name="provider">Reference to current Provider</param>
        ''' <param name="userid">User id to delete the MRU record</param>
        ''' <param name="MRUId">Description field of type MostRecentlyUsedId</param>
        Public Shared Sub Delete(provider As Provider, userid As Integer, MRUId As MostRecentlyUsedId)
            ' The user id is supplied by the caller rather than taken from the provider, so this
            ' can clear another user's list of the given type.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' Removes every entry of this kind for the user, in contrast to the four-argument
            ' overload, which targets one record.
            provider.MostRecentlyUsed.Delete(userid, MRUId)
        End Sub

        ''' <summary>
        ''' Delete a specific record from the Most Recently Used database table list filtered by user id, MRU type and the record id
        ''' </summary>
        ''' <param name="provider">Reference to current Provider</param>
        ''' <param name="userId">User id to delete the MRU record</param>
        ''' <param name="mruId">Description field of type MostRecentlyUsedId</param>
        ''' <param name="recordId">Description field of type Integer</param>
        Public Shared Sub Delete(provider As Provider, userId As Integer, mruId As MostRecentlyUsedId, recordId As Integer)
            ' Same guard as the type-wide Delete overload.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' Narrows the delete to one record by adding recordId to the user and type filter.
            provider.MostRecentlyUsed.Delete(userId, mruId, recordId)
        End Sub

        ''' <summary>
        ''' Generic function which calls the SQL provider function to create log entry for specific record which is used
        ''' </summary>
        ''' <param name="provider">Reference to current Provider</param>
        ''' <param name="type">Description field of type MostRecentlyUsedId</param>
        ''' <param name="recordId">Description field of type Integer</param>
        ''' <param name="recordString">Description field of type String</param>
        Public Shared Sub LogUsage(provider As Provider, type As MostRecentlyUsedId, recordId As Integer, recordString As String)
            ' Unlike the sibling overloads, a Nothing provider here raises ArgumentException, with
            ' the parameter name used as the exception message.
            If provider Is Nothing Then
                Throw New ArgumentException(NameOf(provider))
            End If
            ' Passes both the numeric id and the string so the provider can record them together.
            provider.MostRecentlyUsed.LogUsage(type, recordId, recordString)
        End Sub


        ''' <summary>
        ''' Call function to create a log entry for a specific record which is used
        ''' </summary>
        ''' <param name="provider">Reference to current Provider</param>
        ''' <param name="type">Description field of type MostRecentlyUsedId</param>
        ''' <param name="recordId">Description field of type Integer</param>
        Public Shared Sub LogUsage(provider As Provider, type As MostRecentlyUsedId, recordId As Integer)
            ' Central id-based overload; the Document and File overloads and LogMoveUsage all end
            ' up here.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' Logging is done by the provider in a single call; this method neither batches nor
            ' de-duplicates.
            provider.MostRecentlyUsed.LogUsage(type, recordId)
        End Sub

        ''' <summary>
        ''' String-only variant for entries identified by text rather than by a record id.
        ''' </summary>
        Public Shared Sub LogUsage(provider As Provider, type As MostRecentlyUsedId, recordString As String)
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' Calls the provider's separately named LogUsageString instead of LogUsage, so
            ' string-only entries take a different provider path from the id-based ones.
            provider.MostRecentlyUsed.LogUsageString(type, recordString)
        End Sub

        ''' <summary>
        ''' Integer counterpart of the string overload, for type codes given as raw integers.
        ''' </summary>
        Public Shared Sub LogUsageIntMRU(provider As Provider, type As Integer, recordString As String)
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' The integer type code is forwarded without conversion to MostRecentlyUsedId.
            provider.MostRecentlyUsed.LogUsageIntMRU(type, recordString)
        End Sub

        ''' <summary>
        ''' Records where something was moved, choosing the usage type from the kind of target node.
        ''' </summary>
        Public Shared Sub LogMoveUsage(provider As Provider, targetNodeType As NodeType, recordId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If

            ' Unknown serves as the "no mapping" marker, checked after the Select.
            Dim type As MostRecentlyUsedId = MostRecentlyUsedId.Unknown
            ' For example, NodeType.FileFolder maps to MoveFolderLocation and NodeType.ou maps to
            ' MoveOULocation. Any other node type leaves Unknown.
            Select Case targetNodeType
                Case NodeType.ou
                    type = MostRecentlyUsedId.MoveOULocation
                Case NodeType.ouFolder
                    type = MostRecentlyUsedId.MoveOUFolderLocation
                Case NodeType.File
                    type = MostRecentlyUsedId.MoveFileLocation
                Case NodeType.FileFolder
                    type = MostRecentlyUsedId.MoveFolderLocation
            End Select

            ' Unmapped targets are silently skipped, so only moves to OUs, OU folders, files and
            ' file folders are logged. FromXml has no case for the two folder location types, so
            ' those entries deserialize as plain base items.
            If type <> MostRecentlyUsedId.Unknown Then
                LogUsage(provider, type, recordId)
            End If
        End Sub

        ''' <summary>
        ''' Call function for calling the SQL provider function to create log entry for multiple records (record list) which is used
        ''' </summary>
        ''' <param name="provider">Reference to current Provider</param>
        ''' <param name="type">Description field of type MostRecentlyUsedId</param>
        ''' <param name="recordList">Description field of type String</param>
        Public Shared Sub LogUsageByList(provider As Provider, type As MostRecentlyUsedId, recordList As String)
            ' Same null guard used by the other logging methods.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' The record list is forwarded as a single string; its format and splitting are
            ' handled by the provider.
            provider.MostRecentlyUsed.LogUsageByList(type, recordList)
        End Sub

        ''' <summary>
        ''' Loads the items from the Most Recently Used database table list
        ''' </summary>
        ''' <param name="provider">Reference to current Provider</param>
        ''' <returns>Returns a list of all most recently used file types grouped by file type from the user logged in </returns>
        Public Shared Function LoadMostRecentlyUsedFileTypes(provider As Provider) As GartaNiaObjectList(Of MostRecentlyUsedFileType)
            ' Same null guard used by the loaders above.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' Takes no count, so how many file types come back is decided by the provider.
            Return provider.MostRecentlyUsed.LoadMostRecentlyUsedFileTypes()
        End Function


        Public Shared Function LoadMostRecentlyUsedSearchCriterias(provider As Provider) As GartaNiaObjectList(Of MostRecentlyUsedSearchCriteria)
            ' Same null guard used by the loaders above.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' Takes no count, like LoadMostRecentlyUsedFileTypes.
            Return provider.MostRecentlyUsed.LoadMostRecentlyUsedSearchCriterias()
        End Function

        Public Shared Function LoadMostRecentlyUsedFavouriteFolders(provider As Provider, tableId As TableId) As GartaNiaObjectList(Of MostRecentlyUsedFavouriteFolder)
            ' Same null guard used by the loaders above.
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            ' The tableId is forwarded so the provider returns favourite folders for that table
            ' only; the same TableId value is what ToXml stores for favourite folder entries.
            Return provider.MostRecentlyUsed.LoadMostRecentlyUsedFavouriteFolders(tableId)
        End Function

#Region " IObjectWithPermissions Members "

        ''' <summary>
        ''' The permission properties are plain auto-properties set by whoever loads the item. ToXml
        ''' and FromXml do not carry them, so they are lost in an XML round trip.
        ''' </summary>
        Public Property PermissionRootRecordId As Integer Implements IObjectWithPermissions.PermissionRootRecordId
        Public Property PermissionRootTableId As TableId Implements IObjectWithPermissions.PermissionRootTableId
        Public Property PermissionsDisconnected As Boolean Implements IObjectWithPermissions.PermissionsDisconnected

#End Region

        ''' <summary>
        ''' Defaults to 0. It is serialized and restored only in the File branches of ToXml and
        ''' FromXml.
        ''' </summary>
        Private _FileStatusIconId As Integer = 0
        Public Property FileStatusIconId As Integer
            Get
                Return _FileStatusIconId
            End Get
            Set
                _FileStatusIconId = Value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to 0, with the same File-only XML handling as FileStatusIconId.
        ''' </summary>
        Private _FileTypeIconId As Integer = 0
        Public Property FileTypeIconId As Integer
            Get
                Return _FileTypeIconId
            End Get
            Set
                _FileTypeIconId = Value
            End Set
        End Property

#End Region

    End Class
End Namespace
