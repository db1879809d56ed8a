' Database-backed provider for display-status items; beyond its base it only passes the database
' Provider to the base constructor and adds a private accessor that casts the inherited Provider
' back to that type.
Option Explicit On
Option Infer Off
Option Strict On


Namespace Model.Providers.Database
	''' -----------------------------------------------------------------------------
	''' Class:	DocumentFlowDisplayStatusItem
	''' 
	''' -----------------------------------------------------------------------------
	Public Class DocumentFlowDisplayStatusItem
		Inherits GartaNia.Fundamentals.Model.Providers.DocumentFlowDisplayStatusItem

#Region " Properties "

		Private ReadOnly Property DatabaseProvider() As Provider
			Get
				Return DirectCast(Me.Provider, Provider)
			End Get
		End Property

#End Region

#Region " New "

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

	End Class
End Namespace
