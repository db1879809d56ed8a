' Declares five abstract search-related providers, each inheriting ProviderBase for its own model
' type. Each one overrides FromXml to forward the element, with Provider, to that model's shared
' FromXml. Search runs full searches, quick searches and word matching. SearchCriteria,
' SearchPreferences and Synonym add save, load and lookup members for derived storage classes to
' implement, and SearchResult adds nothing beyond XML conversion.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Search

   ''' <summary>
   ''' Query-only provider: it declares no save or delete members.
   ''' </summary>
   Public MustInherit Class Search
      Inherits ProviderBase(Of Model.Search)

      Public Sub New(ByVal provider As Provider)
         MyBase.New(provider)
      End Sub

      Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Search
         Return Model.Search.FromXml(Provider, currentElement)
      End Function

      '============================
      '  Load
      '============================

      Public MustOverride Function PerformSearch(ByVal search As Model.Search,
                                                 ByVal documentIdString As String,
                                                 ByVal fileIdString As String,
                                                 ByVal fileFolderIdString As String,
                                                 ByVal ouFolderIDString As String) As GartaNiaObjectList(Of Model.SearchResult)

      ''' <summary>
      ''' Documents and files get separate Boolean flags, and results come back as hierarchy items
      ''' rather than SearchResult objects.
      ''' </summary>
      Public MustOverride Function QuickSearch(ByVal SearchText As String, ByVal SearchDocuments As Boolean, ByVal SearchFiles As Boolean) As GartaNiaObjectList(Of Model.HierachyItems.HierarchyItem)

      ''' <summary>
      ''' Returns plain strings for the current query, scoped by a TableId.
      ''' </summary>
      Public MustOverride Function GetMatchingWords(ByVal currentQuery As String, ByVal tableId As TableId) As GartaNiaObjectList(Of String)

   End Class

#Region "Criteria Providers"

   ''' <summary>
   ''' Criteria provider that mixes an Integer type code (LoadMySearchCriteria, CheckName,
   ''' LoadByType) with the SearchCriteriaType enum (LoadCompanyDefaultSearchCriteria), so callers
   ''' must pass whichever form each member declares.
   ''' </summary>
   Public MustInherit Class SearchCriteria
      Inherits ProviderBase(Of Model.SearchCriteria)

      Public Sub New(ByVal provider As Provider)
         MyBase.New(provider)
      End Sub

      Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.SearchCriteria
         Return Model.SearchCriteria.FromXml(Provider, currentElement)
      End Function

      '============================
      '  Object
      '============================

      Public MustOverride Function Save(ByVal searchCriteria As Model.SearchCriteria) As Integer

      '============================
      '  Load
      '============================

      Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.SearchCriteria)

      Public MustOverride Function LoadMySearchCriteria(ByVal searchCriteriaType As Integer) As GartaNiaObjectList(Of Model.SearchCriteria)

      Public MustOverride Function LoadAllSharedForUser() As GartaNiaObjectList(Of Model.SearchCriteria)

      Public MustOverride Function LoadById(ByVal searchCriteriaId As Integer) As Model.SearchCriteria

      '============================
      '  Misc.
      '============================

      Public MustOverride Sub Delete(ByVal searchCriteriaId As Integer)

      ''' <summary>
      ''' Takes the criteria id, the proposed name and the Integer type code; the implementation
      ''' decides what the Boolean result means.
      ''' </summary>
      Public MustOverride Function CheckName(ByVal searchCriteriaId As Integer, ByVal name As String, ByVal searchCriteriaType As Integer) As Boolean

      Public MustOverride Function LoadByType(ByVal searchCriteriaType As Integer) As GartaNiaObjectList(Of Model.SearchCriteria)

      ''' <summary>
      ''' Returns a single SearchCriteria for the enum type, not a list.
      ''' </summary>
      Public MustOverride Function LoadCompanyDefaultSearchCriteria(ByVal searchCriteriaType As SearchCriteriaType) As Model.SearchCriteria

      Public MustOverride Function InUse(searchCriteriaId As Integer) As Boolean

   End Class

#End Region

#Region "Preferences Providers"

   ''' <summary>
   ''' Preferences provider: GetById returns one object, while GetLastByUserId takes a user id plus
   ''' a count and returns a list.
   ''' </summary>
   Public MustInherit Class SearchPreferences
      Inherits ProviderBase(Of Model.SearchPreferences)

      Public Sub New(ByVal provider As Provider)
         MyBase.New(provider)
      End Sub

      Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.SearchPreferences
         Return Model.SearchPreferences.FromXml(Provider, currentElement)
      End Function

      '============================
      '  Object
      '============================

      Public MustOverride Function Save(ByVal SearchPref As Model.SearchPreferences) As Integer

      '============================
      '  Load
      '============================

      Public MustOverride Function GetById(ByVal Id As Integer) As Model.SearchPreferences

      Public MustOverride Function GetLastByUserId(ByVal UserId As Integer, ByVal PrefsCount As Integer) As GartaNiaObjectList(Of Model.SearchPreferences)

   End Class

#End Region

#Region "Result Providers"

   ''' <summary>
   ''' Results come back from Search.PerformSearch as lists of Model.SearchResult; this class only
   ''' converts XML elements into them.
   ''' </summary>
   Public MustInherit Class SearchResult
      Inherits ProviderBase(Of Model.SearchResult)

      Public Sub New(ByVal provider As Provider)
         MyBase.New(provider)
      End Sub

      Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.SearchResult
         Return Model.SearchResult.FromXml(Provider, currentElement)
      End Function

   End Class

#End Region

#Region "Synonyms Providers"

   ''' <summary>
   ''' Synonym provider whose lookups go either by id or by word string; LoadByWord returns a list
   ''' and LoadById a single object.
   ''' </summary>
   Public MustInherit Class Synonym
      Inherits ProviderBase(Of Model.Synonym)

      Public Sub New(ByVal provider As Provider)
         MyBase.New(provider)
      End Sub

      Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Synonym
         Return Model.Synonym.FromXml(Provider, currentElement)
      End Function

      '============================
      '  Object
      '============================

      Public MustOverride Function Save(ByVal synonym As Model.Synonym) As Integer

      ''' <summary>
      ''' Delete is a Sub keyed by id, while Save returns an Integer.
      ''' </summary>
      Public MustOverride Sub Delete(ByVal synonymId As Integer)

      '============================
      '  Load
      '============================

      Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.Synonym)

      Public MustOverride Function LoadByWord(ByVal word As String) As GartaNiaObjectList(Of Model.Synonym)

      '============================
      '  Misc.
      '============================

      Public MustOverride Function CheckName(ByVal synonymId As Integer, ByVal word As String) As Boolean

      Public MustOverride Function LoadById(ByVal synonymId As Integer) As Model.Synonym

   End Class

#End Region

End Namespace
