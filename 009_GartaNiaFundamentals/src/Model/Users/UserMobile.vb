' Represents one mobile device session of a user: it has a UserMobileId in the store and is looked
' up by a GUID plus device id pair. Each shared method checks its arguments and then delegates to
' provider.UserMobile, which handles login, lookup, expiry, last-request stamps, player ids and
' cleanup. LogIn returns the GUID that Load, UpdateLastRequest and Expire later take back together
' with the device id. ToXml and FromXml carry every field, and playerId is written only when set.
Option Strict On
Option Explicit On 
Imports System
Imports System.Xml

Namespace Model.Users

	Public Class UserMobile
		Inherits GartaNiaObject

#Region " Private Parameters "

		Private _UserMobileId As Integer
		Private _UserId As Integer
		''' <summary>
		''' The session key that LogIn returns; Load and UpdateLastRequest reject Guid.Empty.
		''' </summary>
		Private _GUID As Guid
		Private _FirstRequest As DateTime
		Private _LastRequest As DateTime
		Private _Expires As DateTime
		Public Const _DeviceIdMaxLength As Integer = 200
		Private _DeviceId As String
		Private _DeviceType As Integer
		Private _UserName As String
		Public Const PlayerIdMaxLength As Integer = 200
		Private _PlayerId As String

#End Region

#Region " Constructors "

		Friend Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region " Properties "

		Public Property UserMobileId() As Integer
			Get
				Return _UserMobileId
			End Get
			Set(ByVal value As Integer)
				_UserMobileId = value
			End Set
		End Property

		Public Property UserId() As Integer
			Get
				Return _UserId
			End Get
			Set(ByVal value As Integer)
				_UserId = value
			End Set
		End Property

		Public Property GUID() As Guid
			Get
				Return _GUID
			End Get
			Set(ByVal value As Guid)
				_GUID = value
			End Set
		End Property

		Public Property FirstRequest() As DateTime
			Get
				Return _FirstRequest
			End Get
			Set(ByVal value As DateTime)
				_FirstRequest = value
			End Set
		End Property

		Public Property LastRequest() As DateTime
			Get
				Return _LastRequest
			End Get
			Set(ByVal value As DateTime)
				_LastRequest = value
			End Set
		End Property

		Public Property Expires() As DateTime
			Get
				Return _Expires
			End Get
			Set(ByVal value As DateTime)
				_Expires = value
			End Set
		End Property

		Public Property DeviceId() As String
			Get
				Return _DeviceId
			End Get
			Set(ByVal value As String)
				_DeviceId = value
			End Set
		End Property
		Public Property DeviceType() As Integer
			Get
				Return _DeviceType
			End Get
			Set(ByVal value As Integer)
				_DeviceType = value
			End Set
		End Property
		Public Property UserName() As String
			Get
				Return _UserName
			End Get
			Set(ByVal value As String)
				_UserName = value
			End Set
		End Property
		Public Property PlayerId() As String
			Get
				Return _PlayerId
			End Get
			Set(ByVal value As String)
				_PlayerId = value
			End Set
		End Property

#End Region

#Region " Public Functions "

		Public Shared Function GetCurrentConnectionCount(ByVal provider As Provider) As Integer
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			Return provider.UserMobile.GetCurrentConnectionCount()
		End Function

		Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of UserMobile)
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			Return provider.UserMobile.LoadAll()
		End Function

		''' <summary>
		''' Goes through provider.UserMobile.Expire with the id, the same call the instance Expire
		''' makes.
		''' </summary>
		Public Shared Sub Delete(ByVal provider As Provider, ByVal UserMobileId As Integer)
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			provider.UserMobile.Expire(UserMobileId)
		End Sub

		Public Sub Expire()
			Me.Provider.UserMobile.Expire(UserMobileId)
		End Sub

		''' <summary>
		''' Load throws on a null provider, Guid.Empty or an empty deviceId. When the pair matches
		''' no record, nothing happens.
		''' </summary>
		Public Shared Sub Expire(ByVal provider As Provider, ByVal guid As Guid, ByVal deviceId As String)
			Dim mobile As UserMobile = UserMobile.Load(provider, guid, deviceId)
			If Not mobile Is Nothing Then
				mobile.Expire()
			End If
		End Sub

		''' <summary>
		''' Checks only provider and guid, and passes deviceId on as given, even when empty, whereas
		''' the instance overload rejects an empty DeviceId.
		''' </summary>
		Public Shared Sub UpdateLastRequest(ByVal provider As Provider, ByVal guid As guid, ByVal deviceId As String)
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			If guid = guid.Empty Then
				Throw New ArgumentOutOfRangeException("guid")
			End If

			provider.UserMobile.UpdateLastRequest(guid, deviceId)
		End Sub

		''' <summary>
		''' Both checks throw before the store is called, so the instance must carry a non-empty
		''' GUID and DeviceId.
		''' </summary>
		Public Sub UpdateLastRequest()
			If MyClass.GUID = Guid.Empty Then
				Throw New ArgumentOutOfRangeException("guid")
			End If
			If String.IsNullOrEmpty(MyClass.DeviceId) Then
				Throw New ArgumentOutOfRangeException("DeviceId")
			End If
			Me.Provider.UserMobile.UpdateLastRequest(DirectCast(MyClass.GUID, System.Guid), MyClass.DeviceId)
		End Sub

		Public Shared Function Load(ByVal provider As Provider, ByVal guid As guid, ByVal deviceId As String) As UserMobile
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			If guid = guid.Empty Then
				Throw New ArgumentOutOfRangeException("guid")
			End If
			If String.IsNullOrEmpty(deviceId) Then
				Throw New ArgumentOutOfRangeException("deviceId")
			End If

			Return provider.UserMobile.Load(guid, deviceId)

		End Function

		Public Shared Sub SavePlayerId(ByVal provider As Provider, ByVal userMobileId As Integer, ByVal playerId As String)
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			provider.UserMobile.SavePlayerId(userMobileId, playerId)
		End Sub
		''' <summary>
		''' Saves under this instance's UserMobileId through the shared overload; the PlayerId
		''' property itself is left unchanged.
		''' </summary>
		Public Sub SavePlayerId(ByVal playerId As String)
			SavePlayerId(Provider, Me.UserMobileId, playerId)
		End Sub
		Public Shared Sub DeleteOldMobileDevices(ByVal provider As Provider)
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			provider.UserMobile.DeleteOldMobileDevices()
		End Sub

#End Region

#Region " Serialization "

		''' <summary>
		''' Expires is written under the attribute name expire, the name FromXml reads back.
		''' playerId is left out when it is empty.
		''' </summary>
		Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
			Dim element As XmlElement = MyBase.ToXml(parentElement)
			SetAttribute(element, "userMobileId", Me.UserMobileId)
			SetAttribute(element, "userId", Me.UserId)
			SetAttribute(element, "guid", Me.GUID.ToString())
			SetAttribute(element, "firstRequest", Me.FirstRequest)
			SetAttribute(element, "lastRequest", Me.LastRequest)
			SetAttribute(element, "expire", Me.Expires)

			SetAttribute(element, "deviceId", Me.DeviceId)
			SetAttribute(element, "deviceType", Me.DeviceType)
			SetAttribute(element, "userName", Me.UserName)
			If Not String.IsNullOrEmpty(Me.PlayerId) Then
				SetAttribute(element, "playerId", Me.PlayerId)
			End If

			Return element
		End Function

		''' <summary>
		''' The tag must equal the class name, or ArgumentException is thrown. The guid text goes
		''' through New Guid, which throws FormatException when the text is not a GUID. PlayerId
		''' stays Nothing when its attribute is absent.
		''' </summary>
		Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As UserMobile
			If currentElement.Name <> GetType(UserMobile).Name Then
				Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(UserMobile).Name, currentElement.Name))
			End If
			Dim mobile As New UserMobile(provider)
			mobile.UserMobileId = SerializableObject.GetInteger(currentElement, "userMobileId")
			mobile.UserId = SerializableObject.GetInteger(currentElement, "userId")
			mobile.GUID = New Guid(SerializableObject.GetString(currentElement, "guid"))
			mobile.FirstRequest = SerializableObject.GetDate(currentElement, "firstRequest")
			mobile.LastRequest = SerializableObject.GetDate(currentElement, "lastRequest")
			mobile.Expires = SerializableObject.GetDate(currentElement, "expire")
			mobile.DeviceId = SerializableObject.GetString(currentElement, "deviceId")
			mobile.DeviceType = SerializableObject.GetInteger(currentElement, "deviceType")

			mobile.UserName = SerializableObject.GetString(currentElement, "userName")

			If currentElement.Attributes("playerId") IsNot Nothing Then
				mobile.PlayerId = SerializableObject.GetString(currentElement, "playerId")
			End If

			Return mobile
		End Function

#End Region

#Region " Public Static Functions "

		''' <summary>
		''' Rejects a null provider, a userId of 0 or below, an empty deviceId and a negative
		''' deviceType, so a deviceType of 0 passes. userMobileLicenseCount goes to the provider
		''' without a check, and the returned Guid is the key for later calls.
		''' </summary>
		Public Shared Function LogIn(ByVal provider As Provider, ByVal userId As Integer, ByVal deviceType As Integer, ByVal deviceId As String, ByVal userMobileLicenseCount As Integer) As Guid

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			If userId <= 0 Then
				Throw New ArgumentOutOfRangeException("userId")
			End If
			If String.IsNullOrEmpty(deviceId) Then
				Throw New ArgumentOutOfRangeException("deviceId", "deviceId must not be empty")
			End If
			If deviceType < 0 Then
				Throw New ArgumentOutOfRangeException("deviceType", "deviceType must be a positive value")
			End If
			Return provider.UserMobile.LogIn(userId, deviceType, deviceId, userMobileLicenseCount)
		End Function

#End Region

	End Class

End Namespace
