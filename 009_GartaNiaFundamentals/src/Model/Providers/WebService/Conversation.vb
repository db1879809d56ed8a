' Binds the shared conversation model to the web-service provider and exposes that provider in its
' concrete type through WebServiceProvider.
Namespace Model.Providers.WebService
    Public Class Conversation
        Inherits Model.Providers.Conversation

        Public ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                Return CType(Provider, WebService.Provider)
            End Get
        End Property

        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(provider)
        End Sub

    End Class
End Namespace
