' Abstract providers for search result views and their columns. Each forwards XML conversion to
' its model's FromXml with Provider and leaves storage to derived classes. Columns are tied to a
' view by searchResultViewId, both for loading and for bulk deletion.
Namespace Model.Providers

   Public MustInherit Class SearchResultView
      Inherits ProviderBase(Of Model.SearchResultView)

      Public Sub New(ByVal provider As Provider)
         MyBase.New(provider)
      End Sub

      Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.SearchResultView
         Return Model.SearchResultView.FromXml(Provider, currentElement)
      End Function

      '============================
      '  Object
      '============================

      Public MustOverride Function Save(ByVal searchResultView As Model.SearchResultView) As Integer

      Public MustOverride Sub Delete(ByVal searchResultViewId As Integer)

      '============================
      '  Load
      '============================

      Public MustOverride Function LoadById(ByVal searchResultViewId As Integer) As Model.SearchResultView

      Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.SearchResultView)

      ''' <summary>
      ''' Filters views by user id, whereas LoadAll takes no filter.
      ''' </summary>
      Public MustOverride Function LoadSearchResultViewsForUser(ByVal userId As Integer) As GartaNiaObjectList(Of Model.SearchResultView)

      '============================
      '  Misc.
      '============================

      Public MustOverride Function CheckName(ByVal searchResultViewId As Integer, ByVal name As String) As Boolean

      ''' <summary>
      ''' Takes a free-text string and returns views; the implementation decides what it matches
      ''' against.
      ''' </summary>
      Public MustOverride Function Search(ByVal searchString As String) As GartaNiaObjectList(Of Model.SearchResultView)

   End Class

   ''' <summary>
   ''' Column provider, keyed by searchResultViewId for both listing and bulk deletion.
   ''' </summary>
   Public MustInherit Class SearchResultViewColumn
      Inherits ProviderBase(Of Model.SearchResultViewColumn)

      Public Sub New(ByVal provider As Provider)
         MyBase.New(provider)
      End Sub

      Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.SearchResultViewColumn
         Return Model.SearchResultViewColumn.FromXml(Provider, currentElement)
      End Function

      '============================
      '  Object
      '============================

      Public MustOverride Function Save(ByVal searchResultViewColumn As Model.SearchResultViewColumn) As Integer

      Public MustOverride Sub Delete(ByVal searchResultViewColumnId As Integer)

      ''' <summary>
      ''' Takes a view id rather than a column id, so one call covers every column the
      ''' implementation links to that view.
      ''' </summary>
      Public MustOverride Sub DeleteBySearchResultViewId(ByVal searchResultViewId As Integer)

      '============================
      '  Load
      '============================

      Public MustOverride Function LoadBySearchResultViewId(ByVal searchResultViewId As Integer) As GartaNiaObjectList(Of Model.SearchResultViewColumn)

   End Class

End Namespace
