' Sends country-alias saves, deletes and per-country loads to a web service as Execute jobs.
' Delete, like Save, sends the whole alias as XML instead of an id, and neither method looks at
' the reply. LoadByCountryId rebuilds the aliases from the reply XML through the provider's
' CountryAlias store.
Namespace Model.Providers.WebService
  Public Class CountryAlias
    Inherits Model.Providers.AddressBook.CountryAlias

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
      Get
        Return Me.Provider
      End Get
    End Property

    Public Overrides Sub Save(countryAlias As Model.AddressBook.CountryAlias)
      Dim request As New Provider.Request
      request.Parameters.Add("countryAlias", countryAlias.ToXmlString)
      WebServiceProvider.Execute(Enums.Job.SaveCountryAlias, request)
    End Sub

    Public Overrides Sub Delete(countryAlias As Model.AddressBook.CountryAlias)
      Dim request As New Provider.Request
      request.Parameters.Add("countryAlias", countryAlias.ToXmlString)
      WebServiceProvider.Execute(Enums.Job.DeleteCountryAlias, request)
    End Sub

    Public Overrides Function LoadByCountryId(countryId As Integer) As GartaNiaObjectList(Of Model.AddressBook.CountryAlias)
      Dim request As New Provider.Request
      request.Parameters.Add("countryId", countryId)
      Dim r = WebServiceProvider.Execute(Enums.Job.LoadCountryAliasByCountryId, request)
      ' When the server has no answer, callers get Nothing rather than an empty list.
      If r.ServerReturnedNull Then
        Return Nothing
      Else
        Dim c As New GartaNiaObjectList(Of Model.AddressBook.CountryAlias)
        Return GartaNiaObjectList(Of Model.AddressBook.CountryAlias).FromXmlString(
                      Me.Provider.CountryAlias, r.ToString())
      End If
    End Function

  End Class
End Namespace
