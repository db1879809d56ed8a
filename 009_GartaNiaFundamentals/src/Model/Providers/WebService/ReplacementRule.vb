' Loads the dtSearch replacement rules through the provider's Execute with an empty
' LoadDtSearchReplacementRules request. It parses the reply text into a list, or returns Nothing
' for a null reply.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService
Public Class ReplacementRule
    Inherits GartaNia.Fundamentals.Model.Providers.ReplacementRule

    Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Private ReadOnly Property WebServiceProvider As Provider
        Get
            ' CType converts the base Provider to the same Provider type.
            Return CType(Provider, Provider)
        End Get
    End Property

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DtSearch.ReplacementRule)
        Dim request As New Provider.Request

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadDtSearchReplacementRules, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Dim list As New GartaNiaObjectList(Of Model.DtSearch.ReplacementRule)
            ' Parsing uses the provider's ReplacementRule member and the whole reply text.
            list = GartaNiaObjectList(Of Model.DtSearch.ReplacementRule).FromXmlString(Provider.ReplacementRule, response.ToString)
            Return list
        End If
    End Function
End Class
End Namespace
