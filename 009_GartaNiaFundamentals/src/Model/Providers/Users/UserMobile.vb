' Declares the abstract store for users' mobile device sessions: logging a device in, loading and
' touching a session by Guid and device id, expiring it, and removing old devices. XML reading is
' delegated to the model's shared FromXml with this provider.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Users


Namespace Model.Providers.Users
	Public MustInherit Class UserMobile
		Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Users.UserMobile)

#Region " Constructor "

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region " Properties "

		''' <summary>
		''' Returns NodeType.User, the same value the Users.User provider returns, so NodeType alone
		''' does not tell the two providers apart.
		''' </summary>
		Public Overrides ReadOnly Property NodeType() As NodeType
			Get
				Return NodeType.User
			End Get
		End Property

#End Region

#Region " Methods "

		Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Users.UserMobile
			Return GartaNia.Fundamentals.Model.Users.UserMobile.FromXml(Me.provider, currentElement)
		End Function

		Public MustOverride Function Load(guid As Guid, deviceId As String) As GartaNia.Fundamentals.Model.Users.UserMobile
		''' <summary>
		''' LogIn yields a Guid, and Load and UpdateLastRequest are keyed by a Guid together with a
		''' device id string; the license count comes from the caller.
		''' </summary>
		Public MustOverride Function LogIn(userId As Int32, deviceType As Int32, deviceId As String, userMobileLicenseCount As Int32) As Guid
		Public MustOverride Sub UpdateLastRequest(guid As Guid, deviceId As String)
		Public MustOverride Sub Expire(userMobileId As Int32)
		Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.UserMobile)
		Public MustOverride Function GetCurrentConnectionCount() As Int32
		Public MustOverride Sub SavePlayerId(userId As Int32, playerId As String)
        Public MustOverride Sub DeleteOldMobileDevices()

#End Region

	End Class
End Namespace
