' Web-service form of the value provider that adds only typed access to the provider given at
' construction.
Namespace Model.Providers.WebService.MetaForms
    Public Class Value
        Inherits GartaNia.Fundamentals.Model.Providers.MetaForms.Value

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As Provider
            Get
                Return Provider
            End Get
        End Property
    End Class
End Namespace
