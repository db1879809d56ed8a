' Loads search log items from the web service. LoadLog sends the search query as XML, runs the
' log-search job and rebuilds the returned list with the search log item provider. A null reply
' gives Nothing.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Common
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.WebService

    Public Class SearchLogItem
        Inherits GartaNia.Fundamentals.Model.Providers.SearchLogItem
        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the base provider back to the web service type that the constructor takes, so
        ''' Execute can be called.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider() As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return DirectCast(Provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            End Get
        End Property

        Public Overrides Function LoadLog(ByVal searchQuery As GartaNia.Fundamentals.Model.Log.SearchQuery) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchLogItem)
            Dim Request As New Provider.Request()
            ' The whole query object is sent as XML, so any filtering it holds is applied by the
            ' server.
            Request.Parameters.Add("searchQuery", searchQuery.ToXmlString())
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Log_Search_LoadLog, Request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchLogItem)
                ' Items are bound to the search log item provider while they are parsed.
                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchLogItem).FromXmlString(DirectCast(Provider.SearchLogItem, ProviderBase(Of GartaNia.Fundamentals.Model.SearchLogItem)), response.ToString())
            End If
        End Function
    End Class

End Namespace
