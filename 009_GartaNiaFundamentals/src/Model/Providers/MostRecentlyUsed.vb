' Declares the abstract contract for reading and writing usage lists. These cover recently used,
' frequently used, favourite, draft and checked-out documents and files, plus lists of templates,
' file types, search criteria, folders, move locations, keywords, subjects and search text. A
' concrete subclass built with a Provider implements every MustOverride member, and the base
' supplies only the constructor and XML parsing. Writes go through the LogUsage family and Delete,
' and reads go through the Load family. Some members name the list by an Enums.MostRecentlyUsedId
' value and some by a plain Integer.
Namespace Model.Providers
  Public MustInherit Class MostRecentlyUsed
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem)

    Public MustOverride Function LoadMostRecentlyUsedFileFoldersOutlook(ByVal numberOfFileFolders As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)
    ''' <summary>
    ''' Takes separate counts for documents and files but returns one list of base items, so how the
    ''' two kinds are ordered or interleaved is left to the implementation.
    ''' </summary>
    Public MustOverride Function LoadMostRecentlyUsedDocumentsAndFiles(ByVal numberOfDocuments As Integer, ByVal numberOfFiles As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)
    Public MustOverride Function LoadMostRecentlyUsedDocuments(ByVal numberOfDocuments As Integer, ByVal includeAgendaItems As Boolean) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)
    Public MustOverride Function LoadMostRecentlyUsedDocumentsByDocumentFormat(ByVal numberOfDocuments As Integer, ByVal documentFormatId As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)
    Public MustOverride Function LoadMostFrequentlyUsedDocumentsAndFiles(ByVal numberOfDocuments As Integer, ByVal numberOfFiles As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)

    Public MustOverride Function LoadFavouriteDocumentsAndFiles(ByVal numberOfDocuments As Integer, ByVal numberOfFiles As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)

    Public MustOverride Function LoadDraftDocuments(ByVal numberOfDocuments As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)
    Public MustOverride Function LoadCheckedOutDocuments(ByVal loadTemplatesOnCheckOut As Boolean, ByVal loadAllAgendaDocumentsOnCheckOut As Boolean, ByVal numberOfDocuments As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)
    ''' <summary>
    ''' Returns MostRecentlyUsedTemplate elements instead of the base item type used by the other
    ''' document loaders, so its result is a differently typed list.
    ''' </summary>
    Public MustOverride Function LoadMostRecentlyUsedTemplates(ByVal numberOfTemplates As Integer, ByVal loadOnlyDocx As Boolean) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedTemplate)
    ''' <summary>
    ''' This lookup is typed by Enums.MostRecentlyUsedId, while LoadMRUByTypeId below takes the list
    ''' type as a plain Integer.
    ''' </summary>
    Public MustOverride Function LoadMRUByType(ByVal type As Enums.MostRecentlyUsedId, ByVal number As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)
    Public MustOverride Function LoadMRUByTypeId(ByVal type As Integer, ByVal number As Integer) As GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)

    ''' <summary>
    ''' The LogUsage overloads take a record id, optionally with a string. LogUsageString takes only
    ''' a string, and LogUsageIntMRU takes a string with an Integer type in place of the enum.
    ''' </summary>
    Public MustOverride Sub LogUsage(ByVal type As Enums.MostRecentlyUsedId, ByVal recordId As Integer)
    Public MustOverride Sub LogUsage(ByVal type As Enums.MostRecentlyUsedId, ByVal recordId As Integer, ByVal recordString As String)
    Public MustOverride Overloads Sub LogUsageIntMRU(ByVal type As Integer, ByVal recordString As String)
    Public MustOverride Sub LogUsageString(ByVal type As Enums.MostRecentlyUsedId, ByVal recordString As String)
    ''' <summary>
    ''' The two Delete overloads differ only in that the second adds a recordId after the user and
    ''' list type.
    ''' </summary>
    Public MustOverride Sub Delete(ByVal userId As Integer, ByVal MRUId As Enums.MostRecentlyUsedId)
    Public MustOverride Sub Delete(ByVal userId As Integer, ByVal mruId As Enums.MostRecentlyUsedId, ByVal recordId As Integer)
  ''' <summary>
  ''' The records arrive as one String rather than a collection, so caller and implementation must
  ''' agree on how entries are separated.
  ''' </summary>
  Public MustOverride Sub LogUsageByList(ByVal type As GartaNia.Fundamentals.Enums.MostRecentlyUsedId, ByVal recordList As String)
    Public MustOverride Function LoadMostRecentlyUsedFileTypes() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedFileType)
    Public MustOverride Function LoadMostRecentlyUsedSearchCriterias() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedSearchCriteria)
    ''' <summary>
    ''' Takes an Enums.TableId instead of a count, unlike the neighbouring loaders.
    ''' </summary>
    Public MustOverride Function LoadMostRecentlyUsedFavouriteFolders(ByVal tableId As GartaNia.Fundamentals.Enums.TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedFavouriteFolder)
    Public MustOverride Function LoadMostRecentlyMoveFileDocumentFolderLocation(ByVal numberOfLocations As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.UsageLists.MostRecentlyMoveFileDocumentFolderLocation)
    Public MustOverride Function LoadMostRecentlyMoveOULocation(ByVal numberOfLocations As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.UsageLists.MostRecentlyMoveOULocation)
    Public MustOverride Function LoadMostRecentlyKeywordAttachFileDocument(ByVal numberOfRecords As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedKeywordAttach)

    Public MustOverride Function LoadMostRecentlyUsedSubject(ByVal numberOfRecords As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedSubject)
    Public MustOverride Function LoadMostFrequentlyUsedSubject(ByVal numberOfRecords As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedSubject)
    Public MustOverride Function LoadMostRecentlyUsedSearchTitle(ByVal numberOfRecords As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedSearchTitle)
    Public MustOverride Function LoadMostRecentlyUsedSearchFreeText(ByVal numberOfRecords As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedSearchFreeText)

    ''' <summary>
    ''' Passes the Provider to ProviderBase, and the inherited Provider property is what FromXml
    ''' hands on to the model type.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' The ProviderBase type argument fixes MostRecentlyUsedBaseItem as the element built here.
    ''' Loaders above that return other element types get no XML parsing from this class.
    ''' </summary>
    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.UsageLists.MostRecentlyUsedBaseItem
      Return GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem.FromXml(Provider, currentElement)
    End Function

  End Class
End Namespace
