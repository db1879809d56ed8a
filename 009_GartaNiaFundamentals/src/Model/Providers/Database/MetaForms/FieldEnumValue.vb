' Database-provider subclass of the shared enum field value, built from a given provider.
Namespace Model.Providers.Database.MetaForms

Public Class FieldEnumValue
	Inherits GartaNia.Fundamentals.Model.Providers.MetaForms.FieldEnumValue

#Region "Constructors"

	Public Sub New(provider As GartaNia.Fundamentals.Model.Provider)
		' Hands the provider to the base constructor unchanged.
		MyBase.New(provider)

	End Sub

#End Region

End Class

End Namespace
