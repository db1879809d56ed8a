' Supplies the web-service version of the designer XAML control provider. It adds nothing but a
' private typed view of the shared provider.
Imports GartaNia.Fundamentals.Model.Providers.Designer
Namespace Model.Providers.WebService
Public Class XamlControl
    Inherits Model.Providers.Designer.XamlControl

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
