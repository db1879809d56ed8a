' Declares the abstract store for authenticator sessions, keyed by a user id and a session key
' string. Track takes that pair plus the client IP address and user agent and returns an Integer.
' GetLatestSession looks a session up by the same pair, and XML reading is delegated to the model
' type.
Imports GartaNia.Fundamentals.Model.Providers.Web
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Web

	Public MustInherit Class AuthenticatorSession
		Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.AuthenticatorSession)

#Region "Constructor"
		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Methods"

		Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.AuthenticatorSession
			Return GartaNia.Fundamentals.Model.Web.AuthenticatorSession.FromXml(Me.Provider, currentElement)
		End Function

		Public MustOverride Function GetLatestSession(userId As Integer, sessionKey As String) As GartaNia.Fundamentals.Model.Web.AuthenticatorSession
		Public MustOverride Function Track(userId As Integer, sessionKey As String, ipAddress As String, userAgent As String) As Integer
#End Region

	End Class

End Namespace
