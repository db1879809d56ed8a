' Loads the columns of one search result view over the web service. The view id goes into a
' request, the reply's XML text is turned into a typed list, and a null server reply yields
' Nothing rather than an empty list.
Imports System.Security.Cryptography

Namespace Model.Providers.WebService

  Public Class SearchResultViewColumn
    Inherits Providers.SearchResultViewColumn

    Public Sub New(provider As Providers.WebService.Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As WebService.Provider
      Get
        Return CType(Provider, WebService.Provider)
      End Get
    End Property

    ''' <inheritdoc/>
    Public Overrides Function LoadBySearchResultViewId(searchResultViewId As Integer) As GartaNiaObjectList(Of Model.SearchResultViewColumn)
      Dim request As New Provider.Request()
      request.Parameters.Add("searchResultViewId", searchResultViewId)
      Dim response As Provider.Response = WebServiceProvider.Execute(10220001, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim result As New GartaNiaObjectList(Of Model.SearchResultViewColumn)
      ' FromXmlString builds the list from the whole reply text, using
      ' Provider.SearchResultViewColumn.
      result = GartaNiaObjectList(Of Model.SearchResultViewColumn).FromXmlString(Provider.SearchResultViewColumn, response.ToString)
      Return result
    End Function

  End Class

End Namespace
