' Binds the external publish node base class to the database provider and gives the class a typed,
' private way to reach that provider's members.
Namespace Model.Providers.Database
    Partial Public Class ExternalPublishNode
        Inherits Providers.ExternalPublish.ExternalPublishNode

        Private ReadOnly Property DatabaseProvider() As Providers.Database.Provider
            Get
                Return CType(Provider, Providers.Database.Provider)
            End Get
        End Property

        Public Sub New(ByVal provider As Providers.Database.Provider)
            MyBase.New(provider)
        End Sub

    End Class
End Namespace
