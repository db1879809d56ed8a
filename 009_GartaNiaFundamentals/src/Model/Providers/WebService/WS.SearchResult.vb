' Ties the search result provider to the web service provider and exposes it through a public
' WebServiceProvider property, which casts the inherited Provider to the web service type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Common
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService
    ''' <summary>
    ''' Adds no overrides. It only gives typed access to the web service provider.
    ''' </summary>
    Public Class SearchResult
        Inherits GartaNia.Fundamentals.Model.Providers.Search.SearchResult

        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                ' DirectCast throws InvalidCastException if Provider holds another type, and the
                ' constructor accepts only a WebService.Provider.
                Return DirectCast(Provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            End Get
        End Property

    End Class
End Namespace
