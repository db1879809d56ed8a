' Loads and saves a user's external-publish search query through the web-service provider.
' LoadByUserId rebuilds one query from the reply's XML element, and Save sends the query as an XML
' string and converts the reply text to an Integer.
Namespace Model.Providers.Webservice
  Public Class SearchQuery
    Inherits GartaNia.Fundamentals.Model.Providers.ExternalPublish.SearchQuery

    Public Sub New(ByVal provider As Fundamentals.Model.Providers.WebService.Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' The return relies on an implicit narrowing conversion, which throws InvalidCastException if
    ''' the inherited Provider holds another type.
    ''' </summary>
    Public Overloads ReadOnly Property WebServiceProvider() As Fundamentals.Model.Providers.WebService.Provider
      Get
        Return Provider
      End Get
    End Property

    Public Overrides Function LoadByUserId(userId As Integer) As Fundamentals.Model.ExternalPublish.SearchQuery
      Dim request As New Fundamentals.Model.Providers.WebService.Provider.Request
      request.Parameters.Add("userId", userId)
      Dim response = WebServiceProvider.Execute(Job.ExternalPublish_SearchQuery_LoadByUserId, request)
      ' One query per user is expected here, and a null reply gives Nothing instead of an empty
      ' query.
      If response.ServerReturnedNull Then Return Nothing
      Return Fundamentals.Model.ExternalPublish.SearchQuery.FromXml(Provider, response.ToXmlElement)
    End Function

    Public Overrides Function Save(searchQuery As Fundamentals.Model.ExternalPublish.SearchQuery) As Integer
      Dim request As New Fundamentals.Model.Providers.WebService.Provider.Request
      request.Parameters.Add("searchQuery", searchQuery.ToXmlString)
      Dim response = WebServiceProvider.Execute(Job.ExternalPublish_SearchQuery_Save, request)
      ' Nothing becomes 0 for an Integer return; a non-null reply must be numeric text, so for
      ' example 15 returns 15.
      If response.ServerReturnedNull Then Return Nothing
      Return response.ToString
    End Function

  End Class
End Namespace
