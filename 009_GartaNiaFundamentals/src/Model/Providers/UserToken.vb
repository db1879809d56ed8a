' Defines an abstract provider over ProviderBase whose only required operation returns a user id
' as an Integer.
Namespace Model.Providers
	Public MustInherit Class UserToken
		Inherits ProviderBase(Of UserToken)

		#Region "Methods"
		Public MustOverride Function GetUserId() As Integer
        #End Region

        #Region "Constuctor"
        Protected Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub
#End Region
	End Class
End Namespace
