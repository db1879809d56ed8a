' Holds a user's identity, name, organisation and login fields, bound to a Provider that reaches
' the data store. The phone, address and email lists and the manager are loaded through that
' provider on first read and then kept on the instance, and the Primary properties scan those
' lists. Shared Create and LoadById build blank or synthetic users in memory or pass the id to the
' provider. There are two XML forms: a short element with a caller-chosen name carrying five
' fields, and a full element named after the class, each read back by its matching FromXml.
Option Strict On
Option Explicit On 
Imports System
Imports System.Xml

Namespace Model.Users

	Public Class UserInformation
		Inherits GartaNiaObject

#Region " Private Parameters "

		Private _UserId As Integer
		''' <summary>
		''' Starts as an empty string, so a user built with only a provider has a non-null
		''' DisplayName.
		''' </summary>
		Private _DisplayName As String = ""
		Private _Account As String
		Private _Domain As String
		''' <summary>
		''' These three lists stay Nothing until their property is first read, which loads them.
		''' </summary>
		Private _Phones As GartaNiaObjectList(Of Model.Users.Phone)
		Private _Addresses As GartaNiaObjectList(Of Model.Users.Address)
		Private _EmailAddresses As GartaNiaObjectList(Of Model.Users.EmailAddress)

		Private _Initials As String
		Private _FirstName As String
		Private _LastName As String
		Private _Description As String

		Private _Title As String
		Private _Department As String
		Private _Company As String
		Private _ManagerId As Integer
		''' <summary>
		''' Cache for the Manager property, filled from _ManagerId on demand; changing ManagerId
		''' does not clear it.
		''' </summary>
		Private _Manager As UserInformation
		Private _Office As String

		Private _UserType As Enums.UserType = Enums.UserType.GartaNia
		Private _HasPassword As Boolean

		Private _NemIdPid As String

		Private _Cpr As String

		Private _DefaultPageId As Integer
		Private _Language As Integer
		Private _IsDefinedBySetting As Boolean

#End Region

#Region " Constructors "

		Friend Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Builds an in-memory user from an id and a name without touching the store.
		''' </summary>
		Friend Sub New(ByVal provider As Provider, ByVal userId As Integer, ByVal displayName As String)
			MyClass.New(provider)
			_UserId = userId
			_DisplayName = displayName
		End Sub
		''' <summary>
		''' Looks the id up through provider.UserInformation and copies only DisplayName and
		''' Account; every other field keeps its default. When nothing is found DisplayName is set
		''' to the empty string.
		''' </summary>
		Friend Sub New(ByVal provider As Provider, ByVal userId As Integer)
			MyClass.New(provider)
			_UserId = userId
			Dim tempUserInfo As UserInformation = provider.UserInformation.LoadById(_UserId)
			If Not tempUserInfo Is Nothing Then
				_DisplayName = tempUserInfo.DisplayName
				_Account = tempUserInfo.Account
				Return
			End If
			_DisplayName = ""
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

		Public Property DisplayName() As String
			Get
				Return _DisplayName
			End Get
			Set(ByVal value As String)
				_DisplayName = value
			End Set
		End Property

		Public Property Account() As String
			Get
				Return _Account
			End Get
			Set(ByVal value As String)
				_Account = value
			End Set
		End Property

		Public Property Domain() As String
			Get
				Return _Domain
			End Get
			Set(ByVal value As String)
				_Domain = value
			End Set
		End Property
		''' <summary>
		''' The first read asks the provider for the phones whose parent is this user in the Users
		''' table and keeps the result, so later reads skip the store and a later UserId change is
		''' not reflected. A Nothing result becomes an empty list, so the getter never returns
		''' Nothing; setting Nothing makes the next read load again.
		''' </summary>
		Public Property Phones() As GartaNiaObjectList(Of Model.Users.Phone)
			Get
				If _Phones Is Nothing Then
					_Phones = Provider.Phone.LoadByParent(Enums.TableId.Users, UserId)
				End If

				If _Phones Is Nothing Then
					_Phones = New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Users.Phone)
				End If

				Return _Phones
			End Get
			Set(ByVal value As GartaNiaObjectList(Of Model.Users.Phone))
				_Phones = value
			End Set
		End Property
		''' <summary>
		''' Same load-on-first-read pattern as Phones, using the provider's Address loader.
		''' </summary>
		Public Property Addresses() As GartaNiaObjectList(Of Model.Users.Address)
			Get
				If _Addresses Is Nothing Then
					_Addresses = Provider.Address.LoadByParent(Enums.TableId.Users, UserId)
				End If

				If _Addresses Is Nothing Then
					_Addresses = New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Users.Address)
				End If

				Return _Addresses
			End Get
			Set(ByVal value As GartaNiaObjectList(Of Model.Users.Address))
				_Addresses = value
			End Set
		End Property
		Public Property EmailAddresses() As GartaNiaObjectList(Of Model.Users.EmailAddress)
			Get
				If _EmailAddresses Is Nothing Then
					' The email loader takes a third argument, passed as False here, that the
					' phone and address loaders do not take.
					_EmailAddresses = Provider.EmailAddress.LoadByParent(Enums.TableId.Users, UserId, False)
				End If

				If _EmailAddresses Is Nothing Then
					_EmailAddresses = New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Users.EmailAddress)
				End If

				Return _EmailAddresses
			End Get
			Set(ByVal value As GartaNiaObjectList(Of Model.Users.EmailAddress))
				_EmailAddresses = value
			End Set
		End Property
		''' <summary>
		''' Returns the first address flagged Primary, in list order; when none is flagged, the
		''' getter ends without assigning and yields Nothing. Reading it triggers the Addresses
		''' load.
		''' </summary>
		Public ReadOnly Property PrimaryAddress() As Model.Users.Address
			Get
				For Each item As GartaNia.Fundamentals.Model.Users.Address In Addresses
					If item.Primary = True Then
						PrimaryAddress = item
						Return PrimaryAddress
					End If
				Next
			End Get
		End Property
		''' <summary>
		''' Same first-match scan as PrimaryAddress, over Phones.
		''' </summary>
		Public ReadOnly Property PrimaryPhoneNumber() As Model.Users.Phone
			Get
				For Each item As GartaNia.Fundamentals.Model.Users.Phone In Phones
					If item.Primary = True Then
						PrimaryPhoneNumber = item
						Return PrimaryPhoneNumber
					End If
				Next
			End Get
		End Property
		''' <summary>
		''' Same first-match scan as PrimaryAddress, over EmailAddresses.
		''' </summary>
		Public ReadOnly Property PrimaryEmailAddress() As Model.Users.EmailAddress
			Get
				For Each item As GartaNia.Fundamentals.Model.Users.EmailAddress In EmailAddresses
					If item.Primary = True Then
						PrimaryEmailAddress = item
						Return PrimaryEmailAddress
					End If
				Next
			End Get
		End Property

		Public Property Initials() As String
			Get
				Return _Initials
			End Get
			Set(ByVal value As String)
				_Initials = value
			End Set
		End Property
		Public Property FirstName() As String
			Get
				Return _FirstName
			End Get
			Set(ByVal value As String)
				_FirstName = value
			End Set
		End Property
		Public Property LastName() As String
			Get
				Return _LastName
			End Get
			Set(ByVal value As String)
				_LastName = value
			End Set
		End Property
		Public Property Description() As String
			Get
				Return _Description
			End Get
			Set(ByVal value As String)
				_Description = value
			End Set
		End Property

		Public Property Title() As String
			Get
				Return _Title
			End Get
			Set(ByVal value As String)
				_Title = value
			End Set
		End Property
		Public Property Department() As String
			Get
				Return _Department
			End Get
			Set(ByVal value As String)
				_Department = value
			End Set
		End Property
		Public Property Company() As String
			Get
				Return _Company
			End Get
			Set(ByVal value As String)
				_Company = value
			End Set
		End Property
		Public Property ManagerId() As Integer
			Get
				Return _ManagerId
			End Get
			Set(ByVal value As Integer)
				_ManagerId = value
			End Set
		End Property
		''' <summary>
		''' Loads only while nothing is cached and ManagerId is positive, so a ManagerId of 0 or
		''' below yields Nothing with no store call. A lookup that returns Nothing is tried again on
		''' every read.
		''' </summary>
		Public Property Manager() As UserInformation
			Get
				If _Manager Is Nothing AndAlso Me.ManagerId > 0 Then
					_Manager = Me.Provider.UserInformation.LoadById(Me.ManagerId)
				End If
				Return _Manager
			End Get
			Set(ByVal value As UserInformation)
				_Manager = value
			End Set
		End Property
		Public Property Office() As String
			Get
				Return _Office
			End Get
			Set(ByVal value As String)
				_Office = value
			End Set
		End Property

		Public Property UserType() As Enums.UserType
			Get
				Return _UserType
			End Get
			Set(ByVal value As Enums.UserType)
				_UserType = value
			End Set
		End Property

		Public Property HasPassword() As Boolean
			Get
				Return _HasPassword
			End Get
			Set(ByVal value As Boolean)
				_HasPassword = value
			End Set
		End Property

		Public Property NemIdPid() As String
			Get
				Return _NemIdPid
			End Get
			Set(ByVal value As String)
				_NemIdPid = value
			End Set
		End Property

		Public Property Cpr() As String
			Get
				Return _Cpr
			End Get
			Set(ByVal value As String)
				_Cpr = value
			End Set
		End Property

		Public Property DefaultPageId() As Integer
			Get
				Return _DefaultPageId
			End Get
			Set(value As Integer)
				_DefaultPageId = value
			End Set
		End Property
		Public Property Language() As Integer
			Get
				Return _Language
			End Get
			Set(ByVal value As Integer)
				_Language = value
			End Set
		End Property
		Public Property IsDefinedBySetting() As Boolean
			Get
				Return _IsDefinedBySetting
			End Get
			Set(ByVal value As Boolean)
				_IsDefinedBySetting = value
			End Set
		End Property

		Public Shared Function CreateGartaniatUserInfo(provider As Provider) As UserInformation
			Dim newUser As New UserInformation(provider)
			newUser.UserId = -2
			newUser.Account = String.Empty
			newUser.Domain = String.Empty
			newUser.DisplayName = Label.GetLabel("@general_gartania")
			Return newUser
		End Function

