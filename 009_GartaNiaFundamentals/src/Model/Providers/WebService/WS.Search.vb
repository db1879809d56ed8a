' Runs searches through the web service: full searches, quick searches over hierarchy items, and
' word matching for query completion. Each method builds a request, executes one search job and
' parses the reply; a null reply gives Nothing. PerformSearch also sends the current user's real
' home directory and, after parsing, writes the "more results" flag of the first result back onto
' the search object it was given.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Common
Imports GartaNia.Fundamentals.Model


Namespace Model.Providers.WebService
    Public Class Search
        Inherits GartaNia.Fundamentals.Model.Providers.Search.Search

        ''' <summary>
        ''' The web service provider passed in is kept by the base class and recovered through
        ''' WebServiceProvider.
        ''' </summary>
        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return DirectCast(Provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            End Get
        End Property

        ''' <summary>
        ''' The search itself is sent as XML, together with the current user's real home directory.
        ''' </summary>
        Public Overrides Function PerformSearch(ByVal search As GartaNia.Fundamentals.Model.Search, ByVal documentIdString As String, ByVal fileIdString As String, ByVal fileFolderIdString As String, ByVal ouFolderIDString As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchResult)
            Dim Request As New Provider.Request
            Request.Parameters.Add("search", search.ToXmlString())
            Dim realHomeDirectory As String = String.Empty
            ' With no current user the home directory stays an empty string, so the request always
            ' carries the parameter.
            If Provider.CurrentUser IsNot Nothing Then
                realHomeDirectory = Provider.CurrentUser.RealHomeDirectory
            End If
            Request.Parameters.Add("realHomeDirectory", realHomeDirectory)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Search_PerformSearch, Request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' Results are deserialized with the search result provider so that each item is
                ' bound to it.
                Dim results As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchResult) = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchResult).FromXmlString(DirectCast(Provider.SearchResult, ProviderBase(Of GartaNia.Fundamentals.Model.SearchResult)), response.ToString)
                ' The flag is only copied when there is at least one result; on an empty list the
                ' search keeps its previous MoreResultsPresent value.
                If results IsNot Nothing AndAlso results.Count > 0 Then
                    search.MoreResultsPresent = results(0).MoreResultsPresent
                End If
                Return results
            End If
        End Function

        ''' <summary>
        ''' Quick search returns hierarchy items rather than search results, and the two Booleans
        ''' are passed through to the server unchanged.
        ''' </summary>
        Public Overrides Function QuickSearch(ByVal SearchText As String, ByVal SearchDocuments As Boolean, ByVal SearchFiles As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem)
            Dim Request As New Provider.Request
            Request.Parameters.Add("searchText", SearchText)
            Request.Parameters.Add("searchDocuments", SearchDocuments)
            Request.Parameters.Add("searchFiles", SearchFiles)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Search_QuickSearch, Request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The organization hierarchy parses the reply, so the returned list holds whatever
                ' hierarchy item types it builds from the XML.
                Return WebServiceProvider.OrganizationHierachy.ListFromXml(response.ToXmlElement)
            End If
        End Function

        Public Overrides Function GetMatchingWords(ByVal currentQuery As String, ByVal tableId As TableId) As GartaNiaObjectList(Of String)
            Dim Request As New Provider.Request
            Request.Parameters.Add("currentQuery", currentQuery)
            ' The tableId enum is added as it is, not converted with CInt as in other providers.
            Request.Parameters.Add("tableId", tableId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Search_GetMatchingWords, Request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of String).FromXmlString(response.ToString)
            End If
        End Function
    End Class
End Namespace
