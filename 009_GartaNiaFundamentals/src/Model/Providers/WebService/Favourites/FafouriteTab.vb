' Routes favourite-tab operations through the web-service provider. Each method fills a
' Provider.Request, calls Execute with the matching FavouriteTab Job value, and converts the
' reply. A tab list is parsed from the reply text, a single tab from its XML element, and Save's
' reply is converted to an Integer. SaveSort sends a whole list in one request and ignores the
' reply.
Namespace Model.Providers.WebService.Favourites
  Public Class FafouriteTab
    Inherits Fundamentals.Model.Providers.Favourites.FavouriteTab

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the inherited Provider to the web-service Provider; CType throws InvalidCastException
    ''' if Provider holds another type.
    ''' </summary>
    Public Overloads ReadOnly Property WebServiceProvider() As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

    Public Overrides Sub Delete(favouriteTabId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("favouriteTabId", favouriteTabId)
      WebServiceProvider.Execute(Job.FavouriteTab_Delete, request)
    End Sub

    Public Overrides Function LoadByUserId(userId As Integer, Optional showAll As Boolean = False) As GartaNiaObjectList(Of Fundamentals.Model.Favourites.FavouriteTab)
      Dim request As New Provider.Request
      request.Parameters.Add("userId", userId)
      ' showAll defaults to False and is always sent, so omitting it still passes an explicit
      ' False.
      request.Parameters.Add("showAll", showAll)
      Dim response = WebServiceProvider.Execute(Job.FavouriteTab_LoadByUserId, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim objectList As New GartaNiaObjectList(Of Fundamentals.Model.Favourites.FavouriteTab)
      Return objectList.FromXmlString(Provider.FavouriteTab, response.ToString)
    End Function

    ''' <summary>
    ''' This request has the same shape as LoadByUserId without showAll, so any difference in which
    ''' tabs come back is decided by the Job value, not by this code.
    ''' </summary>
    Public Overrides Function LoadAllowedByUserId(userId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Favourites.FavouriteTab)
      Dim request As New Provider.Request
      request.Parameters.Add("userId", userId)
      Dim response = WebServiceProvider.Execute(Job.FavouriteTab_LoadAllowedByUserId, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim objectList As New GartaNiaObjectList(Of Fundamentals.Model.Favourites.FavouriteTab)
      Return objectList.FromXmlString(Provider.FavouriteTab, response.ToString)
    End Function

    Public Overrides Function Save(favouriteTab As Fundamentals.Model.Favourites.FavouriteTab) As Integer
      Dim request As New Provider.Request
      request.Parameters.Add("favouriteTab", favouriteTab.ToXmlString)
      Dim response = WebServiceProvider.Execute(Job.FavouriteTab_Save, request)
      ' Nothing becomes 0 for an Integer return; a non-null reply must be numeric text.
      If response.ServerReturnedNull Then Return Nothing
      Return response.ToString
    End Function

    Public Overrides Function LoadById(favouriteTabId As Integer) As Fundamentals.Model.Favourites.FavouriteTab
      Dim request As New Provider.Request
      request.Parameters.Add("favouriteTabId", favouriteTabId)
      Dim response = WebServiceProvider.Execute(Job.FavouriteTab_LoadById, request)
      If response.ServerReturnedNull Then Return Nothing
      ' A null reply gives Nothing; otherwise the tab is rebuilt with FavouriteTab.FromXml from
      ' the reply's XML element.
      Return Fundamentals.Model.Favourites.FavouriteTab.FromXml(Provider, response.ToXmlElement)
    End Function

    Public Overrides Sub SaveSort(favouriteTabs As GartaNiaObjectList(Of Fundamentals.Model.Favourites.FavouriteTab))
      Dim request As New Provider.Request
      ' The whole list is serialised with ToXmlString into one parameter, so the server receives
      ' the tabs in the order the list holds them.
      request.Parameters.Add("favouriteTabs", favouriteTabs.ToXmlString)
      WebServiceProvider.Execute(Job.FavouriteTab_SaveSort, request)
    End Sub

  End Class
End Namespace
