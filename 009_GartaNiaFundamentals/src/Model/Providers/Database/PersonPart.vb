' Specialises the person part for the database provider, taking that provider at construction and
' reading it back under its concrete type.
Namespace Model.Providers.Database

    Public Class PersonPart
        Inherits Providers.PersonPart

        Public Sub New(provider As GartaNia.Fundamentals.Model.Providers.Database.Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                ' Casts the base Provider property to the database Provider type so
                ' database-specific members can be used.
                Return CType(Provider, Provider)
            End Get
        End Property


End Class

End Namespace
