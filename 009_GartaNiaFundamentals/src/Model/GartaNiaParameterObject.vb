' Makes every derived object run InitializeOptionalParameters during base construction, before its
' own field initializers and constructor body run.
Namespace Model
Public MustInherit Class GartaNiaParameterObject
	Inherits GartaNia.Fundamentals.Model.GartaNiaObject

	Public MustOverride Sub InitializeOptionalParameters()

	Public Sub New(ByVal provider As Provider)
		MyBase.New(provider)

		InitializeOptionalParameters()

	End Sub

	Public Overrides Sub Reload()

	End Sub

End Class

End Namespace
