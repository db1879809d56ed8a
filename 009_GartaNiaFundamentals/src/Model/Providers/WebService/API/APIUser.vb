' Stores and reads links between users and API applications through a remote web service,
' overriding the base provider's operations. Each method packs its arguments into a new
' named-parameter request, calls Execute with the Job value for that operation, and reads any
' reply as XML into model objects. The only state kept is the provider passed to the constructor.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService.API
  Public Class APIUser
    Inherits GartaNia.Fundamentals.Model.Providers.API.APIUser

#Region " Constructors "

    Public Sub New(ByVal provider As WebService.Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region " Names "

    Public ReadOnly Property WebServiceProvider() As Provider
      Get
        Return DirectCast(Me.Provider, Provider)
      End Get
    End Property

#End Region

#Region " Methods "

#Region "Save"
    ''' <summary>
    ''' The user is sent as one XML string and the reply of Execute is not read, so no id comes
    ''' back.
    ''' </summary>
    Public Overrides Sub Save(ByVal apiUser As Model.API.APIUser)
      Dim request As New Provider.Request
      request.Parameters.Add("apiUser", apiUser.ToXmlString)
      Me.WebServiceProvider.Execute(Job.APIUserSave, request)
    End Sub
#End Region

#Region "Delete"
    ''' <summary>
    ''' A record is addressed by the user id and application id together, so both are sent.
    ''' </summary>
    Public Overrides Sub Delete(ByVal userId As Integer, ByVal applicationId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("userId", userId)
      request.Parameters.Add("applicationId", applicationId)
      Me.WebServiceProvider.Execute(Job.APIUserDelete, request)
    End Sub
#End Region

#Region "LoadByUserIdandApplicationId"
    Public Overrides Function LoadByIdUserIdandApplicationId(userId As Integer, ByVal applicationId As Integer) As Model.API.APIUser
      Dim request As New Provider.Request
      request.Parameters.Add("userId", userId)
      request.Parameters.Add("applicationID", applicationId)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.APIUserLoadByUserIdandApplicationId, request)
      If response.ServerReturnedNull Then Return Nothing
      Return Model.API.APIUser.FromXml(Me.Provider, response.ToXmlElement)
    End Function

#End Region

#Region "LoadAll"
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.API.APIUser)
      Dim request As New Provider.Request
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.APIUserLoadAll, request)
      ' A null reply yields Nothing rather than an empty list.
      If response.ServerReturnedNull Then Return Nothing

      Dim resultList = New GartaNiaObjectList(Of Model.API.APIUser)
      Return GartaNiaObjectList(Of Model.API.APIUser).FromXmlString(Me.Provider.APIUser, response.ToString)
    End Function
#End Region

#End Region
  End Class
End Namespace
