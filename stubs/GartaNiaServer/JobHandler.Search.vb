' Stands in for the search of the GartaNia application server (its search engine over the database):
' the client's quick search and its search tab send the whole search (Search.ToXmlString: what kinds
' of items, the free text, the title, the node the search starts in, the filter items of the search
' tab, its templates and saved searches); each request is evaluated here against the data file's tree
' nodes and their records (files by title, number and summary, documents by name, both by their dates
' created and last edited), and the hits go back in the forms the client's OrganizationHierachy and
' Search providers parse. Also what the search needs around it: a file by its number, the path of a
' hit in the tree, the address book's search of the data's companies and persons, the query rules,
' result views, shared saved searches, the words searched for and the user's search preferences.
Imports System.Globalization

Partial Public Class JobHandler

    ' The kinds of item a search may ask for, by the nodeType of the data's tree nodes.
    Private Const NODETYPE_OUFOLDER As String = "2"
    ' What the client splits the answer of GetOrganizationHierachySearch at: the hits, then the
    ' "more results" flag.
    Private Const RESULT_SEPARATOR As String = "@" & ChrW(0) & "@"
    Private Const DEFAULT_RESULT_LIMIT As Integer = 200

    ''' <summary>
    ''' The search jobs of RunJob's Select.
    ''' </summary>
    Private Function RunSearchJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            Case "LoadDtSearchQueryValidationRuleAll"
                Return ListAnswer(_Data.Records("DtSearchQueryValidationRule"))
            Case "GetOrganizationHierachySearch"
                Dim search As XElement = FirstObject(Argument(p, "search"))
                Dim hits As List(Of XElement) = SearchNodes(search).ToList()
                Dim limit As Integer = ResultLimit(search)
                ' The first entry is no hit: its display name carries the server's times
                ' ("sql ms,search engine ms"), which the client reads and drops.
                Dim statistics As New XElement("OrganizationalUnit", New XAttribute("id", "0"), New XAttribute("type", "0"), New XAttribute("displayName", "0,0"),
                    New XAttribute("parentId", "0"), New XAttribute("parentType", "0"), New XAttribute("created", NO_DATE), New XAttribute("createdById", "0"),
                    New XAttribute("createdByName", ""), New XAttribute("deletedByName", ""), New XAttribute("lastEdited", NO_DATE), New XAttribute("lastEditedById", "0"),
                    New XAttribute("lastEditedByName", ""), New XAttribute("sorting", "0"))
                Return ListAnswer({statistics}.Concat(hits.Take(limit).Select(Function(n) HierarchyItem(n)))) & RESULT_SEPARATOR & (hits.Count > limit).ToString()
            Case "Search_PerformSearch"
                ' The detailed result list of the search tab: a page of SearchResult elements, ahead
                ' of them one that carries the totals (found, pages, more results) and the times;
                ' the hits in the order of the search's sorting.
                Dim search As XElement = FirstObject(Argument(p, "search"))
                Dim hits As List(Of XElement) = Sorted(SearchNodes(search), search).Take(ResultLimit(search)).ToList()
                Dim perPage As Integer = Math.Max(1, CInt(If(CStr(search.Attribute("itemsPerPage")), "0")))
                Dim page As Integer = Math.Max(1, CInt(If(CStr(search.Attribute("currentPage")), "1")))
                Dim statistics As XElement = SearchResultElement(Nothing, hits.Count)
                statistics.SetAttributeValue("pageCount", (hits.Count + perPage - 1) \ perPage)
                Return ListAnswer({statistics}.Concat(hits.Skip((page - 1) * perPage).Take(perPage).Select(Function(n) SearchResultElement(n, hits.Count))))
            Case "LoadFilesByNumber"
                ' The quick search by a file's number: "t" and the file, or "f" when no file has it.
                Dim file As XElement = _Data.Records("File").FirstOrDefault(Function(f) String.Equals(CStr(f.Attribute("number")), Argument(p, "number").Trim(), StringComparison.OrdinalIgnoreCase))
                Return If(file Is Nothing, "f", "t" & ObjectAnswer(file))
            Case "Contact_Search"
                ' The address book's search: the companies and persons (Company and Person records)
                ' of the kind (tableId: 7 persons, 8 companies, else both) and list asked for, whose
                ' name holds the name searched for and whose details hold the free text.
                Dim preferences As XElement = If(p.ContainsKey("searchPreferences"), Unpacked(FirstObject(p("searchPreferences"))), New XElement("AddressBookSearchUserPreferences"))
                Dim listId As String = If(CStr(preferences.Attribute("contactListId")), "-1")
                Dim found As List(Of XElement) = {TABLEID_COMPANY, TABLEID_PERSON}.Where(Function(t) Argument(p, "tableId") = t OrElse (Argument(p, "tableId") <> TABLEID_PERSON AndAlso Argument(p, "tableId") <> TABLEID_COMPANY)).
                    SelectMany(Function(t) _Data.Records(If(t = TABLEID_COMPANY, "Company", "Person"))).
                    Where(Function(c) (listId.StartsWith("-") OrElse listId = "0" OrElse CStr(c.Attribute("contactTypeId")) = listId) AndAlso
                                      Matches(String.Join(" ", {"displayName", "firstName", "lastName"}.Select(Function(a) CStr(c.Attribute(a)))), CStr(preferences.Attribute("name"))) AndAlso
                                      Matches(String.Join(" ", c.Attributes().Select(Function(a) a.Value)), Argument(p, "searchFor") & " " & CStr(preferences.Attribute("freeText")))).ToList()
                Return ObjectAnswer(New XElement("ContactSearchResult", New XAttribute("totalContactsInList", found.Count), New XAttribute("totalContactsInLetter", found.Count),
                                                 New XAttribute("visibleContactsInList", found.Count), New XAttribute("visibleContactsInLetter", found.Count),
                                                 New XElement("contacts", found.Select(Function(c) New XElement(c)))))
            Case "NodeBase_GetTreePath"
                ' The tree nodes from the top down to the node (parentId, parentType), which opening
                ' a hit follows through the tree.
                Dim path As New List(Of XElement)
                Dim current As XElement = _Data.Nodes.FirstOrDefault(Function(n) CStr(n.Attribute("id")) = Argument(p, "parentId") AndAlso CStr(n.Attribute("nodeType")) = Argument(p, "parentType"))
                While current IsNot Nothing AndAlso path.Count < 50
                    path.Insert(0, WithHasChildren(current, False))
                    Dim parentId As String = CStr(current.Attribute("parent"))
                    Dim parentType As String = CStr(current.Attribute("parentNodeType"))
                    current = _Data.Nodes.FirstOrDefault(Function(n) CStr(n.Attribute("id")) = parentId AndAlso CStr(n.Attribute("nodeType")) = parentType)
                End While
                Return ListAnswer(path)
            Case "ExplorerView_LoadByNodeType"
                ' The user's views of a kind (the result views of the search tab ...): ExplorerView
                ' records of that type (t); below, one view by its id.
                Return ListAnswer(_Data.Records("ExplorerView").Where(Function(v) CStr(v.Attribute("t")) = Argument(p, "type")))
            Case "ExplorerView_LoadById"
                Return ObjectAnswer(_Data.FindRecord("ExplorerView", "id", Argument(p, "explorerViewId")))
            Case "Search_Criteria_LoadAllSharedForCurrentUser"
                ' The saved searches other users share (shared="1").
                Dim user As XElement = _Data.FindUser("account", caller.UserName)
                Return ListAnswer(_Data.Records("SearchCriteria").Where(Function(c) CStr(c.Attribute("shared")) = "1" AndAlso (user Is Nothing OrElse CStr(c.Attribute("createdBy")) <> CStr(user.Attribute("userId")))))
            Case "LogUsageString"
                ' A text the user searched for (free text, title ...), kept with its type and time.
                Dim user As XElement = _Data.FindUser("account", caller.UserName)
                _Data.AddRecord(New XElement("MostRecentlyUsedString", New XAttribute("userId", If(user Is Nothing, "0", CStr(user.Attribute("userId")))),
                                             New XAttribute("type", Argument(p, "type")), New XAttribute("recordString", Argument(p, "recordString")), New XAttribute("used", DateTime.UtcNow.ToString("u"))))
                Return String.Empty
            Case "Save_PreferencesPerUser"
                ' The user's preferences of a type (the quick search's choices, the last search ...),
                ' kept as UserPreferences records: a new one gets the next id, a known id is replaced.
                Dim preference As XElement = FirstObject(Argument(p, "preference"))
                preference.Name = "UserPreferences"
                Dim id As Integer = CInt(If(CStr(preference.Attribute("id")), "0"))
                Dim existing As XElement = If(id > 0, _Data.FindRecord("UserPreferences", "id", id.ToString()), Nothing)
                If existing IsNot Nothing Then
                    existing.ReplaceWith(preference)
                    _Data.Save()
                Else
                    id = _Data.Records("UserPreferences").Select(Function(r) CInt(If(CStr(r.Attribute("id")), "0"))).DefaultIfEmpty(0).Max() + 1
                    preference.SetAttributeValue("id", id)
                    _Data.AddRecord(preference)
                End If
                Return id.ToString()
        End Select
        Return Nothing
    End Function

    ''' <summary>The number of hits the search asks for at most (its preference; all: the default limit).</summary>
    Private Shared Function ResultLimit(ByVal search As XElement) As Integer
        ' The preference holds the choice of the result number list (SearchResultNumber).
        Select Case CStr(PreferencesOf(search).Attribute("numberOfSearchResults"))
            Case "10083" : Return 200
            Case "10084" : Return 500
            Case "10085" : Return 1000
            Case "10248" : Return 2000
            Case "10249" : Return 3000
        End Select
        Return DEFAULT_RESULT_LIMIT
    End Function

    ''' <summary>
    ''' The user's search preferences the search carries: the SearchUserPreferences element holds
    ''' them packed in its xml attribute (an empty element without any).
    ''' </summary>
    Private Shared Function PreferencesOf(ByVal search As XElement) As XElement
        Return Unpacked(If(search.Descendants("SearchUserPreferences").FirstOrDefault(), New XElement("SearchUserPreferences")))
    End Function

    ''' <summary>User preferences as they are stored: packed in their xml attribute, where they hold one.</summary>
    Private Shared Function Unpacked(ByVal holder As XElement) As XElement
        If String.IsNullOrEmpty(CStr(holder.Attribute("xml"))) Then Return holder
        Return FirstObject(CStr(holder.Attribute("xml")))
    End Function

    ''' <summary>
    ''' The tree nodes that meet every criterion of the search: of a kind it asks for, below its
    ''' start node, holding each word of its free text and its title, and passing each enabled
    ''' filter item.
    ''' </summary>
    Private Function SearchNodes(ByVal search As XElement) As IEnumerable(Of XElement)
        Dim preferences As XElement = PreferencesOf(search)
        Dim kinds As New List(Of String)
        If Flag(search, "searchFiles") Then kinds.Add(CStr(NODETYPE_FILE))
        If Flag(search, "searchDocuments") Then kinds.Add(NODETYPE_DOCUMENT.ToString())
        If Flag(search, "searchFileFolders") Then kinds.Add(CStr(NODETYPE_FILEFOLDER))
        If Flag(search, "searchOuFolders") Then kinds.Add(NODETYPE_OUFOLDER)
        Dim freeText As String = If(CStr(search.Attribute("searchText")), String.Empty)
        Dim title As String = If(CStr(preferences.Attribute("searchTitle")), String.Empty)
        Dim description As String = If(CStr(preferences.Attribute("searchDescription")), String.Empty)
        Dim startId As Integer = CInt(If(CStr(search.Attribute("startInNodeId")), "0"))
        Dim startType As Integer = CInt(If(CStr(search.Attribute("startInNodeType")), "0"))
        Dim filterElement As XElement = search.Element("SearchFilter")
        Dim filters As List(Of XElement) = If(filterElement Is Nothing, New List(Of XElement), filterElement.Elements().ToList())
        Return _Data.Nodes.Where(Function(n) kinds.Contains(CStr(n.Attribute("nodeType"))) AndAlso
                                     (startId <= 0 OrElse IsBelow(n, startId, startType)) AndAlso
                                     Matches(FreeTextOf(n), freeText) AndAlso Matches(TitleOf(n), title) AndAlso Matches(DescriptionOf(n), description) AndAlso
                                     filters.All(Function(f) Passes(n, f)))
    End Function

    ''' <summary>
    ''' The hits in the order of the search's sorting (the number of its SearchSorting): by title, the
    ''' name of the last editor, the last edit, the size, the creation or the number, ascending or
    ''' descending; equal ones keep the data's order. The relevance is the same (100) for each hit
    ''' here, so it, Custom and what the data holds nothing for (the document date ...) keep that order.
    ''' </summary>
    Private Function Sorted(ByVal hits As IEnumerable(Of XElement), ByVal search As XElement) As IEnumerable(Of XElement)
        Dim sorting As Integer = CInt(If(CStr(search.Attribute("sorting")), "0"))
        Dim key As Func(Of XElement, IComparable)
        Select Case sorting
            Case 1, 6 ' Title_Asc, Title_Desc: by the name the hit is listed under
                key = Function(n) CStr(n.Attribute("name"))
            Case 2, 7 ' LastEditedBy_Asc, LastEditedBy_Desc
                key = Function(n) CStr(If(_Data.FindUser("userId", Value(RecordOf(n), "lastEditedBy", "0")), New XElement("User")).Attribute("userName"))
            Case 8, 3 ' LastEdited_Asc, LastEdited_Desc
                key = Function(n) If(DateOf(n, "lastEdited"), Date.MinValue)
            Case 9, 4 ' Size_Asc, Size_Desc
                key = Function(n) CLng(If(CStr(n.Attribute("fileSize")), "0"))
            Case 10, 11, 22, 23 ' CreatedAscending, CreatedDescending, CreationDate_Ascending, CreationDate_Descending
                key = Function(n) If(DateOf(n, "created"), Date.MinValue)
            Case 16, 17 ' NumberAscending, NumberDescending
                key = Function(n) NumberOf(n)
            Case Else
                Return hits
        End Select
        Return If({6, 7, 3, 4, 11, 23, 17}.Contains(sorting), hits.OrderByDescending(key), hits.OrderBy(key))
    End Function

    Private Shared Function Flag(ByVal element As XElement, ByVal name As String) As Boolean
        Dim value As String = CStr(element.Attribute(name))
        Return value = "1" OrElse String.Equals(value, "true", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>Whether node lies below the node id/type (itself included).</summary>
    Private Function IsBelow(ByVal node As XElement, ByVal id As Integer, ByVal nodeType As Integer) As Boolean
        Dim current As XElement = node
        For depth As Integer = 0 To 50
            If current Is Nothing Then Return False
            If CInt(current.Attribute("id")) = id AndAlso CInt(current.Attribute("nodeType")) = nodeType Then Return True
            Dim parentId As String = CStr(current.Attribute("parent"))
            Dim parentType As String = CStr(current.Attribute("parentNodeType"))
            If parentId = "0" Then Return False
            current = _Data.Nodes.FirstOrDefault(Function(n) CStr(n.Attribute("id")) = parentId AndAlso CStr(n.Attribute("nodeType")) = parentType)
        Next
        Return False
    End Function

    ''' <summary>
    ''' Whether text holds each word of the query (case ignored). A word ending in * matches any
    ''' word it begins; "quoted words" must stand together; an empty query matches all.
    ''' </summary>
    Private Shared Function Matches(ByVal content As String, ByVal query As String) As Boolean
        If String.IsNullOrWhiteSpace(query) Then Return True
        ' The words of the text, those joined by hyphens (numbers such as 2026-0001) both whole and apart.
        Dim haystack As String = " " & Text.RegularExpressions.Regex.Replace(content.ToLowerInvariant(), "[^\p{L}\p{N}\-]+", " ") & " " & Text.RegularExpressions.Regex.Replace(content.ToLowerInvariant(), "[^\p{L}\p{N}]+", " ") & " "
        For Each token As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(query.ToLowerInvariant(), """([^""]*)""|(\S+)")
            Dim word As String = If(token.Groups(1).Success, token.Groups(1).Value, token.Groups(2).Value).Trim()
            If word = "and" Then Continue For
            If word.EndsWith("*") Then
                If Not haystack.Contains(" " & word.TrimEnd("*"c)) Then Return False
            ElseIf Not haystack.Contains(" " & Text.RegularExpressions.Regex.Replace(word, "[^\p{L}\p{N}\-]+", " ").Trim() & " ") Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' A row of the detailed result list as SearchResult.FromXml reads it (type 5: a document with
    ''' its "document" element, else a file with its "file" element); Nothing gives the row of totals.
    ''' </summary>
    Private Function SearchResultElement(ByVal node As XElement, ByVal total As Integer) As XElement
        Dim isDocument As Boolean = node IsNot Nothing AndAlso CStr(node.Attribute("nodeType")) = NODETYPE_DOCUMENT.ToString()
        Dim lastEdited As Date? = If(node Is Nothing, Nothing, DateOf(node, "lastEdited"))
        Dim result As New XElement("SearchResult",
            New XAttribute("displayName", If(node Is Nothing, "", CStr(node.Attribute("name")))), New XAttribute("lastEdited", If(lastEdited.HasValue, lastEdited.Value.ToString("u"), NO_DATE)),
            New XAttribute("lastEditedById", Value(If(node Is Nothing, Nothing, RecordOf(node)), "lastEditedBy", "0")), New XAttribute("recordId", If(node Is Nothing, "0", CStr(node.Attribute("id")))),
            New XAttribute("relevance", "100"), New XAttribute("summary", If(node Is Nothing, "", DescriptionOf(node))), New XAttribute("type", If(isDocument, "5", "0")),
            New XAttribute("words", ""), New XAttribute("pageCount", "0"), New XAttribute("totalFound", total), New XAttribute("engineTime", "0"), New XAttribute("sqlTime", "0"),
            New XAttribute("webServerTime", "0"), New XAttribute("uiTime", "0"), New XAttribute("moreResultsPresent", "0"))
        If node Is Nothing Then Return result
        If isDocument Then
            result.Add(New XElement(DocumentModel(node)) With {.Name = "document"})
        ElseIf RecordOf(node) IsNot Nothing Then
            result.Add(New XElement(RecordOf(node)) With {.Name = "file"})
        End If
        Return result
    End Function

    ''' <summary>
    ''' The document of a tree node in the element form Document.FromXml reads: its record where the
    ''' data holds one, else made from the node and its versions; what FromXml reads and the record
    ''' lacks (offlineState, properties_LastEdited ...) is taken from the one made.
    ''' </summary>
    Private Function DocumentModel(ByVal node As XElement) As XElement
        Dim record As XElement = RecordOf(node)
        Dim created As String = If(DateOf(node, "created")?.ToString("u"), NO_DATE)
        Dim lastEdited As String = If(DateOf(node, "lastEdited")?.ToString("u"), NO_DATE)
        Dim made As New XElement("Document",
            New XAttribute("id", CStr(node.Attribute("id"))), New XAttribute("parentId", CStr(node.Attribute("parent"))), New XAttribute("parentType", CStr(node.Attribute("parentNodeType"))),
            New XAttribute("fileId", If(CStr(node.Attribute("FileID")), "0")), New XAttribute("title", CStr(node.Attribute("name"))), New XAttribute("name", CStr(node.Attribute("name"))),
            New XAttribute("extension", If(CStr(node.Attribute("extension")), "")), New XAttribute("DocumentTypeId", If(CStr(node.Attribute("documentTypeId")), "0")),
            New XAttribute("checkOutToId", If(CStr(node.Attribute("checkedoutto")), "0")), New XAttribute("fileSize", If(CStr(node.Attribute("fileSize")), "0")),
            New XAttribute("created", created), New XAttribute("lastEdited", lastEdited), New XAttribute("lastUsed", lastEdited), New XAttribute("type", "0"), New XAttribute("number", ""),
            New XAttribute("published", If(CStr(node.Attribute("published")) = "1", lastEdited, NO_DATE)), New XAttribute("offlineState", If(CStr(node.Attribute("offlineState")), "0")),
            New XAttribute("deletedDate", NO_DATE), New XAttribute("properties_LastEdited", lastEdited))
        If record Is Nothing Then Return made
        Dim answer As New XElement(record)
        answer.Add(made.Attributes().Where(Function(a) answer.Attribute(a.Name) Is Nothing).Select(Function(a) New XAttribute(a)).ToList())
        Return answer
    End Function

#Region " What a node is searched by "

    ''' <summary>The record of a file or document node (Nothing for other nodes or without one).</summary>
    Private Function RecordOf(ByVal node As XElement) As XElement
        Select Case CStr(node.Attribute("nodeType"))
            Case CStr(NODETYPE_FILE)
                Return _Data.FindRecord("File", "id", CStr(node.Attribute("id")))
            Case NODETYPE_DOCUMENT.ToString()
                Return _Data.FindRecord("Document", "id", CStr(node.Attribute("id")))
        End Select
        Return Nothing
    End Function

    ''' <summary>A file's title (its node's name without one), a document's or folder's name.</summary>
    Private Function TitleOf(ByVal node As XElement) As String
        Return Value(RecordOf(node), "title", CStr(node.Attribute("name")))
    End Function

    Private Function NumberOf(ByVal node As XElement) As String
        Return Value(RecordOf(node), "number", String.Empty)
    End Function

    Private Function DescriptionOf(ByVal node As XElement) As String
        Dim record As XElement = RecordOf(node)
        Return Value(record, "summary", Value(record, "description", String.Empty))
    End Function

    ''' <summary>What the free text looks in: name, title, number and summary (a file's description).</summary>
    Private Function FreeTextOf(ByVal node As XElement) As String
        Return String.Join(" ", CStr(node.Attribute("name")), TitleOf(node), NumberOf(node), DescriptionOf(node))
    End Function

    ''' <summary>
    ''' The node's date of the kind (created, lastEdited): its record's, else (a document) that of
    ''' its first or latest version; Nothing without one.
    ''' </summary>
    Private Function DateOf(ByVal node As XElement, ByVal kind As String) As Date?
        Dim text As String = Value(RecordOf(node), kind, Nothing)
        If text Is Nothing AndAlso CStr(node.Attribute("nodeType")) = NODETYPE_DOCUMENT.ToString() Then
            Dim versions = _Data.Records("DocumentVersion").Where(Function(v) CStr(v.Attribute("documentId")) = CStr(node.Attribute("id"))).OrderBy(Function(v) CStr(v.Attribute("created"))).ToList()
            If versions.Count > 0 Then text = CStr(If(kind = "created", versions.First(), versions.Last()).Attribute("created"))
        End If
        Dim result As Date
        If text IsNot Nothing AndAlso Date.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, result) Then Return result
        Return Nothing
    End Function

#End Region

#Region " Filter items "

    ''' <summary>
    ''' Whether node passes the filter item (element named after its class). Items of other tables
    ''' (address book) and kinds this stand-in does not evaluate pass every node.
    ''' </summary>
    Private Function Passes(ByVal node As XElement, ByVal filter As XElement) As Boolean
        Select Case filter.Name.LocalName
            Case "SearchFilterTextFreeText"
                Return Matches(FreeTextOf(node), FilterText(filter))
            Case "SearchFilterTextTitle"
                Return Matches(TitleOf(node), FilterText(filter))
            Case "SearchFilterTextDescription"
                Return Matches(DescriptionOf(node), FilterText(filter))
            Case "SearchFilterFileNumber", "SearchFilterDocumentNumber"
                Dim number As String = FilterText(filter)
                Return String.IsNullOrEmpty(number) OrElse NumberOf(node).IndexOf(number, StringComparison.OrdinalIgnoreCase) >= 0
            Case "SearchFilterDateCreated"
                Return InPeriod(DateOf(node, "created"), filter)
            Case "SearchFilterDateModified"
                Return InPeriod(DateOf(node, "lastEdited"), filter)
        End Select
        Return True
    End Function

    ''' <summary>The text a text or number filter item holds.</summary>
    Private Shared Function FilterText(ByVal filter As XElement) As String
        Return If(CStr(filter.Attribute("text")), String.Empty)
    End Function

    ''' <summary>
    ''' Whether the date lies in the filter's period (its customTimePeriod: fixed dates, each
    ''' moved by its shift in days; an unset side is open). No date passes no period that is set.
    ''' </summary>
    Private Shared Function InPeriod(ByVal value As Date?, ByVal filter As XElement) As Boolean
        Dim periodText As String = CStr(filter.Attribute("customTimePeriod"))
        If String.IsNullOrEmpty(periodText) Then Return True
        Dim period As XElement = FirstObject(periodText)
        Dim from As Date? = PeriodSide(period, "fixedDateFrom", "shiftFrom")
        Dim [to] As Date? = PeriodSide(period, "fixedDateTo", "shiftTo")
        If Not from.HasValue AndAlso Not [to].HasValue Then Return True
        If Not value.HasValue Then Return False
        Return (Not from.HasValue OrElse value.Value >= from.Value) AndAlso (Not [to].HasValue OrElse value.Value < [to].Value.AddDays(1))
    End Function

    Private Shared Function PeriodSide(ByVal period As XElement, ByVal dateName As String, ByVal shiftName As String) As Date?
        Dim result As Date
        If Not Date.TryParse(CStr(period.Attribute(dateName)), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, result) Then Return Nothing
        If result.Year < 1800 OrElse result.Year > 9000 Then Return Nothing
        Return result.Date.AddDays(CInt(If(CStr(period.Attribute(shiftName)), "0")))
    End Function

#End Region

End Class
