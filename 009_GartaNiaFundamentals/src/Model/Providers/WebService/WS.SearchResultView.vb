' Sends each search result view operation to a web service as a job, in the same pattern as
' RuntimeMFRule. A Provider.Request is filled with named parameters, passed with an Enums.Job
' value to WebServiceProvider.Execute, and the Provider.Response is mapped back.
' ServerReturnedNull replies become Nothing, False or 0 without parsing. Other replies are read as
' an XML list, a single XML element, a Boolean or an Integer. Lists are built with
' Provider.SearchResultView as the typed provider, and single views with the base Provider.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Common


Namespace Model.Providers.Webservice
    ''' <summary>
    ''' VB namespaces are case-insensitive, so Webservice here is the same namespace as WebService
    ''' in the other provider files.
    ''' </summary>
    Public Class SearchResultView
        Inherits GartaNia.Fundamentals.Model.Providers.SearchResultView

        ''' <summary>
        ''' Only a WebService.Provider is accepted, which is the type WebServiceProvider casts to.
        ''' </summary>
        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                ' Unlike in RuntimeMFRule this property is public, so code outside the class can
                ' get the typed provider. DirectCast throws InvalidCastException if Provider is
                ' another type.
                Return DirectCast(Provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            End Get
        End Property

        Public Overrides Function CheckName(searchResultViewId As Integer, name As String) As Boolean
            Dim Request As New Provider.Request
            Request.Parameters.Add("searchResultViewId", searchResultViewId)
            Request.Parameters.Add("name", name)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.SearchResultView_CheckName, Request)
            ' Return Nothing in a Boolean function yields False, so a null reply reads as False.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' CType accepts True or False in any case, or numeric text where 0 means False.
                ' Any other text throws InvalidCastException.
                Return CType(response.ToString, Boolean)
            End If
        End Function

        ''' <summary>
        ''' The reply is not read, so this returns normally whatever the server answers.
        ''' </summary>
        Public Overrides Sub Delete(searchResultViewId As Integer)
            Dim Request As New Provider.Request
            Request.Parameters.Add("searchResultViewId", searchResultViewId)
            WebServiceProvider.Execute(Enums.Job.SearchResultView_Delete, Request)
        End Sub

        ''' <summary>
        ''' searchString is sent as given. Matching is done on the server.
        ''' </summary>
        Public Overrides Function Search(searchString As String) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.SearchResultView)
            Dim Request As New Provider.Request
            Request.Parameters.Add("searchString", searchString)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.SearchResultView_Search, Request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchResultView)
                ' Provider.SearchResultView is cast to ProviderBase(Of SearchResultView) and
                ' passed to FromXmlString. That DirectCast throws InvalidCastException if the
                ' sub-provider holds another type.
                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchResultView).FromXmlString(DirectCast(Provider.SearchResultView, ProviderBase(Of GartaNia.Fundamentals.Model.SearchResultView)), response.ToString)
            End If
        End Function

        ''' <summary>
        ''' The user id is passed explicitly here, not taken from the provider's current user.
        ''' </summary>
        Public Overrides Function LoadSearchResultViewsForUser(userId As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.SearchResultView)
            Dim Request As New Provider.Request
            ' Only userId is sent, and the job value is what tells this apart from LoadAll, which
            ' sends no parameters.
            Request.Parameters.Add("userId", userId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.SearchResultView_LoadSearchResultViewsForUser, Request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchResultView)
                ' Parsed as in Search, so the same null and cast rules apply.
                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchResultView).FromXmlString(DirectCast(Provider.SearchResultView, ProviderBase(Of GartaNia.Fundamentals.Model.SearchResultView)), response.ToString)
            End If
        End Function

        Public Overrides Function LoadById(searchResultViewId As Integer) As Model.SearchResultView
            Dim Request As New Provider.Request
            Request.Parameters.Add("searchResultViewId", searchResultViewId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.SearchResultView_LoadById, Request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' One view is read from response.ToXmlElement with the base Provider instead of
                ' from reply text, unlike the list loads.
                Return GartaNia.Fundamentals.Model.SearchResultView.FromXml(Provider, response.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' The request carries no parameters. A null reply gives Nothing, not an empty list.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.SearchResultView)
            Dim Request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.SearchResultView_LoadAll, Request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchResultView)
                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchResultView).FromXmlString(DirectCast(Provider.SearchResultView, ProviderBase(Of GartaNia.Fundamentals.Model.SearchResultView)), response.ToString)
            End If
        End Function

        Public Overrides Function Save(ByVal searchResultView As GartaNia.Fundamentals.Model.SearchResultView) As Integer
            Dim Request As New Provider.Request
            ' The view is serialized to XML before Execute, so an error in ToXmlString stops the
            ' save before any request goes out.
            Request.Parameters.Add("searchResultView", searchResultView.ToXmlString())
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.SearchResultView_Save, Request)
            ' A null reply gives 0. A non-numeric reply throws InvalidCastException in CType.
            If response.ServerReturnedNull Then
                Return 0
            Else
                ' The reply text is converted with CType, so a reply of 12 returns 12.
                Return CType(response.ToString, Integer)
            End If
        End Function

    End Class
End Namespace
