' Binds the base object-ident provider to the web-service provider and adds only a typed accessor
' for the provider given at construction.
Namespace Model.Providers.WebService.CopyCutPaste
    Public Class CopyCutPasteObjectIdent
        Inherits Model.Providers.CopyCutPaste.ObjectIdent

        Sub New(provider As Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return Provider
            End Get
        End Property
    End Class
End Namespace
