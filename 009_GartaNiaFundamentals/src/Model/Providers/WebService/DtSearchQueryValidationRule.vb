' Supplies the dtSearch query validation rules, preferring a cached offline copy over a provider
' request. When no cache is present, it sends an empty LoadDtSearchQueryValidationRuleAll request
' through Execute. It then parses the reply text into a list, or returns Nothing for a null reply.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers
Imports CommonClasses
Namespace Model.Providers.WebService
Public Class DtSearchQueryValidationRule
    Inherits GartaNia.Fundamentals.Model.Providers.DtSearchQueryValidationRule


    Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Private ReadOnly Property WebServiceProvider As Provider
        Get
            Return Provider
        End Get
    End Property

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DtSearch.DtSearchQueryValidationRule)
        ' When CacheExists is true, the shared offline provider answers and Execute is not called.
        If CacheExists Then
            Return SharedOfflineProvider.DtSearchQueryValidationRule.LoadAll
        End If

        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadDtSearchQueryValidationRuleAll, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Dim list As New GartaNiaObjectList(Of Model.DtSearch.DtSearchQueryValidationRule)
            ' Parsing uses the provider's DtSearchQueryValidationRule member and the whole reply
            ' text.
            list = GartaNiaObjectList(Of Model.DtSearch.DtSearchQueryValidationRule).FromXmlString(Provider.DtSearchQueryValidationRule, response.ToString)
            Return list
        End If

    End Function
End Class
End Namespace
