' Saves, loads, deletes and checks saved search criteria through the web service. Each method puts
' its arguments into a request, runs one search-criteria job and converts the reply. Lists are
' rebuilt with the search criteria provider and single criteria with FromXml, and a null reply
' becomes Nothing. For the Boolean methods that Nothing means False, and Save returns 0 on a null
' reply. LoadAll and LoadAllSharedForUser send an empty request, so the server alone decides which
' criteria fit the caller.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Common
Imports GartaNia.Fundamentals.Model


Namespace Model.Providers.WebService
    Public Class SearchCriteria
        Inherits GartaNia.Fundamentals.Model.Providers.Search.SearchCriteria

        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Private here, unlike the other web service providers, so callers outside this class
        ''' cannot reach Execute through it.
        ''' </summary>
        Private ReadOnly Property WebServiceProvider() As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return DirectCast(Provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            End Get
        End Property

        ''' <summary>
        ''' Sends the criteria id and type with the name, so the server can judge the name within
        ''' one type and leave the criteria's own record out of the check.
        ''' </summary>
        Public Overrides Function CheckName(ByVal searchCriteriaId As Integer, ByVal name As String, ByVal searchCriteriaType As Integer) As Boolean
            Dim Request As New Provider.Request
            Request.Parameters.Add("searchCriteriaId", searchCriteriaId)
            Request.Parameters.Add("name", name)
            Request.Parameters.Add("searchCriteriaType", searchCriteriaType)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Search_Criteria_CheckName, Request)
            If response.ServerReturnedNull Then
                ' Nothing as a Boolean return value is False, so a null reply reads as a failed
                ' name check.
                Return Nothing
            Else
                ' The reply must be Boolean text; any other text makes the conversion throw.
                Return CType(response.ToString, Boolean)
            End If
        End Function

        ''' <summary>
        ''' No reply is read, so a failed delete is only noticed if Execute throws.
        ''' </summary>
        Public Overrides Sub Delete(ByVal searchCriteriaId As Integer)
            Dim Request As New Provider.Request
            Request.Parameters.Add("searchCriteriaId", searchCriteriaId)
            WebServiceProvider.Execute(Enums.Job.Search_Criteria_Delete, Request)
        End Sub

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchCriteria)
            Dim Request As New Provider.Request
            ' The request has no parameters; the server picks which criteria LoadAll returns.
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Search_Criteria_LoadAll, Request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchCriteria)
                ' Each criterion is bound to the search criteria provider while it is parsed.
                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchCriteria).FromXmlString(DirectCast(Provider.SearchCriteria, ProviderBase(Of GartaNia.Fundamentals.Model.SearchCriteria)), response.ToString)
            End If
        End Function
        ''' <summary>
        ''' The type goes as a plain integer, so it must match the server's numbering.
        ''' </summary>
        Public Overrides Function LoadMySearchCriteria(ByVal searchCriteriaType As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchCriteria)
            Dim Request As New Provider.Request
            Request.Parameters.Add("searchCriteriaType", searchCriteriaType)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Search_Criteria_LoadMySearchCriteria, Request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchCriteria)
                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchCriteria).FromXmlString(DirectCast(Provider.SearchCriteria, ProviderBase(Of GartaNia.Fundamentals.Model.SearchCriteria)), response.ToString)
            End If
        End Function

        ''' <summary>
        ''' No user id is sent; the job works on the user the server links with this connection.
        ''' </summary>
        Public Overrides Function LoadAllSharedForUser() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchCriteria)
            Dim Request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Search_Criteria_LoadAllSharedForCurrentUser, Request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchCriteria)
                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchCriteria).FromXmlString(DirectCast(Provider.SearchCriteria, ProviderBase(Of GartaNia.Fundamentals.Model.SearchCriteria)), response.ToString)
            End If
        End Function

        ''' <summary>
        ''' The criteria travel as XML, and the reply is read as the saved id.
        ''' </summary>
        Public Overrides Function Save(ByVal searchCriteria As GartaNia.Fundamentals.Model.SearchCriteria) As Integer
            Dim Request As New Provider.Request
            Request.Parameters.Add("searchCriteria", searchCriteria.ToXmlString())
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Search_Criteria_Save, Request)
            If response.ServerReturnedNull Then
                ' Returns 0 on a null reply, so callers can treat 0 as "not saved".
                Return 0
            Else
                ' Numeric reply text such as "7" becomes 7; other text throws.
                Return CType(response.ToString, Integer)
            End If
        End Function

        Public Overrides Function LoadById(ByVal searchCriteriaId As Integer) As GartaNia.Fundamentals.Model.SearchCriteria
            Dim Request As New Provider.Request
            Request.Parameters.Add("searchCriteriaId", searchCriteriaId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Search_Criteria_LoadById, Request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' Rebuilds one criterion from the reply's XML element and binds it to the current
                ' provider.
                Return GartaNia.Fundamentals.Model.SearchCriteria.FromXml(Provider, response.ToXmlElement)
            End If
        End Function

        Public Overrides Function LoadCompanyDefaultSearchCriteria(searchCriteriatype As Enums.SearchCriteriaType) As Model.SearchCriteria
            Dim request = New Provider.Request
            ' The enum is sent as its integer value, so it matches the integer form that
            ' LoadByType takes.
            request.Parameters.Add("searchCriteriaType", CInt(searchCriteriatype))

            Dim response = WebServiceProvider.Execute(Enums.Job.Search_Crietria_LoadCompanyDefaultSearchCriteria, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.SearchCriteria.FromXml(Provider, response.ToXmlElement)
            End If
        End Function

        Public Overrides Function LoadByType(searchCriteriaType As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.SearchCriteria)
            Dim request = New Provider.Request
            request.Parameters.Add("searchCriteriaType", searchCriteriaType)

            Dim response = WebServiceProvider.Execute(Enums.Job.Search_Criteria_LoadByType, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnList As New GartaNiaObjectList(Of Model.SearchCriteria)
                ' Parsed with the same provider as the other list loads, so items from each load
                ' behave the same way.
                Return GartaNiaObjectList(Of Model.SearchCriteria).FromXmlString(DirectCast(Provider.SearchCriteria, ProviderBase(Of Model.SearchCriteria)), response.ToString)
            End If
        End Function

        Public Overrides Function InUse(searchCriteriaId As Integer) As Boolean
            Dim request = New Provider.Request()
            request.Parameters.Add("searchCriteriaId", searchCriteriaId)

            Dim response = WebServiceProvider.Execute(Enums.Job.Search_Criteria_InUse, request)

            If response.ServerReturnedNull Then
                ' A null reply becomes Nothing, which reads as False, so an unknown criterion is
                ' reported as not in use.
                Return Nothing
            Else
                Return CType(response.ToString, Boolean)
            End If
        End Function
    End Class
End Namespace
