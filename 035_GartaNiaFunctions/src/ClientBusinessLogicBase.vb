' Abstract base that stores, for derived client logic classes, the web service provider given to
' the constructor.
Imports GartaNia.Fundamentals.Model.Providers.WebService

Public MustInherit Class ClientBusinessLogicBase

    Friend WebServiceProvider As Provider

    Friend Sub New(webServiceProvider As Provider)
        Me.WebServiceProvider = webServiceProvider
    End Sub

End Class
