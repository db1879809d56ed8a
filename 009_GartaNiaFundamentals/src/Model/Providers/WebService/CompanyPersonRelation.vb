' Loads company-person relations and a person's primary company relation name through a web
' service instead of locally. Each override builds a Request holding one integer id, runs the
' matching Job through the web-service provider, and then converts the response. A null server
' reply becomes Nothing for list loads and String.Empty for the name lookup. Any other reply is
' parsed from XML into a relation list, or returned as text.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Providers.AddressBook

Namespace Model.Providers.WebService

  Public Class CompanyPersonRelation
    Inherits GartaNia.Fundamentals.Model.Providers.AddressBook.CompanyPersonRelation

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Returns the inherited Provider as the web-service Provider type, which exposes the Execute
    ''' call that the overrides below use.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider As Provider
      Get
        Return Me.Provider
      End Get
    End Property

    Public Overrides Function LoadCompanyPersonRelationsByPersonId(personId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.CompanyPersonRelation)
      Dim __request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
      __request.Parameters.Add("personId", personId)
      Dim __response = WebServiceProvider.Execute(Job.LoadCompanyPersonRelationsByPersonId, __request)
      ' A null reply returns Nothing rather than an empty list, so callers must check for Nothing
      ' before using the result.
      If __response.ServerReturnedNull Then
        Return Nothing
      Else
        ' The response text is parsed as XML, together with the provider's CompanyPersonRelation
        ' member, to build the list.
        Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.CompanyPersonRelation).FromXmlString(Me.Provider.CompanyPersonRelation, __response.ToString)
      End If
    End Function

    Public Overrides Function LoadCompanyPersonRelationsByCompanyId(companyId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.CompanyPersonRelation)
      Dim __request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
      __request.Parameters.Add("companyId", companyId)
      Dim __response = WebServiceProvider.Execute(Job.LoadCompanyPersonRelationsByCompanyId, __request)
      ' Follows the same null rule as the person-based loader: callers get Nothing, not an empty
      ' list.
      If __response.ServerReturnedNull Then
        Return Nothing
      Else
        Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.CompanyPersonRelation).FromXmlString(Me.Provider.CompanyPersonRelation, __response.ToString)
      End If
    End Function

    Public Overrides Function GetPrimaryCompanyRelationName(personId As Integer) As String
      Dim __request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
      __request.Parameters.Add("personId", personId)
      Dim __response = WebServiceProvider.Execute(Job.GetPrimaryCompanyRelationName, __request)
      ' Unlike the list loaders, a null reply here yields String.Empty, so callers never receive
      ' Nothing.
      If __response.ServerReturnedNull Then
        Return String.Empty
      Else
        Return __response.ToString
      End If
    End Function

  End Class

End Namespace
