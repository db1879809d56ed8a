' Sends ad mapping item loads and saves to the web service. Each call builds a Provider.Request,
' names a job from Enums.Job and runs it through Execute. On load, the XML reply text becomes a
' list.
Namespace Model.Providers.WebService
    Public Class AdMappingItem
    Inherits AD.AdMappingItem

    Public ReadOnly Property WebServiceProvider() As Provider
      Get
        Return Provider
      End Get
    End Property

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.AD.AdMappingItem)
      Dim Request As New Provider.Request
      Dim Response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AdMappingItem_LoadAll, Request)
      ' A null reply from the server yields Nothing rather than an empty list.
      If Response.ServerReturnedNull Then
        Return Nothing
      Else
        Dim adMappingItems As New GartaNiaObjectList(Of Fundamentals.Model.AD.AdMappingItem)
        Return GartaNiaObjectList(Of Fundamentals.Model.AD.AdMappingItem).FromXmlString(Me.Provider.AdMappingItem, Response.ToString)
      End If
    End Function

    Public Overrides Sub Save(adMappingItem As Fundamentals.Model.AD.AdMappingItem)
      Dim Request As New Provider.Request
      ' The item travels as its XML string under the "adMappingItem" key, and the reply is not
      ' read.
      Request.Parameters.Add("adMappingItem", adMappingItem.ToXmlString)
      WebServiceProvider.Execute(Enums.Job.AdMappingItem_Save, Request)
    End Sub

  End Class
End Namespace
