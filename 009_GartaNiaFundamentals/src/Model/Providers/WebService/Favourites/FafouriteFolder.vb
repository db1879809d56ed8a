' Routes favourite-folder operations through the web-service provider. Each method builds a
' Provider.Request from its arguments, calls Execute with the matching FavouriteFolder Job value,
' and converts the reply where there is one. A single folder is rebuilt from the reply's XML
' element, while folder lists are parsed from the reply text. CheckName and Save rely on implicit
' conversion of the reply text to Boolean or Integer. Delete and Move send ids only and ignore the
' reply.
Namespace Model.Providers.WebService.Favourites
  Public Class FafouriteFolder
    Inherits Fundamentals.Model.Providers.Favourites.FavouriteFolder

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the inherited Provider to the web-service Provider so that Execute is available; CType
    ''' throws InvalidCastException if Provider holds another type.
    ''' </summary>
    Public Overloads ReadOnly Property WebServiceProvider() As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

    Public Overrides Function CheckName(favouriteFolderId As Integer, name As String, userId As Integer) As Boolean
      Dim request As New Provider.Request
      request.Parameters.Add("favouriteFolderId", favouriteFolderId)
      request.Parameters.Add("name", name)
      request.Parameters.Add("userId", userId)
      Dim response = WebServiceProvider.Execute(Job.FavouriteFolder_CheckName, request)
      ' Nothing becomes False for a Boolean return, so a null reply reads as a False name check.
      ' Otherwise text such as True converts directly.
      If response.ServerReturnedNull Then Return Nothing
      Return response.ToString
    End Function

    Public Overrides Function LoadById(favouriteFolderId As Integer) As Fundamentals.Model.Favourites.FavouriteFolder
      Dim request As New Provider.Request
      request.Parameters.Add("favouriteFolderId", favouriteFolderId)
      Dim response = WebServiceProvider.Execute(Job.FavouriteFolder_LoadById, request)
      If response.ServerReturnedNull Then Return Nothing
      ' A single folder arrives as an XML element and is rebuilt with FavouriteFolder.FromXml,
      ' unlike the list loads, which parse the raw response text.
      Return Fundamentals.Model.Favourites.FavouriteFolder.FromXml(Provider, response.ToXmlElement)
    End Function

    Public Overrides Function LoadByParentId(parentId As Integer, userId As Integer, Optional loadAll As Boolean = False) As GartaNiaObjectList(Of Fundamentals.Model.Favourites.FavouriteFolder)
      Dim request As New Provider.Request
      request.Parameters.Add("parentId", parentId)
      request.Parameters.Add("userId", userId)
      ' loadAll is optional with a default of False but is always added, so the server receives
      ' False whenever the caller omits it.
      request.Parameters.Add("loadAll", loadAll)
      Dim response = WebServiceProvider.Execute(Job.FavouriteFolder_LoadByParentId, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim objectList As New GartaNiaObjectList(Of Fundamentals.Model.Favourites.FavouriteFolder)
      ' A null reply returns Nothing before the list is built; otherwise Provider.FavouriteFolder
      ' and the response text go to FromXmlString.
      Return objectList.FromXmlString(Provider.FavouriteFolder, response.ToString)
    End Function

    Public Overrides Function Save(favouriteFolder As Fundamentals.Model.Favourites.FavouriteFolder) As Integer
      Dim request As New Provider.Request
      request.Parameters.Add("favouriteFolder", favouriteFolder.ToXmlString)
      Dim response = WebServiceProvider.Execute(Job.FavouriteFolder_Save, request)
      ' Nothing becomes 0 for an Integer return, and any other reply must be numeric text.
      If response.ServerReturnedNull Then Return Nothing
      Return response.ToString
    End Function

    Public Overrides Sub Delete(favouriteFolderId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("favouriteFolderId", favouriteFolderId)
      WebServiceProvider.Execute(Job.FavouriteFolder_Delete, request)
    End Sub

    Public Overrides Function LoadByUserId(userId As Integer, showChildrenIndicationForContent As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.Favourites.FavouriteFolder)
      Dim request As New Provider.Request
      request.Parameters.Add("userId", userId)
      ' The flag is added as a Boolean, unchanged, and nothing in this method interprets it.
      request.Parameters.Add("showChildrenIndicationForContent", showChildrenIndicationForContent)
      Dim response = WebServiceProvider.Execute(Job.FavouriteFolder_LoadByUserId, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim objectList As New GartaNiaObjectList(Of Fundamentals.Model.Favourites.FavouriteFolder)
      Return objectList.FromXmlString(Provider.FavouriteFolder, response.ToString)
    End Function

    ''' <summary>
    ''' Both ids go in one request and the response is not read, so this method gives the caller no
    ''' result.
    ''' </summary>
    Public Overrides Sub Move(favouriteFolderId As Integer, newParentId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("favouriteFolderId", favouriteFolderId)
      request.Parameters.Add("newParentId", newParentId)
      WebServiceProvider.Execute(Job.FavouriteFolder_Move, request)
    End Sub

  End Class
End Namespace
