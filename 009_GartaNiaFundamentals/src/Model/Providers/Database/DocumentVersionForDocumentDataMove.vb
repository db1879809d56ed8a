' Database-side DocumentExtensionForDocumentDataMove counterpart that only hands its provider to
' the base class and adds no members.
Namespace Model.Providers.Database
	Public Class DocumentVersionForDocumentDataMove
		Inherits GartaNia.Fundamentals.Model.Providers.DocumentVersionForDocumentDataMove

		Public Sub New(provider As GartaNia.Fundamentals.Model.Provider)
			MyBase.New(provider)
		End Sub
		
	End Class
End Namespace