#End Region

#Region " Public Overrides "

		''' <summary>
		''' Does nothing, so the loaded lists and manager are not reset.
		''' </summary>
		Public Overrides Sub Reload()
		End Sub

#End Region

#Region " Serialization "
		''' <summary>
		''' Scans only the direct children of parentElement and builds a user from the first element
		''' whose name equals name, reading userId, displayName, account, domain and office; other
		''' fields keep their defaults. Returns Nothing when there are no children or no match.
		''' Reads what ToXml(parentElement, name) writes.
		''' </summary>
		Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As XmlElement, ByVal name As String) As UserInformation
			If parentElement.HasChildNodes Then
				For Each child As XmlNode In parentElement.ChildNodes
					If child.Name = name Then
						Dim currentElement As XmlElement = TryCast(child, XmlElement)
						If currentElement IsNot Nothing Then
							Dim userInfo As New UserInformation(provider)
							userInfo._UserId = SerializableObject.GetInteger(currentElement, "userId")
							userInfo._DisplayName = SerializableObject.GetString(currentElement, "displayName")
							userInfo._Account = SerializableObject.GetString(currentElement, "account")
							userInfo._Domain = SerializableObject.GetString(currentElement, "domain")
							userInfo._Office = SerializableObject.GetString(currentElement, "office")
							Return userInfo
						End If
					End If
				Next
			End If
			Return Nothing
		End Function
		''' <summary>
		''' Writes the same five attributes onto a new element created in parentElement's owner
		''' document and appended as its last child. Unlike the override below, it does not start
		''' from the base class element.
		''' </summary>
		Public Overloads Sub ToXml(ByVal parentElement As XmlElement, ByVal name As String)
			Dim userInfo As XmlElement = parentElement.OwnerDocument.CreateElement(name)
			SetAttribute(userInfo, "userId", _UserId)
			SetAttribute(userInfo, "displayName", _DisplayName)
			SetAttribute(userInfo, "account", _Account)
			SetAttribute(userInfo, "domain", _Domain)
			SetAttribute(userInfo, "office", Me.Office)
			parentElement.AppendChild(userInfo)
		End Sub
		''' <summary>
		''' Starts from the element MyBase.ToXml returns and adds the scalar fields. UserType is
		''' written as its integer value, which FromXml casts back. Domain, the contact lists and
		''' the manager object are not written.
		''' </summary>
		Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
			Dim element As XmlElement = MyBase.ToXml(parentElement)
			SetAttribute(element, "userId", Me.UserId)
			SetAttribute(element, "displayName", Me.DisplayName)
			SetAttribute(element, "account", Me.Account)

			SetAttribute(element, "initials", Me.Initials)
			SetAttribute(element, "firstName", Me.FirstName)
			SetAttribute(element, "lastName", Me.LastName)
			SetAttribute(element, "description", Me.Description)

			SetAttribute(element, "title", Me.Title)
			SetAttribute(element, "department", Me.Department)
			SetAttribute(element, "company", Me.Company)
			SetAttribute(element, "managerId", Me.ManagerId)
			SetAttribute(element, "office", Me.Office)

			SetAttribute(element, "userType", CInt(Me.UserType))
			SetAttribute(element, "hasPassword", Me.HasPassword)
			SetAttribute(element, "nemIdPid", Me.NemIdPid)
			SetAttribute(element, "cpr", Me.Cpr)


			SetAttribute(element, "defaultPageId", Me.DefaultPageId)
			SetAttribute(element, "language", Me.Language)
			SetAttribute(element, "isDefinedBySetting", Me.IsDefinedBySetting)

			Return element
		End Function

		''' <summary>
		''' The tag must equal the class name: an element named User, for example, throws
		''' ArgumentException before anything is read. The attributes from userId to office are read
		''' without a presence check.
		''' </summary>
		Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As UserInformation
			If currentElement.Name <> GetType(UserInformation).Name Then
				Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(UserInformation).Name, currentElement.Name))
			End If
			Dim userInfo As New UserInformation(provider)
			userInfo.UserId = SerializableObject.GetInteger(currentElement, "userId")
			userInfo.DisplayName = SerializableObject.GetString(currentElement, "displayName")
			userInfo.Account = SerializableObject.GetString(currentElement, "account")

			userInfo.Initials = SerializableObject.GetString(currentElement, "initials")
			userInfo.FirstName = SerializableObject.GetString(currentElement, "firstName")
			userInfo.LastName = SerializableObject.GetString(currentElement, "lastName")
			userInfo.Description = SerializableObject.GetString(currentElement, "description")

			userInfo.Title = SerializableObject.GetString(currentElement, "title")
			userInfo.Department = SerializableObject.GetString(currentElement, "department")
			userInfo.Company = SerializableObject.GetString(currentElement, "company")
			userInfo.ManagerId = SerializableObject.GetInteger(currentElement, "managerId")
			userInfo.Office = SerializableObject.GetString(currentElement, "office")

			' These attributes are optional. When one is missing, its field keeps the default, so
			' UserType stays GartaNia and HasPassword stays False.
			If currentElement.Attributes("userType") IsNot Nothing Then
				userInfo.UserType = CType(SerializableObject.GetInteger(currentElement, "userType"), Enums.UserType)
			End If
			If currentElement.Attributes("hasPassword") IsNot Nothing Then
				userInfo.HasPassword = SerializableObject.GetBoolean(currentElement, "hasPassword")
			End If
			If currentElement.Attributes("nemIdPid") IsNot Nothing Then
				userInfo.NemIdPid = SerializableObject.GetString(currentElement, "nemIdPid")
			End If
			If currentElement.Attributes("cpr") IsNot Nothing Then
				userInfo.Cpr = SerializableObject.GetString(currentElement, "cpr")
			End If
			If currentElement.Attributes("defaultPageId") IsNot Nothing Then
				userInfo.DefaultPageId = SerializableObject.GetInteger(currentElement, "defaultPageId")
			End If
			' Any exception while reading language is logged through LogFromServer and swallowed,
			' so parsing continues and Language stays 0.
			Try
				userInfo.Language = SerializableObject.GetInteger(currentElement, "language")
			Catch exception As Exception
				Log.LogException.LogFromServer(provider, exception, True)
			End Try
			If currentElement.HasAttribute("isDefinedBySetting") Then
				userInfo.IsDefinedBySetting = SerializableObject.GetBoolean(currentElement, "isDefinedBySetting")
			End If

			Return userInfo
		End Function

		''' <summary>
		''' Anything that is not a UserInformation counts as Nothing. Two such values are equal, one
		''' of them against a real user is unequal, and two users match on UserId alone. For
		''' example, Nothing against a String gives True, and two users with id 7 but different
		''' names give True.
		''' </summary>
		Public Overloads Shared Function IsEquals(ByVal first As Object, ByVal second As Object) As Boolean
			Dim nullCount As Integer = 0
			If (first Is Nothing OrElse (Not TypeOf first Is UserInformation)) Then
				nullCount += 1
			End If
			If (second Is Nothing OrElse (Not TypeOf second Is UserInformation)) Then
				nullCount += 1
			End If
			If (nullCount = 2) Then
				Return True
			ElseIf (nullCount = 1) Then
				Return False
			Else
				Return CType(first, UserInformation).UserId = CType(second, UserInformation).UserId
			End If
		End Function

		''' <summary>
		''' Throws for a null provider, then returns a blank user without loading anything.
		''' </summary>
		Public Shared Function Create(ByVal provider As Provider) As UserInformation
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			Return New UserInformation(provider)
		End Function

		''' <summary>
		''' Id 0 gives a blank in-memory user that carries the supplied displayName. Every other id,
		''' negatives included, goes to provider.UserInformation.LoadById along with the name. For
		''' example, (p, 0, "Guest") returns UserId 0 named Guest without a store call.
		''' </summary>
		Public Shared Function LoadById(ByVal provider As Provider, ByVal userId As Integer, ByVal displayName As String) As UserInformation
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			If userId = 0 Then
				Dim user As UserInformation = UserInformation.Create(provider)
				user.DisplayName = displayName
				Return user
			End If

			Return provider.UserInformation.LoadById(userId, displayName)
		End Function

		''' <summary>
		''' Positive ids go to the store and 0 returns a blank user. Every negative id returns the
		''' same synthetic user: for example, -5 returns UserId -1 named "Gartania Administrator".
		''' </summary>
		Public Shared Function LoadById(ByVal provider As Provider, ByVal userId As Integer) As UserInformation
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			If userId > 0 Then
				Return provider.UserInformation.LoadById(userId)
			ElseIf userId = 0 Then
				Return New UserInformation(provider)
			End If

			Return New UserInformation(provider) With {.UserId = -1, .DisplayName = "Gartania Administrator"}
		End Function

