' Records and checks which database update scripts have been applied by passing a script
' description to the provider's DBUpdateTrack store. Create, Insert and Exist each throw
' ArgumentNullException for a null provider before doing anything else. Insert records a
' description and Exist reports whether one is already recorded, so a caller can pair them to skip
' a script that is already listed.
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model
	Public Class DBUpdateTrack
		Inherits GartaNiaObject
#Region "Properties"

		Private _ScriptDescription As String

#End Region

#Region "Methods"

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		Public Shared Function Create(ByVal provider As Provider) As DBUpdateTrack

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return New DBUpdateTrack(provider)

		End Function
#End Region

#Region "Methods"

		Public Property ScriptDescription() As String
			Get
				Return _ScriptDescription
			End Get
			Set(ByVal value As String)
				_ScriptDescription = value
			End Set
		End Property

		Public Shared Sub Insert(ByVal provider As Provider, ByVal scriptDescription As String)

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			provider.DBUpdateTrack.Insert(scriptDescription)

		End Sub

		Public Shared Function Exist(ByVal provider As Provider, ByVal scriptDescription As String) As Boolean

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.DBUpdateTrack.Exist(scriptDescription)

		End Function

#End Region

	End Class
End Namespace
