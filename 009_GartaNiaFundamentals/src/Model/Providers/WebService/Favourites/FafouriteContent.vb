' Routes favourite-content operations through the web-service provider. Each method fills a
' Provider.Request with its arguments under named parameters and runs Execute with the matching
' FavouriteContent Job value. The delete methods send only keys and discard the response. Loading
' parses a list from the response text, and Save converts the response text to an Integer.
Namespace Model.Providers.WebService.Favourites
  Public Class FafouriteContent
    Inherits Fundamentals.Model.Providers.Favourites.FavouriteContent

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the inherited Provider to the web-service Provider so that Execute is reachable; CType
    ''' throws InvalidCastException if Provider holds another type.
    ''' </summary>
    Public Overloads ReadOnly Property WebServiceProvider() As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

    Public Overrides Sub Delete(favouriteContentId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("favouriteContentId", favouriteContentId)
      WebServiceProvider.Execute(Job.FavouriteContent_Delete, request)
    End Sub

    ''' <summary>
    ''' Both keys travel in one request, so the delete is scoped to the pairing of folder and user
    ''' rather than to either key alone.
    ''' </summary>
    Public Overrides Sub DeleteByFavouriteFolderAndUserId(favouriteFolderId As Integer, userId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("favouriteFolderId", favouriteFolderId)
      request.Parameters.Add("userId", userId)
      WebServiceProvider.Execute(Job.FavouriteContent_DeleteByFavouriteFolderAndUserId, request)
    End Sub

    Public Overrides Function LoadByFavouriteFolderId(favouriteFolderId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Favourites.FavouriteContent)
      Dim request As New Provider.Request
      request.Parameters.Add("favouriteFolderId", favouriteFolderId)
      Dim response = WebServiceProvider.Execute(Job.FavouriteContent_LoadByFavouriteFolderId, request)
      ' A null reply returns Nothing rather than an empty list.
      If response.ServerReturnedNull Then Return Nothing
      Dim objectList As New GartaNiaObjectList(Of Fundamentals.Model.Favourites.FavouriteContent)
      Return objectList.FromXmlString(Provider.FavouriteContent, response.ToString)
    End Function

    Public Overrides Function Save(favouriteContent As Fundamentals.Model.Favourites.FavouriteContent) As Integer
      Dim request As New Provider.Request
      request.Parameters.Add("favouriteContent", favouriteContent.ToXmlString)
      Dim response = WebServiceProvider.Execute(Job.FavouriteContent_Save, request)
      ' For an Integer return, Nothing becomes 0. A non-null reply must be numeric text to
      ' convert; for example, the text 7 returns 7.
      If response.ServerReturnedNull Then Return Nothing
      Return response.ToString
    End Function

    Public Overrides Sub DeleteByIdAndParent(recordId As Integer, favouriteFolderId As Integer, tableId As Fundamentals.Enums.NodeType)
      Dim request As New Provider.Request
      request.Parameters.Add("recordId", recordId)
      request.Parameters.Add("favouriteFolderId", favouriteFolderId)
      ' tableId is a NodeType enum added as the enum value, whereas DeleteItems receives its
      ' tableId already as an Integer.
      request.Parameters.Add("tableId", tableId)
      WebServiceProvider.Execute(Job.FavouriteContent_DeleteByIdAndParent, request)
    End Sub

    Public Overrides Sub DeleteItems(favouriteFolderId As Integer, recordString As String, tableId As Integer)
      Dim request As New Provider.Request
      ' recordString is passed through exactly as given, with no parsing or splitting done here.
      request.Parameters.Add("recordString", recordString)
      request.Parameters.Add("favouriteFolderId", favouriteFolderId)
      request.Parameters.Add("tableId", tableId)
      WebServiceProvider.Execute(Job.FavouriteContent_DeleteItems, request)
    End Sub

  End Class
End Namespace
