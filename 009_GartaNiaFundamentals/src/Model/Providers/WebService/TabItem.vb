' Supplies the web-service version of the designer tab item provider. It adds only a private typed
' view of the shared provider.
Namespace Model.Providers.WebService
Public Class TabItem
    Inherits Model.Providers.Designer.TabItem

    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Private ReadOnly Property WebServiceProvider As Provider
        Get
            Return DirectCast(Provider, Provider)
        End Get
    End Property

End Class
End Namespace
