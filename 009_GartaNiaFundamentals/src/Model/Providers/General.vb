' Abstract provider for operations not tied to one record type. These cover admin mode shutdown
' and reset, server version and active-user checks, login and logout, and signing service status.
' Its FromXml returns Nothing instead of parsing, so no General object can be built from XML
' through it.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Network
Imports System.Xml

Namespace Model.Providers

	Public MustInherit Class General
		Inherits ProviderBase(Of Fundamentals.Model.General)

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Fundamentals.Model.General
			Return Nothing
		End Function

#End Region

#Region "Public Methods - Admin mode"

		Public MustOverride Sub ShutdownAdminMode()
		Public MustOverride Sub ResetAdminMode()

#End Region

#Region "Public Methods - Check"

		Public MustOverride Function Check_ServerFileVersion() As String
		Public MustOverride Function Check_ServerVersion() As String
		''' <summary>
		''' The count of other active users comes back as a String, not a number, so callers must
		''' convert it before doing arithmetic.
		''' </summary>
		Public MustOverride Function GetCountOtherActiveUsers() As String

#End Region

#Region "Security"

		Public MustOverride Sub Security_Logout(logLogOut As Boolean)
		Public MustOverride Sub Security_Login()

#End Region

#Region "Signing"

		Public MustOverride Function Check_SigningApiStutus() As Boolean
		Public MustOverride Function Check_SigningPortalStutus() As Model.Signing.PortalStatus

#End Region

	End Class

End Namespace
