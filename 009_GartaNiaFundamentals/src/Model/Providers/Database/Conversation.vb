' A database-backed conversation provider that passes its provider to the base class and exposes
' it through a private property typed as the database provider.
Imports GartaNia.Fundamentals.Exceptions

Namespace Model.Providers.Database
	Public Class Conversation
		Inherits Model.Providers.Conversation

#Region "Constructors"

		Public Sub New(ByVal provider As Model.Providers.Database.Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Properties"

		Private ReadOnly Property DatabaseProvider() As Model.Providers.Database.Provider
			Get
				Return Provider
			End Get
		End Property


#End Region

	End Class

End Namespace
