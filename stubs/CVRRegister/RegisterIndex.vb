' Stands in for the search engine behind the CVR register: the records of each index
' (virksomhed = companies, produktionsenhed = production units) come from the data file, and
' each search evaluates the query the client sent: term, terms, query_string (every word must
' occur in the field), bool with must / must_not, exists and match_all, then keeps only the
' fields named in _source and at most size hits.
Imports System.IO
Imports Newtonsoft.Json.Linq

Public Class RegisterIndex

    Private ReadOnly _Indexes As New Dictionary(Of String, List(Of JObject))(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' The file holds one array per index name, each record written as a search hit is:
    ''' {"virksomhed": [{"_id": "...", "_source": {"Vrvirksomhed": {...}}}], "produktionsenhed": [...]}.
    ''' </summary>
    Public Shared Function Load(fileName As String) As RegisterIndex
        Dim result As New RegisterIndex()
        Dim root As JObject = JObject.Parse(File.ReadAllText(fileName))
        For Each indexProperty As JProperty In root.Properties()
            result._Indexes(indexProperty.Name) = indexProperty.Value.OfType(Of JObject)().ToList()
        Next
        Return result
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return _Indexes.Values.Sum(Function(records) records.Count)
        End Get
    End Property

    Public Function Search(indexName As String, request As JObject) As JObject
        Dim records As List(Of JObject) = Nothing
        If Not _Indexes.TryGetValue(indexName, records) Then records = New List(Of JObject)
        Dim query As JObject = TryCast(request("query"), JObject)
        Dim size As Integer = If(request("size") IsNot Nothing, request("size").Value(Of Integer)(), 10)
        Dim sourceFields As List(Of String) = Nothing
        If TypeOf request("_source") Is JArray Then sourceFields = request("_source").Values(Of String)().ToList()

        Dim found As List(Of JObject) = records.Where(Function(record) Matches(CType(record("_source"), JObject), query)).ToList()
        Dim hits As New JArray()
        For Each record As JObject In found.Take(size)
            hits.Add(New JObject(
                New JProperty("_index", "cvr-permanent-" & indexName.ToLowerInvariant()),
                New JProperty("_type", "_doc"),
                New JProperty("_id", record("_id")),
                New JProperty("_score", 1.0),
                New JProperty("_source", Project(CType(record("_source"), JObject), sourceFields))))
        Next
        Return New JObject(
            New JProperty("took", 0),
            New JProperty("timed_out", False),
            New JProperty("_shards", New JObject(New JProperty("total", 1), New JProperty("successful", 1), New JProperty("skipped", 0), New JProperty("failed", 0))),
            New JProperty("hits", New JObject(
                New JProperty("total", found.Count),
                New JProperty("max_score", If(found.Count > 0, CType(1.0, JToken), JValue.CreateNull())),
                New JProperty("hits", hits))))
    End Function

#Region "Query evaluation"

    Private Shared Function Matches(source As JObject, query As JObject) As Boolean
        If query Is Nothing OrElse Not query.HasValues Then Return True
        For Each clause As JProperty In query.Properties()
            If Not MatchesClause(source, clause.Name, clause.Value) Then Return False
        Next
        Return True
    End Function

    Private Shared Function MatchesClause(source As JObject, kind As String, body As JToken) As Boolean
        Select Case kind
            Case "match_all"
                Return True
            Case "term"
                Return CType(body, JObject).Properties().All(Function(p) ValuesAt(source, p.Name).Any(Function(v) SameValue(v, p.Value)))
            Case "terms"
                Return CType(body, JObject).Properties().All(Function(p) ValuesAt(source, p.Name).Any(Function(v) p.Value.Any(Function(wanted) SameValue(v, wanted))))
            Case "exists"
                Return ValuesAt(source, body.Value(Of String)("field")).Any(Function(v) v.Type <> JTokenType.Null)
            Case "query_string"
                Return MatchesText(source, body.Value(Of String)("default_field"), body.Value(Of String)("query"))
            Case "bool"
                Dim boolQuery As JObject = CType(body, JObject)
                For Each must As JObject In Clauses(boolQuery("must"))
                    If Not Matches(source, must) Then Return False
                Next
                For Each mustNot As JObject In Clauses(boolQuery("must_not"))
                    If Matches(source, mustNot) Then Return False
                Next
                Return True
            Case Else
                Throw New NotSupportedException("query type not supported: " & kind)
        End Select
    End Function

    ''' <summary>A bool part holds one query object or an array of them.</summary>
    Private Shared Function Clauses(part As JToken) As IEnumerable(Of JObject)
        If part Is Nothing Then Return Enumerable.Empty(Of JObject)()
        If TypeOf part Is JArray Then Return part.OfType(Of JObject)()
        Return {CType(part, JObject)}
    End Function

    Private Shared Function SameValue(found As JToken, wanted As JToken) As Boolean
        Return String.Equals(found.ToString(), wanted.ToString(), StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Every term of the query ("Nord AND Byg", or words separated by spaces) must be one of the
    ''' words of the field; a term ending in * matches words that start with it.
    ''' </summary>
    Private Shared Function MatchesText(source As JObject, field As String, queryText As String) As Boolean
        If String.IsNullOrWhiteSpace(queryText) Then Return False
        Dim terms As String() = queryText.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Where(Function(t) t <> "AND").ToArray()
        Return ValuesAt(source, field).Any(
            Function(v)
                Dim fieldWords As String() = Words(v.ToString())
                Return terms.All(Function(term) fieldWords.Any(Function(word) If(term.EndsWith("*"), word.StartsWith(term.TrimEnd("*"c), StringComparison.OrdinalIgnoreCase), String.Equals(word, Words(term).FirstOrDefault(), StringComparison.OrdinalIgnoreCase))))
            End Function)
    End Function

    Private Shared Function Words(text As String) As String()
        Return System.Text.RegularExpressions.Regex.Split(text, "[^\p{L}\p{N}*]+").Where(Function(w) w.Length > 0).ToArray()
    End Function

    ''' <summary>The values at a dotted path; arrays on the way are walked element by element.</summary>
    Private Shared Function ValuesAt(token As JToken, path As String) As List(Of JToken)
        Dim current As New List(Of JToken) From {token}
        For Each name As String In path.Split("."c)
            Dim nextLevel As New List(Of JToken)
            For Each item As JToken In current
                For Each element As JToken In Flatten(item)
                    Dim child As JToken = If(TypeOf element Is JObject, element(name), Nothing)
                    If child IsNot Nothing Then nextLevel.Add(child)
                Next
            Next
            current = nextLevel
        Next
        Return current.SelectMany(Function(v) Flatten(v)).ToList()
    End Function

    ''' <summary>An array stands for its elements, any other token for itself.</summary>
    Private Shared Function Flatten(token As JToken) As IEnumerable(Of JToken)
        If TypeOf token Is JArray Then Return token.Children()
        Return {token}
    End Function

#End Region

#Region "_source filtering"

    Private Shared Function Project(source As JObject, fields As List(Of String)) As JObject
        If fields Is Nothing Then Return CType(source.DeepClone(), JObject)
        Dim result As New JObject()
        For Each field As String In fields
            Include(source, result, field.Split("."c), 0)
        Next
        Return result
    End Function

    Private Shared Sub Include(source As JObject, target As JObject, parts As String(), position As Integer)
        Dim value As JToken = source(parts(position))
        If value Is Nothing Then Return
        If position = parts.Length - 1 Then
            target(parts(position)) = value.DeepClone()
        ElseIf TypeOf value Is JObject Then
            Dim child As JObject = If(TryCast(target(parts(position)), JObject), New JObject())
            Include(CType(value, JObject), child, parts, position + 1)
            target(parts(position)) = child
        ElseIf TypeOf value Is JArray Then
            Dim sourceArray As JArray = CType(value, JArray)
            Dim targetArray As JArray = TryCast(target(parts(position)), JArray)
            If targetArray Is Nothing Then
                targetArray = New JArray(sourceArray.Select(Function(e) CType(New JObject(), JToken)))
            End If
            For i As Integer = 0 To sourceArray.Count - 1
                If TypeOf sourceArray(i) Is JObject Then Include(CType(sourceArray(i), JObject), CType(targetArray(i), JObject), parts, position + 1)
            Next
            target(parts(position)) = targetArray
        End If
    End Sub

#End Region

End Class