#Region " Cache "

		''' <summary> 
		''' Key = UserId 
		''' </summary>
		Private Shared UserInformationCache As Dictionary(Of Integer, UserInformation)

		''' <summary>
		''' Ready once InitializeUserCache has assigned the dictionary.
		''' </summary>
		Private Shared Function UserCacheIsReady() As Boolean
			Return Not (UserInformationCache Is Nothing)
		End Function

		Private Shared Sub InitializeUserCache()
			UserInformationCache = New Dictionary(Of Integer, UserInformation)
		End Sub

		''' <summary>
		''' Reads the dictionary directly, so InitializeUserCache has to run before this is called.
		''' </summary>
		Private Shared Function UserIsInCache(userId As Integer) As Boolean
			Return UserInformationCache.ContainsKey(userId)
		End Function

		Private Shared Function GetUserFromCache(userId As Integer) As UserInformation
		End Function

		''' <summary>
		''' Stores the user under its UserId and replaces any earlier entry for that id, so the
		''' dictionary holds at most one user per id.
		''' </summary>
		Private Shared Sub AddUserToCache(userInformation As UserInformation)

			If UserIsInCache(userInformation.UserId) Then
				UserInformationCache(userInformation.UserId) = userInformation
			Else
				UserInformationCache.Add(userInformation.UserId, userInformation)
			End If
		End Sub

#End Region

		''' <summary>
		''' Builds a multi-line summary in which empty Account, FirstName and LastName lines are
		''' left out. Any exception is swallowed and yields the empty string, because debugString is
		''' assigned only after the whole text is built. For UserId 12 with no account, names or
		''' primary email, the lines are UserId: 12, No PrimaryEmailAddress, Language: 0 and
		''' IsDefinedBySetting: False.
		''' </summary>
		Public Function ToDebugString() As String
			Dim debugString As String = String.Empty
			Try
				Dim sb As New System.Text.StringBuilder()
				sb.AppendLine(String.Format("UserId: {0}", UserId.ToString()))
				If Not String.IsNullOrEmpty(Account) Then
					sb.AppendLine(String.Format("Account: {0}", Account))
				End If
				' PrimaryEmailAddress is read up to three times here; only the first read can
				' reach the store, because the email list is kept after loading.
				If PrimaryEmailAddress IsNot Nothing AndAlso Not String.IsNullOrEmpty(PrimaryEmailAddress.Address) Then
					sb.AppendLine(String.Format("PrimaryEmailAddress: {0}", PrimaryEmailAddress.Address.ToString()))
				Else
					sb.AppendLine("No PrimaryEmailAddress")
				End If
				If Not String.IsNullOrEmpty(FirstName) Then
					sb.AppendLine(String.Format("FirstName: {0}", FirstName))
				End If
				If Not String.IsNullOrEmpty(LastName) Then
					sb.AppendLine(String.Format("LastName: {0}", LastName))
				End If
				sb.AppendLine(String.Format("Language: {0}", Language.ToString()))
				sb.AppendLine(String.Format("IsDefinedBySetting: {0}", IsDefinedBySetting.ToString()))
				debugString = sb.ToString()
			Catch ex As Exception
			End Try
			Return debugString
		End Function

#End Region

	End Class
End Namespace
