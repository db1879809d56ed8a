' Sends country operations to a web service, one Execute job per method, with each parameter named
' after its argument. No method consults a cache, so every call reaches the server. Replies are
' converted from text or XML. When ServerReturnedNull is set, InUse and CheckName give False, Save
' gives 0 because Nothing becomes 0 for an Integer, and the loads give Nothing.
Namespace Model.Providers.WebService
  Public Class Country
    Inherits Model.Providers.AddressBook.Country

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
      Get
        Return Me.Provider
      End Get
    End Property

    Public Overrides Function InUse(countryId As Integer) As Boolean
      Dim request As New Provider.Request
      request.Parameters.Add("countryId", countryId)
      Dim response = WebServiceProvider.Execute(Enums.Job.CheckCountry, request)
      ' A missing answer is reported as not in use.
      If response.ServerReturnedNull Then
        Return False
      Else
        Return CType(response.ToString(), Boolean)
      End If
    End Function

    Public Overrides Function Save(country As Model.AddressBook.Country) As Integer
      Dim request As New Provider.Request
      ' The whole country is sent as XML. The reply text must be numeric, or the Integer
      ' conversion throws.
      request.Parameters.Add("country", country.ToXmlString)
      Dim r = WebServiceProvider.Execute(Enums.Job.SaveCountry, request)
      If r.ServerReturnedNull Then
        Return Nothing
      Else
        Return CType(r.ToString(), Integer)
      End If
    End Function

    Public Overrides Sub Delete(countryId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("countryId", countryId)
      WebServiceProvider.Execute(Enums.Job.DeleteCountry, request)
    End Sub

    Public Overrides Function LoadById(countryId As Integer) As Model.AddressBook.Country
      Dim request As New Provider.Request
      request.Parameters.Add("countryId", countryId)
      Dim r = WebServiceProvider.Execute(Enums.Job.LoadCountryById, request)
      If r.ServerReturnedNull Then
        Return Nothing
      Else
        ' A single country is read from the reply's XML element rather than from its text.
        Return Model.AddressBook.Country.FromXml(Me.Provider, r.ToXmlElement())
      End If
    End Function

    Public Overrides Function LoadAll(loadAliases As Boolean) As GartaNiaObjectList(Of Model.AddressBook.Country)
      Dim request As New Provider.Request
      ' The server decides from the loadAliases flag whether aliases are included, and the list is
      ' then built through the provider's Country store.
      request.Parameters.Add("loadAliases", loadAliases)

      Dim r = WebServiceProvider.Execute(Enums.Job.LoadAllCountry, request)
      If r.ServerReturnedNull Then
        Return Nothing
      Else
        Dim c As New GartaNiaObjectList(Of Model.AddressBook.Country)
        Return GartaNiaObjectList(Of Model.AddressBook.Country).FromXmlString(
                      Me.Provider.Country, r.ToString())
      End If
    End Function

    Public Overrides Function CheckName(countryId As Integer, name As String) As Boolean
      Dim request As New Provider.Request
      request.Parameters.Add("countryId", countryId)
      request.Parameters.Add("name", name)
      Dim response = WebServiceProvider.Execute(Enums.Job.CheckCountryName, request)
      ' A null reply gives False, the opposite of ContactType.CheckName.
      If response.ServerReturnedNull Then
        Return False
      Else
        Return CType(response.ToString(), Boolean)
      End If
    End Function

  End Class
End Namespace
