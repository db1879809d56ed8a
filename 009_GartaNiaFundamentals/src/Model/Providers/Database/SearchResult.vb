' Adds nothing to the base search-result provider beyond passing the Provider to the base
' constructor and exposing it privately as DatabaseProvider.
Namespace Model.Providers.Database
  Public Class SearchResult : Inherits GartaNia.Fundamentals.Model.Providers.Search.SearchResult
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Private ReadOnly Property DatabaseProvider() As Provider
      Get
        Return Me.Provider
      End Get
    End Property

  End Class
End Namespace
