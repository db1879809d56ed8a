' Holds one search request: the query text, which object kinds to search, a start node, paging,
' sorting, two local-time offsets and an optional filter. The constructors are private and reached
' through Create or FromXml, and both seed every criterion from a SearchUserPreferences object
' through GetPreferences. Execute passes the whole object to the provider's search, takes the
' first returned entry off as timing statistics and returns the rest. ToXml and FromXml round-trip
' the criteria as attributes plus nested preference and filter elements. Shared helpers check a
' query expression and turn text, title, description and filter into one query string.
Imports System.Text
Imports System.Xml
Imports System.Text.RegularExpressions
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Fundamentals.Model.Providers.Database
Imports GartaNia.Fundamentals.Model.HierachyItems

Namespace Model

    Public Class Search
        Inherits GartaNiaObject

        Public Const NUMBER_OF_SEARCH_RESULTS_USE_SYSTEM_SETTING As Integer = -1
        ''' <summary>
        ''' Set by Execute to the first entry the provider returns. It stays Nothing until Execute
        ''' has run and is replaced on every run.
        ''' </summary>
        Private _StatisticItem As SearchResult
        Private _SearchText As String
        Private _SearchFiles As Boolean
        Private _SearchDocuments As Boolean
        Private _SearchFileFolders As Boolean
        Private _SearchOuFolders As Boolean
        Private _Phonetic As Boolean
        Private _SearchSynonyms As Boolean
        Private _SearchDrafts As Boolean
        Private _StartInNodeType As Enums.NodeType
        Private _StartInNodeId As Integer
        Private _SearchPreferences As SearchUserPreferences
        Private _AddressBookSearchPreferences As AddressBookSearchUserPreferences
        Private _SearchFilter As SearchFilter.SearchFilter
        Private _ItemsPerPage As Enums.SearchItemsPerPage
        Private _Sorting As Enums.SearchSorting
        Private _CurrentPage As Integer
        Private _PageCount As Integer
        Private _ProfileDocumentId As Integer
        Private _MoreResultsPresent As Boolean
        ''' <summary>
        ''' The two offsets are only stored here: set by Create, written by ToXml, and read by
        ''' FromXml, which falls back to 0 when an attribute is absent.
        ''' </summary>
        Private _LocalOffsetHoursSummer As Integer
        Private _LocalOffsetHoursWinter As Integer

        ''' <summary>
        ''' searchPreferences must not be Nothing, because GetPreferences reads it at once. This
        ''' overload leaves the filter Nothing.
        ''' </summary>
        Private Sub New(provider As Provider, searchPreferences As SearchUserPreferences)

            MyBase.New(provider)

            _SearchPreferences = searchPreferences

            GetPreferences()

        End Sub

        ''' <summary>
        ''' The filter is taken as given and may be Nothing. Every member that reads SearchFilter
        ''' checks for that first.
        ''' </summary>
        Private Sub New(provider As Provider,
                        searchPreferences As SearchUserPreferences,
                        searchFilter As SearchFilter.SearchFilter)

            MyBase.New(provider)

            _SearchPreferences = searchPreferences
            _SearchFilter = searchFilter

            GetPreferences()

        End Sub

        Public Property SearchText As String

            Get
                Return _SearchText
            End Get

            Set(value As String)
                _SearchText = value
            End Set

        End Property

        Public Property SearchFiles As Boolean

            Get
                Return _SearchFiles
            End Get
            Set(value As Boolean)
                _SearchFiles = value
            End Set
        End Property

        Public Property SearchDocuments As Boolean

            Get
                Return _SearchDocuments
            End Get
            Set(value As Boolean)
                _SearchDocuments = value
            End Set
        End Property

        Public Property SearchFileFolders As Boolean

            Get
                Return _SearchFileFolders
            End Get
            Set(value As Boolean)
                _SearchFileFolders = value
            End Set
        End Property

        Public Property SearchOuFolders As Boolean

            Get
                Return _SearchOuFolders
            End Get
            Set(value As Boolean)
                _SearchOuFolders = value
            End Set
        End Property

        Public Property Phonetic As Boolean

            Get
                Return _Phonetic
            End Get

            Set(value As Boolean)
                _Phonetic = value
            End Set

        End Property

        Public Property SearchSynonyms As Boolean

            Get
                Return _SearchSynonyms
            End Get

            Set(value As Boolean)
                _SearchSynonyms = value
            End Set

        End Property

        Public Property SearchDrafts As Boolean

            Get
                Return _SearchDrafts
            End Get

            Set(value As Boolean)
                _SearchDrafts = value
            End Set

        End Property

        Public Property StartInNodeType As Enums.NodeType

            Get
                Return _StartInNodeType
            End Get

            Set(value As Enums.NodeType)
                _StartInNodeType = value
            End Set

        End Property

        Public Property StartInNodeId As Integer

            Get
                Return _StartInNodeId
            End Get

            Set(value As Integer)
                _StartInNodeId = value
            End Set

        End Property

        ''' <summary>
        ''' Fixed at construction. It supplies the starting criteria and the title and description
        ''' texts used by GetTestSearchQuery.
        ''' </summary>
        Public ReadOnly Property SearchPreferences As SearchUserPreferences

            Get
                Return _SearchPreferences
            End Get

        End Property

        Public ReadOnly Property AddressBookSearchPreferences As AddressBookSearchUserPreferences

            Get
                Return _AddressBookSearchPreferences
            End Get

        End Property

        ''' <summary>
        ''' Set only by the constructor or FromXml, and may be Nothing.
        ''' </summary>
        Public ReadOnly Property SearchFilter As SearchFilter.SearchFilter

            Get
                Return _SearchFilter
            End Get

        End Property

        Public Property ItemsPerPage As Enums.SearchItemsPerPage

            Get
                Return _ItemsPerPage
            End Get

            Set(value As Enums.SearchItemsPerPage)
                _ItemsPerPage = value
            End Set

        End Property

        Public Property Sorting As Enums.SearchSorting

            Get
                Return _Sorting
            End Get

            Set(value As Enums.SearchSorting)
                _Sorting = value
            End Set

        End Property

        Public Property CurrentPage As Integer

            Get
                Return _CurrentPage
            End Get

            Set(value As Integer)
                _CurrentPage = value
            End Set

        End Property

        Public Property PageCount As Integer

            Get
                Return _PageCount
            End Get

            Set(value As Integer)
                _PageCount = value
            End Set

        End Property

        Public Property ProfileDocumentId As Integer

            Get
                Return _ProfileDocumentId
            End Get

            Set(value As Integer)
                _ProfileDocumentId = value
            End Set

        End Property

        ''' <summary>
        ''' Derived from ProfileDocumentId: 0 gives 1, and any other id, such as 42, gives 2.
        ''' </summary>
        Public ReadOnly Property Action As Integer

            Get
                If ProfileDocumentId = 0 Then Return 1
                Return 2
            End Get

        End Property

        ''' <summary>
        ''' Custom has no ordering of its own here, so it is reported as Relevance. Every other
        ''' value passes through unchanged.
        ''' </summary>
        Public ReadOnly Property ActualSorting As Enums.SearchSorting

            Get
                If Sorting = Enums.SearchSorting.Custom Then
                    Return Enums.SearchSorting.Relevance
                End If
                Return Sorting
            End Get

        End Property

        Public Property MoreResultsPresent As Boolean

            Get
                Return _MoreResultsPresent
            End Get

            Set(value As Boolean)
                _MoreResultsPresent = value
            End Set

        End Property

        Public Property LocalOffsetHoursSummer As Integer

            Get
                Return _LocalOffsetHoursSummer
            End Get

            Set(value As Integer)
                _LocalOffsetHoursSummer = value
            End Set

        End Property

        Public Property LocalOffsetHoursWinter As Integer

            Get
                Return _LocalOffsetHoursWinter
            End Get

            Set(value As Integer)
                _LocalOffsetHoursWinter = value
            End Set

        End Property

        ''' <summary>
        ''' Empty override: a Search keeps whatever values were set on it, and nothing is read
        ''' again.
        ''' </summary>
        Public Overrides Sub Reload()
            ' Do nothing
        End Sub

        Public Function Execute() As GartaNiaObjectList(Of SearchResult)

            ' The two timestamps bracket the provider call, so the elapsed time covers the whole
            ' round trip.
            Dim startTime As DateTime = DateTime.Now

            Dim Result As GartaNiaObjectList(Of SearchResult) = Provider.Search.PerformSearch(Me, "", "", "", "")

            Dim endTime As DateTime = DateTime.Now
            ' PerformSearch must return at least this statistics entry, since Result(0) is read
            ' without a count check.
            _StatisticItem = Result(0)
            ' Ticks are 100 ns units, so dividing by 10000 gives milliseconds, and the engine and
            ' SQL times are subtracted in the same unit. Example: 25,000,000 ticks is 2500 ms;
            ' minus an engine time of 1200 and an SQL time of 800 leaves 500.
            _StatisticItem.WebServerNetworkTime = ((endTime.Ticks - startTime.Ticks) \ 10000L - _StatisticItem.SearchEngineTime) - _StatisticItem.SQLServerTime

            ' Removing the entry leaves callers only the real hits. The statistics stay reachable
            ' through GetStatistics.
            Result.RemoveAt(0)

            Return Result

        End Function

        Public Function GetStatistics() As SearchResult

            Return _StatisticItem

        End Function


        ''' <summary>
        ''' Delegates straight to the provider. No Search instance, preferences or filter take part.
        ''' </summary>
        Public Shared Function QuickSearch(provider As Provider, SearchText As String, SearchDocuments As Boolean, SearchFiles As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem)
            Return provider.Search.QuickSearch(SearchText, SearchDocuments, SearchFiles)
        End Function

        ''' <summary>
        ''' One "name&lt;TAB&gt;value" pair per line, covering only a subset of the criteria. The
        ''' last line has no trailing line break.
        ''' </summary>
        Public Overrides Function ToString() As String

            Dim SB As New StringBuilder

            SB.Append("SearchText:" & vbTab & SearchText & vbCrLf)
            SB.Append("SearchDocuments:" & vbTab & SearchDocuments.ToString() & vbCrLf)
            SB.Append("SearchFiles:" & vbTab & SearchFiles.ToString() & vbCrLf)
            SB.Append("SearchFileFolders:" & vbTab & SearchFileFolders.ToString() & vbCrLf)
            SB.Append("SearchOuFolders:" & vbTab & SearchOuFolders.ToString() & vbCrLf)
            SB.Append("Sorting:" & vbTab & Sorting.ToString() & vbCrLf)
            SB.Append("StartInNodeId:" & vbTab & StartInNodeId.ToString())

            Return SB.ToString()

        End Function

        ''' <summary>
        ''' Returns False for two shapes and True otherwise. The previousOperation argument is not
        ''' read.
        ''' </summary>
        Public Shared Function IsValidExpression(ByVal inputString As String, Optional ByVal previousOperation As String = "") As Boolean

            ' Matches when, after optional leading spaces or opening brackets, the text starts
            ' with a minus, or with "not" or "and not" followed by a word or the end of the text.
            ' So "not apple", "(-apple" and "NOT" are rejected, while "nothing" passes, because
            ' "not" there is not followed by whitespace.
            Dim firstCharacterPattern As String = "(^[\s\(]*((not((\s+\w)|$))|\-)+)|(^[\s\(]*((and not((\s+\w)|$))|\-)+)"

            If Regex.IsMatch(inputString, firstCharacterPattern, RegexOptions.IgnoreCase) Then
                Return False
            End If

            ' Catches an asterisk that stands alone rather than attached to a word, such as "apple
            ' *" or "* pear". "app*" still passes.
            Dim asteriskAloneCharacterPattern As String = "(^|[\s-/]+)\*([\s-/]+|$)"

            If Regex.IsMatch(inputString, asteriskAloneCharacterPattern, RegexOptions.IgnoreCase) Then
                Return False
            End If

            Return True

        End Function

        ''' <summary>
        ''' Checks whether operation sits at index, comparing the lowered input with operation as
        ''' given, so operation must be lowercase. An operation that starts or ends with a word
        ''' character must also be bounded by whitespace or a string edge. Example: "cat and dog"
        ''' with "and" at 4 gives True, and "candy" with "and" at 1 gives False.
        ''' </summary>
        Private Shared Function IsMatchOperation(ByVal inputString As String, ByVal operation As String, ByVal index As Integer) As Boolean
            ' Keeps Substring in range: the operation must fit wholly between index and the end of
            ' the input.
            If index > (inputString.Length - operation.Length) Then Return False
            If inputString.Length < operation.Length Then Return False

            If inputString.Substring(index, operation.Length).ToLower() <> operation Then Return False

            ' The left edge is tested only when a character precedes the match.
            If index > 0 AndAlso Not Regex.IsMatch(inputString(index - 1), "\s") Then
                If index <> 0 AndAlso Regex.IsMatch(operation(0), "\w") Then Return False
            End If

            ' The right edge is tested only when a character follows the match.
            If index < (inputString.Length - operation.Length) AndAlso Not Regex.IsMatch(inputString(index + operation.Length), "\s") Then
                If (index <> (inputString.Length - operation.Length)) AndAlso Regex.IsMatch(operation(operation.Length - 1), "\w") Then Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Drops the character just before i as well, taken as the separator. Example: "cat and
        ''' dog" with i=4 gives Substring(0,3), which is "cat". i=1 gives "", and i&lt;=0 returns ""
        ''' before Substring is reached.
        ''' </summary>
        Private Shared Function LeftPart(ByVal input As String, ByVal i As Integer) As String
            If i <= 0 Then Return ""

            Return input.Substring(0, i - 1).Trim()
        End Function

        ''' <summary>
        ''' The text after the operation, trimmed. "cat and dog" with "and" at 4 gives "dog". It is
        ''' "" when the operation reaches the end of the input.
        ''' </summary>
        Private Shared Function RightPart(ByVal input As String, ByVal operation As String, ByVal i As Integer) As String
            If (i + operation.Length) >= input.Length Then Return ""

            Return input.Substring(i + operation.Length).Trim()
        End Function

        ''' <summary>
        ''' Converts the input through the database search layer, which can set
        ''' needToAddQuotationMarks. Only when the flag stays False and a field name is given is the
        ''' result wrapped as "(field contains (query))". Example: field "fielddata_title" and
        ''' converted text "river" give "(fielddata_title contains (river))".
        ''' </summary>
        Public Shared Function ProcessExpression(inputString As String, fieldName As String, noiseWords As List(Of String)) As String

            Dim needToAddQuotationMarks As Boolean = False

            Dim BaseQuery As String = Providers.Database.Search.GetSearchQueryFromGoogleStyle(inputString, fieldName, noiseWords, needToAddQuotationMarks)
            If needToAddQuotationMarks = False AndAlso Not String.IsNullOrEmpty(fieldName) Then
                BaseQuery = "(" & fieldName & " contains (" & BaseQuery & "))"
            End If

            Return BaseQuery

        End Function

        ''' <summary>
        ''' Joins the processed main text, the title restricted to fielddata_title and the
        ''' description restricted to fielddata_description with " AND ". Any filter is then
        ''' appended with one more "AND". Example: text "a", title "b" and filter F give "A AND (T)
        ''' AND F", where A and T are the converted forms.
        ''' </summary>
        Public Function GetTestSearchQuery() As String

            Dim SearchText As String = Me.SearchText
            Dim SearchTitle As String = SearchPreferences.SearchTitle
            Dim SearchDescription As String = SearchPreferences.SearchDescription

            ' The main text gets no field name and no noise-word list, so it is never wrapped in a
            ' contains clause here.
            SearchText = ProcessExpression(SearchText, "", Nothing)

            Dim Filter As String = String.Empty

            If SearchFilter IsNot Nothing Then
                ' Changes the shared filter object: its phonetic flag is overwritten with this
                ' search's value before it is rendered.
                SearchFilter.SearchPhonetic = Phonetic
                Filter = SearchFilter.ToString()
                ' An empty textual filter falls back to the geometry query, which can itself be
                ' empty.
                If String.IsNullOrEmpty(Filter) Then
                    Filter = SearchFilter.GeometryQuery
                End If
            End If

            Dim AndString As String = String.Empty

            ' The joiner is needed only when both the text and the filter are non-empty. It is
            ' worked out again below when the title or description becomes the only text.
            If SearchText.Length > 0 AndAlso Filter.Length > 0 Then
                AndString = "AND "
            End If

            ' SearchTitle and SearchDescription are read with .Length, so the preferences must
            ' hold strings, not Nothing.
            If SearchTitle.Length > 0 Then
                SearchTitle = "(" & ProcessExpression(SearchTitle, "fielddata_title", Nothing).Trim & ")"
                If SearchText.Length > 0 Then
                    SearchText = SearchText & " AND " & SearchTitle
                Else
                    SearchText = SearchTitle
                    If Filter.Length > 0 Then
                        AndString = "AND "
                    End If
                End If
            End If

            If SearchDescription.Length > 0 Then
                SearchDescription = "(" & ProcessExpression(SearchDescription, "fielddata_description", Nothing).Trim & ")"
                If SearchText.Length > 0 Then
                    SearchText = SearchText & " AND " & SearchDescription
                Else
                    SearchText = SearchDescription
                    If Filter.Length > 0 Then
                        AndString = "AND "
                    End If
                End If
            End If

            ' Trim removes the stray space when the text part is empty. Example: "" & " " & "" &
            ' "F" gives "F".
            Return (SearchText & " " & AndString & Filter).Trim()

        End Function

        ''' <summary>
        ''' True as soon as any free-text input exists: the main text, the title, the description,
        ''' or a Text or RichText meta-form field whose value renders as a non-empty string. Other
        ''' field types never count.
        ''' </summary>
        Public Function IsSupportedFuzzinessFieldFilledIn() As Boolean

            If Not String.IsNullOrEmpty(SearchText) Then Return True

            If Not String.IsNullOrEmpty(SearchPreferences.SearchTitle) Then Return True

            If Not String.IsNullOrEmpty(SearchPreferences.SearchDescription) Then Return True

            If SearchFilter IsNot Nothing Then

                ' Only meta-form filter items can contribute. Items of other kinds are skipped.
                For Each filterItem As SearchFilter.SearchFilterItem In SearchFilter.SearchFilterItems

                    If TypeOf (filterItem) Is SearchFilter.SearchFilterMetaForms Then
                        Dim filerMetaFormsItem As SearchFilter.SearchFilterMetaForms = filterItem

                        If filerMetaFormsItem.FieldDictionary IsNot Nothing Then

                            For Each KeyValuePair As KeyValuePair(Of Model.MetaForms.Field, Object) In filerMetaFormsItem.FieldDictionary

                                If KeyValuePair.Key.Type = Enums.Designer.BaseFieldType.Text OrElse
                               KeyValuePair.Key.Type = Enums.Designer.BaseFieldType.RichText Then

                                    ' Values are read through ToString, so a text field entry must
                                    ' not hold Nothing.
                                    If Not String.IsNullOrEmpty(KeyValuePair.Value.ToString()) Then
                                        Return True
                                    End If

                                End If

                            Next

                        End If

                    End If

                Next

            End If

            Return False

        End Function

        ''' <summary>
        ''' Guards the provider so a null argument fails with ArgumentNullException instead of a
        ''' null dereference, then delegates.
        ''' </summary>
        Public Shared Function GetMatchingWords(provider As Provider, currentQuery As String, tableId As Enums.TableId) As GartaNiaObjectList(Of String)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.Search.GetMatchingWords(currentQuery, tableId)
        End Function

        ''' <summary>
        ''' Criteria go on the element the base class creates. Preferences and filter are passed
        ''' that element as parent only when they are not Nothing.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement

            Dim CurrentElement As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(CurrentElement, "currentPage", CurrentPage)
            SetAttribute(CurrentElement, "itemsPerPage", CType(ItemsPerPage, Integer))
            SetAttribute(CurrentElement, "pageCount", PageCount)
            SetAttribute(CurrentElement, "phonetic", Phonetic)
            SetAttribute(CurrentElement, "searchSynonyms", SearchSynonyms)
            SetAttribute(CurrentElement, "searchDocuments", SearchDocuments)
            SetAttribute(CurrentElement, "searchFiles", SearchFiles)
            SetAttribute(CurrentElement, "searchFileFolders", SearchFileFolders)
            SetAttribute(CurrentElement, "searchOuFolders", SearchOuFolders)
            SetAttribute(CurrentElement, "searchDrafts", SearchDrafts)

            If SearchPreferences IsNot Nothing Then SearchPreferences.ToXml(CurrentElement)

            If AddressBookSearchPreferences IsNot Nothing Then AddressBookSearchPreferences.ToXml(CurrentElement)
            If SearchFilter IsNot Nothing Then SearchFilter.ToXml(CurrentElement)

            SetAttribute(CurrentElement, "searchText", SearchText)
            SetAttribute(CurrentElement, "sorting", CType(Sorting, Integer))
            SetAttribute(CurrentElement, "startInNodeId", StartInNodeId)
            SetAttribute(CurrentElement, "startInNodeType", CType(StartInNodeType, Integer))
            SetAttribute(CurrentElement, "profileDocumentId", ProfileDocumentId)
            SetAttribute(CurrentElement, "moreResultsPresent", MoreResultsPresent)
            SetAttribute(CurrentElement, "localOffsetHoursSummer", LocalOffsetHoursSummer)
            SetAttribute(CurrentElement, "localOffsetHoursWinter", LocalOffsetHoursWinter)

            Return CurrentElement

        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As Search

            ' Looks for a descendant element named after SearchUserPreferences. Without one, the
            ' preferences are read from the search element itself.
            Dim SearchPreferencesList As XmlNodeList = currentElement.GetElementsByTagName(GetType(SearchUserPreferences).Name)
            Dim UserPreferences As GartaNia.Fundamentals.Model.Preferences.UserPreferences

            If SearchPreferencesList.Count > 0 Then

                UserPreferences = UserPreferences.FromXml(provider, CType(SearchPreferencesList(0), XmlElement))

            Else

                UserPreferences = UserPreferences.FromXml(provider, currentElement)

            End If

            ' The element must be named "Search". This is checked only after the preferences have
            ' already been parsed.
            If currentElement.Name <> GetType(Search).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Search).Name, currentElement.Name))

            Dim Filter As New SearchFilter.SearchFilter(provider)
            ' The filter is read from the same search element. The instance created on the line
            ' above is replaced.
            Filter = GartaNia.Fundamentals.Model.SearchFilter.SearchFilter.FromXml(provider, currentElement)

            ' The constructor first copies preference values through GetPreferences. The
            ' attributes read below then overwrite them, so the XML wins.
            Dim Search As New Search(provider, UserPreferences)
            Search._SearchFilter = Filter

            ' These attributes are read unconditionally, while the ones checked below may be
            ' missing.
            Search.CurrentPage = SerializableObject.GetInteger(currentElement, "currentPage")
            Search.ItemsPerPage = CType(SerializableObject.GetInteger(currentElement, "itemsPerPage"), Enums.SearchItemsPerPage)
            Search.PageCount = SerializableObject.GetInteger(currentElement, "pageCount")
            Search.Phonetic = SerializableObject.GetBoolean(currentElement, "phonetic")
            Search.SearchDocuments = SerializableObject.GetBoolean(currentElement, "searchDocuments")
            Search.SearchFiles = SerializableObject.GetBoolean(currentElement, "searchFiles")
            Search.SearchFileFolders = SerializableObject.GetBoolean(currentElement, "searchFileFolders")
            Search.SearchText = SerializableObject.GetString(currentElement, "searchText")
            Search.Sorting = CType(SerializableObject.GetInteger(currentElement, "sorting"), Enums.SearchSorting)
            Search.StartInNodeId = SerializableObject.GetInteger(currentElement, "startInNodeId")
            Search.StartInNodeType = CType(SerializableObject.GetInteger(currentElement, "startInNodeType"), Enums.NodeType)
            Search.ProfileDocumentId = SerializableObject.GetInteger(currentElement, "profileDocumentId")

            ' A missing optional attribute sets False or 0 rather than keeping the value copied
            ' from preferences. For example, without "searchDrafts" the result is False even when
            ' the preferences say True.
            If (currentElement.Attributes("searchSynonyms") IsNot Nothing) Then
                Search.SearchSynonyms = SerializableObject.GetBoolean(currentElement, "searchSynonyms")
            Else
                Search.SearchSynonyms = False
            End If

            If (currentElement.Attributes("searchDrafts") IsNot Nothing) Then
                Search.SearchDrafts = SerializableObject.GetBoolean(currentElement, "searchDrafts")
            Else
                Search.SearchDrafts = False
            End If


            If (currentElement.Attributes("moreResultsPresent") IsNot Nothing) Then
                Search.MoreResultsPresent = SerializableObject.GetBoolean(currentElement, "moreResultsPresent")
            Else
                Search.MoreResultsPresent = False
            End If

            If (currentElement.Attributes("localOffsetHoursSummer") IsNot Nothing) Then
                Search.LocalOffsetHoursSummer = SerializableObject.GetInteger(currentElement, "localOffsetHoursSummer")
            Else
                Search.LocalOffsetHoursSummer = 0
            End If

            If (currentElement.Attributes("localOffsetHoursWinter") IsNot Nothing) Then
                Search.LocalOffsetHoursWinter = SerializableObject.GetInteger(currentElement, "localOffsetHoursWinter")
            Else
                Search.LocalOffsetHoursWinter = 0
            End If

            If (currentElement.Attributes("searchOuFolders") IsNot Nothing) Then
                Search.SearchOuFolders = SerializableObject.GetBoolean(currentElement, "searchOuFolders")
            Else
                Search.SearchOuFolders = False
            End If

            Return Search

        End Function

        ''' <summary>
        ''' Checks the provider before construction. searchPreferences is not checked and must be
        ''' non-null for GetPreferences. GetPreferences runs again after the constructor's own call
        ''' and copies the same values, so the offsets are set last.
        ''' </summary>
        Public Shared Function Create(provider As Provider, searchPreferences As SearchUserPreferences, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer) As Search

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Dim Search As New Search(provider, searchPreferences)
            Search.GetPreferences()

            Search.LocalOffsetHoursSummer = localOffsetHoursSummer
            Search.LocalOffsetHoursWinter = localOffsetHoursWinter

            Return Search

        End Function

        ''' <summary>
        ''' The object initializer sets the offsets after the constructor has copied the
        ''' preferences, so they are not overwritten.
        ''' </summary>
        Public Shared Function Create(provider As Provider, searchPreferences As SearchUserPreferences, searchFilter As SearchFilter.SearchFilter, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer) As Search

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return New Search(provider, searchPreferences, searchFilter) With {.LocalOffsetHoursSummer = localOffsetHoursSummer, .LocalOffsetHoursWinter = localOffsetHoursWinter}

        End Function

        ''' <summary>
        ''' Overwrites every listed criterion with the preference values. For the four object-kind
        ''' flags it uses the *Effective variants rather than the raw settings. Calling it after
        ''' properties were set would discard those values.
        ''' </summary>
        Private Sub GetPreferences()
            ItemsPerPage = _SearchPreferences.ItemsPerPage
            Phonetic = _SearchPreferences.Phonetic
            SearchSynonyms = _SearchPreferences.SearchSynonyms
            SearchDrafts = _SearchPreferences.SearchDrafts
            SearchDocuments = _SearchPreferences.SearchDocumentsEffective
            SearchFiles = _SearchPreferences.SearchFilesEffective
            SearchFileFolders = _SearchPreferences.SearchFileFoldersEffective
            SearchOuFolders = _SearchPreferences.SearchOuFoldersEffective
            SearchText = _SearchPreferences.SearchText
            Sorting = _SearchPreferences.Sorting
            StartInNodeId = _SearchPreferences.StartInNodeId
            StartInNodeType = _SearchPreferences.StartInNodeType
            ProfileDocumentId = _SearchPreferences.ProfileDocumentId
        End Sub

    End Class

End Namespace
