' Database-backed search filter item provider; beyond its base it adds a DatabaseProvider property
' casting the inherited Provider back to Database.Provider.
Namespace Model.Providers.Database

    Public Class SearchFilterItem
        Inherits GartaNia.Fundamentals.Model.Providers.SearchFilter.SearchFilterItem

        Public Sub New(ByVal provider As Database.Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property DatabaseProvider As Database.Provider
            Get
                Return DirectCast(Me.Provider, Database.Provider)
            End Get
        End Property

    End Class

End Namespace
