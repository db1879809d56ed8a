' Serves explorer view lists per user and view type from a shared cache that is dropped as a whole
' once ten minutes have passed. Load first runs the timeout check, then fetches and sorts the list
' on a miss. It finally returns a fresh copy with a default entry prepended, so the cached list
' itself is never handed out.
Imports GartaNia.Fundamentals.Model
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals

Public Class ExplorerView_LoadByTypeCache
  ''' <summary>
  ''' The timeout is in seconds: 60 * 10 = 600, which is ten minutes.
  ''' </summary>
  Private Const CacheTimeOut As Integer = 60 * 10
  Private Shared CacheLastCleared As Date

  ''' <summary>
  ''' Checks if the cache should be cleared.
  ''' </summary>
  Private Shared Sub CheckClearCache()

    ' An unset Date equals Nothing, so the first call only records the time. A later call 601
    ' seconds after that record clears the cache and restarts the clock, while a call at 600
    ' seconds does not.
    If CacheLastCleared > Nothing Then
      If (Date.Now - CacheLastCleared).TotalSeconds > CacheTimeOut Then
        ClearCache()
        CacheLastCleared = Date.Now
      End If
    Else
      CacheLastCleared = Date.Now
    End If

  End Sub

#Region "Private members"

  Private Shared _ExplorerViewCache As GartaNiaDictionary(Of String, GartaNiaObjectList(Of ExplorerView))

#End Region


#Region "Properties"

  Private Shared Property ExplorerViewCache As GartaNiaDictionary(Of String, GartaNiaObjectList(Of ExplorerView))
    Get
      If _ExplorerViewCache Is Nothing Then _ExplorerViewCache = New GartaNiaDictionary(Of String, GartaNiaObjectList(Of ExplorerView))()
      Return _ExplorerViewCache
    End Get
    Set(ByVal value As GartaNiaDictionary(Of String, GartaNiaObjectList(Of ExplorerView)))
      _ExplorerViewCache = value
    End Set
  End Property

#End Region


#Region "Public methods"

  Public Shared Sub ClearCache()
    _ExplorerViewCache = Nothing
  End Sub

  Public Shared Function Load(ByVal provider As Provider, ByVal type As ExplorerView.ExplorerViewType, ByVal loadColumnData As Boolean) As GartaNiaObjectList(Of ExplorerView)

    If provider Is Nothing Then Return Nothing

    CheckClearCache()

    Dim selectionList As GartaNiaObjectList(Of ExplorerView)

    ' For example, user 7 with view type 3 gives the key "7_3". loadColumnData is not in the key,
    ' so a cached list reflects the flag used by the first load for that pair.
    Dim dictionaryKey As String = provider.UserId.ToString() & "_" & CType(type, Integer).ToString()

    If ExplorerViewCache.ContainsKey(dictionaryKey) Then
      selectionList = ExplorerViewCache(dictionaryKey)
    Else
      selectionList = ExplorerView.LoadByType(provider, type, True, True, loadColumnData)
      ' An empty list replaces Nothing, so a missing result is cached too and the sort below has a
      ' list to work on.
      If selectionList Is Nothing Then selectionList = New GartaNiaObjectList(Of ExplorerView)()
      selectionList.Sort("DisplayName", ListSortDirection.Ascending)
      If Not ExplorerViewCache.ContainsKey(dictionaryKey) Then ExplorerViewCache.Add(dictionaryKey, selectionList)
    End If

    ' Copying into a new list keeps the inserted default entry out of the cache; otherwise the
    ' cached list would gain another default entry on each call.
    Dim toRet As New GartaNiaObjectList(Of ExplorerView)

    Dim defaultItem As ExplorerView = ExplorerView.Create(provider)
    ' Id 0 marks the default entry, which is placed at index 0 with the localized general default
    ' label.
    defaultItem.ExplorerViewId = 0
    defaultItem.DisplayName = Fundamentals.Label.GetLabel("@General_default", provider)
    toRet.AddRange(selectionList)
    toRet.Insert(0, defaultItem)


    Return toRet

  End Function

#End Region

End Class
