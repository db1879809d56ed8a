' Keeps a user id on a provider-bound object, while the shared GetUserId reads the current id
' through the provider's UserToken member instead.
Namespace Model
	Public Class UserToken
		Inherits GartaNiaObject
#Region " Private Parameters "

		Private _UserId As Integer

#End Region

#Region " Constructors "

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region " Properties "

		Public Property UserId() As Integer
			Get
				Return _UserId
			End Get
			Set(ByVal value As Integer)
				_UserId = value
			End Set
		End Property

#End Region

#Region " Public Overrides "

		Public Overrides Sub Reload()
			' Do nothing.
		End Sub

#End Region

#Region " Public Functions "

		''' <summary>
		''' Goes through provider.UserToken and not through any instance, so the _UserId of an
		''' existing UserToken plays no part in the result.
		''' </summary>
		Public Shared Function GetUserId(ByVal provider As Provider) As Integer
			Return provider.UserToken.GetUserId()
		End Function

#End Region
	End Class
End Namespace
