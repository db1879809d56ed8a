' Declares the web-service FieldEnumValue provider, which only passes its provider to the base.
Namespace Model.Providers.WebService.MetaForms

    Public Class FieldEnumValue
        Inherits Fundamentals.Model.Providers.MetaForms.FieldEnumValue

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

    End Class

End Namespace
