' Serves API application records from a remote web service by overriding the base provider's save,
' delete and load operations. Each method fills a new request with named parameters and passes it
' to the web-service provider's Execute along with a Job value that selects the server operation.
' Replies come back as text and are read either as an integer id or as XML rebuilt into model
' objects.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService.API
  Public Class APIApplication
    Inherits GartaNia.Fundamentals.Model.Providers.API.APIApplication

#Region " Constructors "

    Public Sub New(ByVal provider As WebService.Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region " Names "

    ''' <summary>
    ''' Narrows the provider kept by the base class to the web-service type so Execute can be
    ''' called; the constructor only accepts that type, so the cast holds.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider() As Provider
      Get
        Return DirectCast(Me.Provider, Provider)
      End Get
    End Property

#End Region

#Region " Methods "

#Region "Save"
    Public Overrides Function Save(ByVal apiApplication As Model.API.APIApplication) As Integer
      Dim request As New Provider.Request
      request.Parameters.Add("apiApplication", apiApplication.ToXmlString)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.APIApplicationSave, request)
      ' A null reply gives 0; otherwise the reply text, such as "15", converts to 15.
      If response.ServerReturnedNull Then Return 0
      Return CInt(response.ToString)
    End Function
#End Region

#Region "Delete"
    Public Overrides Sub Delete(ByVal apiApplicationId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("apiApplicationId", apiApplicationId)
      Me.WebServiceProvider.Execute(Job.APIApplicationDelete, request)
    End Sub
#End Region

#Region "LoadById"
    Public Overrides Function LoadById(apiApplicationId As Integer) As Model.API.APIApplication
      Dim request As New Provider.Request
      request.Parameters.Add("apiApplicationId", apiApplicationId)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.APIApplicationLoadById, request)
      If response.ServerReturnedNull Then Return Nothing
      Return Model.API.APIApplication.FromXml(Me.Provider, response.ToXmlElement)
    End Function
#End Region

#Region "LoadAll"
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.API.APIApplication)
      Dim request As New Provider.Request
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.APIApplicationLoadAll, request)
      If response.ServerReturnedNull Then Return Nothing

      Dim resultList = New GartaNiaObjectList(Of Model.API.APIApplication)
      Return GartaNiaObjectList(Of Model.API.APIApplication).FromXmlString(Me.Provider.APIApplication, response.ToString)
    End Function
#End Region

#End Region
  End Class
End Namespace
