' Declares the abstract store for web login attempts. MakeAttempt takes a WebLogin and returns a
' WebLogin. AttemptSucceeded records an account and user id against a login id. ClearHistory works
' from a value string together with a WebLoginAction, and XML reading is delegated to the model.
Imports GartaNia.Fundamentals.Model.Providers.Web
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Web
	Public MustInherit Class WebLogin
		Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebLogin)

#Region "Constructor"

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Methods"
		Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebLogin
			Return GartaNia.Fundamentals.Model.Web.WebLogin.FromXml(Me.Provider, currentElement)
		End Function
		Public MustOverride Function LoadById(webStyleSheetId As Int32) As GartaNia.Fundamentals.Model.Web.WebLogin
		Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebLogin)
		Public MustOverride Function Save(webLogin As GartaNia.Fundamentals.Model.Web.WebLogin) As Int32
		Public MustOverride Function MakeAttempt(webLogin As GartaNia.Fundamentals.Model.Web.WebLogin) As GartaNia.Fundamentals.Model.Web.WebLogin
		Public MustOverride Sub Delete(webLoginId As Int32)
		Public MustOverride Sub AttemptSucceeded(webLoginId As Int32, account As String, userId As Int32)
		Public MustOverride Sub ClearHistory(loginActionValue As String, loginAction As GartaNia.Fundamentals.Model.Web.WebLoginAction)
#End Region

	End Class
End Namespace
