' Serves zip codes from the web service, or from SharedOfflineProvider for the two load methods
' when CacheExists is true. Zip codes are identified by a code and country pair, which lookup,
' delete and the name check send as separate parameters. Save, SaveList, Delete and CheckName
' always call the server, and each return method has its own fallback for a null reply.
Namespace Model.Providers.WebService
  Public Class ZipCode
    Inherits AddressBook.ZipCode

#Region "Properties"

    Public ReadOnly Property WebServiceProvider() As Provider
      Get
        ' Casts the inherited Provider to the web-service type; a provider of another type makes
        ' this cast throw InvalidCastException.
        Return CType(Provider, WebService.Provider)
      End Get
    End Property

#End Region

#Region "Constructors"

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region "Functions"

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.ZipCode)
      If CacheExists Then ' Offline mode
        Return SharedOfflineProvider.ZipCode.LoadAll()
      Else ' Server mode
        Dim Request As New Provider.Request
        Dim Response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Zipcode_LoadAll, Request)
        ' A null reply gives Nothing instead of an empty list.
        If Response.ServerReturnedNull Then
          Return Nothing
        Else
          Dim zipCodes As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.ZipCode)
          Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.ZipCode).FromXmlString(Provider.ZipCode, Response.ToString)
        End If
      End If
    End Function

    Public Overrides Function LoadByZipCode(ByVal zipCode As String, ByVal country As String) As Fundamentals.Model.AddressBook.ZipCode
      If CacheExists Then ' Offline mode
        Return SharedOfflineProvider.ZipCode.LoadByZipCode(zipCode, country)
      Else ' Server mode
        Dim Request As New Provider.Request
        Request.Parameters.Add("zipCode", zipCode)
        Request.Parameters.Add("country", country)
        Dim Response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Zipcode_LoadByZipCode, Request)
        If Response.ServerReturnedNull Then
          Return Nothing
        Else
          ' The reply is read as one XML element and built into a single zip code.
          Return Fundamentals.Model.AddressBook.ZipCode.FromXml(Me.Provider, Response.ToXmlElement)
        End If
      End If
    End Function

    Public Overrides Function Save(ByVal zipCode As Fundamentals.Model.AddressBook.ZipCode, ByVal ignoreStreet As Boolean) As Integer
      Dim Request As New Provider.Request
      Request.Parameters.Add("zipCode", zipCode.ToXmlString)
      ' ignoreStreet is only forwarded to the server; this class does nothing else with it.
      Request.Parameters.Add("ignoreStreet", ignoreStreet)
      Dim Response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Zipcode_Save, Request)
      ' A null reply returns -1. Otherwise the reply text is converted to Integer.
      If Response.ServerReturnedNull Then
        Return -1
      Else
        Return Response.ToString
      End If
    End Function

    Public Overrides Sub SaveList(ByVal zipCodes As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.ZipCode), ByVal ignoreStreet As Boolean)
      Dim Request As New Provider.Request
      ' The whole list travels in one request as a single XML string, along with the same
      ' ignoreStreet flag for every item.
      Request.Parameters.Add("zipCodes", zipCodes.ToXmlString)
      Request.Parameters.Add("ignoreStreet", ignoreStreet)
      WebServiceProvider.Execute(Enums.Job.Zipcode_SaveList, Request)
    End Sub

    Public Overrides Sub Delete(ByVal zipCode As String, ByVal country As String)
      Dim Request As New Provider.Request
      Request.Parameters.Add("zipCode", zipCode)
      Request.Parameters.Add("country", country)
      WebServiceProvider.Execute(Enums.Job.Zipcode_DeleteByKey, Request)
    End Sub

    Public Overrides Function CheckName(ByVal zipCodeId As Integer, ByVal zipCode As String, ByVal country As String) As Boolean
      Dim Request As New Provider.Request
      Request.Parameters.Add("zipCodeId", zipCodeId)
      Request.Parameters.Add("zipCode", zipCode)
      Request.Parameters.Add("country", country)
      Dim Response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Zipcode_CheckName, Request)
      ' Here a null reply counts as True, unlike the phone and email type checks, where it means
      ' False. Other reply text is converted to Boolean.
      If Response.ServerReturnedNull Then
        Return True
      Else
        Return Response.ToString
      End If
    End Function

#End Region

  End Class
End Namespace
