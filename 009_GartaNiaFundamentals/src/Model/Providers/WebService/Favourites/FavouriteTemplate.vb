' Routes favourite-template saving, deleting and loading through the web-service provider, with
' each call sent as one Provider.Request run by Execute under a FavouriteTemplate Job value. Only
' LoadByUserId reads the reply, parsing a template list from the response text.
Namespace Model.Providers.WebService.Favourites
  Public Class FavouriteTemplate
    Inherits Fundamentals.Model.Providers.Favourites.FavouriteTemplate

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Save is a Sub here, so no id comes back and the response is discarded.
    ''' </summary>
    Public Overrides Sub Save(FavouriteTemplate As Fundamentals.Model.Favourites.FavouriteTemplate)
      Dim request As New Provider.Request
      request.Parameters.Add("favouriteTemplate", FavouriteTemplate.ToXmlString)
      WebServiceProvider.Execute(Job.FavouriteTemplate_Save, request)
    End Sub

    Public Overrides Sub Delete(templateId As Integer, userId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("templateId", templateId)
      request.Parameters.Add("userId", userId)
      WebServiceProvider.Execute(Job.FavouriteTemplate_Delete, request)
    End Sub

    Public Overrides Function LoadByUserId(userId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Favourites.FavouriteTemplate)
      Dim request As New Provider.Request
      request.Parameters.Add("userId", userId)
      Dim response = WebServiceProvider.Execute(Job.FavouriteTemplate_LoadByUserId, request)
      ' A null reply returns Nothing rather than an empty list.
      If response.ServerReturnedNull Then Return Nothing
      Dim objectList As New GartaNiaObjectList(Of Fundamentals.Model.Favourites.FavouriteTemplate)
      Return objectList.FromXmlString(Provider.FavouriteTemplate, response.ToString)
    End Function

    ''' <summary>
    ''' Casts the inherited Provider to the web-service Provider that every method above uses for
    ''' Execute; CType throws InvalidCastException if Provider holds another type.
    ''' </summary>
    Public Overloads ReadOnly Property WebServiceProvider() As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

  End Class
End Namespace
