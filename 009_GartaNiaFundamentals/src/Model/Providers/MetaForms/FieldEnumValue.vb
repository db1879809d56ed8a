' Concrete provider for field enum values whose only member is a Friend constructor that passes
' the provider to the base.
Imports GartaNia.Fundamentals.Model.MetaForms

Namespace Model.Providers.MetaForms

  Public Class FieldEnumValue
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.MetaForms.FieldEnumValue)

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

  End Class

End Namespace
