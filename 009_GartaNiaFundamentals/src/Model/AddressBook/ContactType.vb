' Holds one contact-type record (description, design, profile and menu ids, five icon ids, and
' permission and column-view settings) and hands every load, save, delete and lookup to
' provider.ContactType, so this class only carries state while the provider does persistence. Each
' icon id has its own lazily loaded, cached Icon, and ResetIcons clears all five caches.
' ToXml/FromXml and the user-friendly version 1.0 pair convert the record to and from attributes
' on one XML element named after the type, and each pair must use identical attribute names to
' round-trip.
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.UIDisplay

Namespace Model.AddressBook

	Public Class ContactType
		Inherits GartaNiaObject
		Implements IUiDisplay

		Public Const DescriptionMaxLength As Integer = 255

		''' <summary>
		''' Passing this value to LoadById yields Nothing, because LoadById returns Nothing for any
		''' id of 0 or less before it reaches the provider.
		''' </summary>
		Public Const CONTACT_TYPE_ALL As Integer = -1
		Public Const CONTACT_TYPE_STRING_LENGTH As Integer = 2000

		''' <summary>
		''' Shared by every instance; ListImage24x24 returns it when ListIconId is 0 or less, and it
		''' stays Nothing until something assigns it.
		''' </summary>
		Public Shared DefaultBitmap As Drawing.Bitmap
		Public Shared DefaultBitmap16x16 As Drawing.Bitmap

		Public Property ContactTypeId As Integer
		Public Property Description As String
		Public Property CompanyDesignId As Integer
		Public Property ProfileId As Integer
		Public Property PersonDesignId As Integer
		Public Property ContextMenuId As Integer
		Public Property PropertiesMenuId As Integer
		Public Property RibbonMenuId As Integer
		Public Property ExportList As Boolean
		''' <summary>
		''' A value of 0 or less means no list icon: ListIcon then returns Nothing unless it is
		''' already cached, and the image properties return the shared defaults.
		''' </summary>
		Public Property ListIconId As Integer = 0
		Public ReadOnly Property ListIcon As Icon.Icon
			Get
				' Loads once and caches in _ListIcon. Later reads return the cache even if
				' ListIconId has changed, until ResetIcons clears it.
				If _ListIcon Is Nothing AndAlso ListIconId > 0 Then
					_ListIcon = Icon.Icon.LoadById(TryCast(Provider, Providers.Database.Provider), ListIconId, True)
					' A failed load is replaced by a freshly created icon, so the cache is filled
					' and the database is not queried again on the next read.
					If _ListIcon Is Nothing Then
						_ListIcon = Icon.Icon.Create(Provider)
					End If
				End If
				Return _ListIcon
			End Get
		End Property
		Public ReadOnly Property ListImage24x24 As Drawing.Bitmap
			Get
				' When ListIconId > 0 but the load failed, ListIcon holds the icon from
				' Icon.Create, so the image comes from that icon and not from DefaultBitmap.
				If ListIconId > 0 AndAlso ListIcon IsNot Nothing Then
					Return ListIcon.Image24x24
				Else
					Return DefaultBitmap
				End If
			End Get
		End Property

		Public ReadOnly Property ListImage16x16 As Drawing.Bitmap
			Get
				' Same rule as ListImage24x24, using the 16x16 image and DefaultBitmap16x16.
				If ListIconId > 0 AndAlso ListIcon IsNot Nothing Then
					Return ListIcon.Image16x16
				Else
					Return DefaultBitmap16x16
				End If
			End Get
		End Property

		Public Property CompanyIconId As Integer = 0
		''' <summary>
		''' Same lazy load, fallback and caching as ListIcon, keyed on CompanyIconId and cached in
		''' _CompanyIcon.
		''' </summary>
		Public ReadOnly Property CompanyIcon As Icon.Icon
			Get
				If _CompanyIcon Is Nothing AndAlso CompanyIconId > 0 Then
					_CompanyIcon = Icon.Icon.LoadById(TryCast(Provider, Providers.Database.Provider), CompanyIconId, True)
					If _CompanyIcon Is Nothing Then
						_CompanyIcon = Icon.Icon.Create(Provider)
					End If
				End If
				Return _CompanyIcon
			End Get
		End Property

		Public Property PrimaryCompanyIconId As Integer = 0
		''' <summary>
		''' Same lazy load, fallback and caching as ListIcon, keyed on PrimaryCompanyIconId.
		''' </summary>
		Public ReadOnly Property PrimaryCompanyIcon As Icon.Icon
			Get
				If _PrimaryCompanyIcon Is Nothing AndAlso PrimaryCompanyIconId > 0 Then
					_PrimaryCompanyIcon = Icon.Icon.LoadById(TryCast(Provider, Providers.Database.Provider), PrimaryCompanyIconId, True)
					If _PrimaryCompanyIcon Is Nothing Then
						_PrimaryCompanyIcon = Icon.Icon.Create(Provider)
					End If
				End If
				Return _PrimaryCompanyIcon
			End Get
		End Property

		Public Property PrimaryPersonIconId As Integer = 0
		''' <summary>
		''' Same lazy load, fallback and caching as ListIcon, keyed on PrimaryPersonIconId.
		''' </summary>
		Public ReadOnly Property PrimaryPersonIcon As Icon.Icon
			Get
				If _PrimaryPersonIcon Is Nothing AndAlso PrimaryPersonIconId > 0 Then
					_PrimaryPersonIcon = Icon.Icon.LoadById(TryCast(Provider, Providers.Database.Provider), PrimaryPersonIconId, True)
					If _PrimaryPersonIcon Is Nothing Then
						_PrimaryPersonIcon = Icon.Icon.Create(Provider)
					End If
				End If
				Return _PrimaryPersonIcon
			End Get
		End Property

		Public Property PersonIconId As Integer = 0
		''' <summary>
		''' Same lazy load, fallback and caching as ListIcon, keyed on PersonIconId.
		''' </summary>
		Public ReadOnly Property PersonIcon As Icon.Icon
			Get
				If _PersonIcon Is Nothing AndAlso PersonIconId > 0 Then
					_PersonIcon = Icon.Icon.LoadById(TryCast(Provider, Providers.Database.Provider), PersonIconId, True)
					If _PersonIcon Is Nothing Then
						_PersonIcon = Icon.Icon.Create(Provider)
					End If
				End If
				Return _PersonIcon
			End Get
		End Property

		Public Overrides ReadOnly Property IsNewObject As Boolean
			Get
				' An id of 0 marks an unsaved record. Save replaces the id with the provider's
				' result, and Delete leaves the id unchanged, so a deleted object still reports
				' itself as not new.
				Return ContactTypeId = 0
			End Get
		End Property

		Public Property HasPermission As Boolean
		Public Property ColumnViewId As Integer

		''' <summary>
		''' The setter discards its value, so DisplayName always mirrors Description; change
		''' Description to rename the record.
		''' </summary>
		Public Property DisplayName As String Implements IUiDisplay.DisplayName
			Get
				Return Description
			End Get
			Set(value As String)
			End Set
		End Property
		''' <summary>
		''' The setter discards its value; Id always reads ContactTypeId.
		''' </summary>
		Public Property Id As Integer Implements IUiDisplay.Id
			Get
				Return ContactTypeId
			End Get
			Set(value As Integer)
			End Set
		End Property

		Public ReadOnly Property UserFriendlyName As String
			Get
				' Passes the raw Description and the provider to Label.GetLabel; DisplayName and
				' ToString use the unconverted Description.
				Return Label.GetLabel(Description, Provider)
			End Get
		End Property

		''' <summary>
		''' Backing caches for the five icon properties; setting an icon id property does not clear
		''' its cache, so call ResetIcons after changing ids.
		''' </summary>
		Private _ListIcon As Icon.Icon
		Private _CompanyIcon As Icon.Icon
		Private _PrimaryCompanyIcon As Icon.Icon
		Private _PrimaryPersonIcon As Icon.Icon
		Private _PersonIcon As Icon.Icon

		''' <summary>
		''' Friend, so code outside the assembly must go through Create, which rejects a null
		''' provider.
		''' </summary>
		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Public Shared Function Create(provider As Provider) As ContactType

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			Return New ContactType(provider)

		End Function

		Public Overrides Sub Reload()

		End Sub

		Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of ContactType)

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			' Load the object
			Return provider.ContactType.LoadAll()

		End Function

		Public Shared Function LoadAllAllowed(provider As Provider) As GartaNiaObjectList(Of ContactType)

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			' Load the object
			Return provider.ContactType.LoadAllAllowed()

		End Function

		Public Shared Function LoadAllInUse(provider As Provider) As GartaNiaObjectList(Of ContactType)

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			' Load the object
			Return provider.ContactType.LoadAllInUse()

		End Function

		Public Shared Function LoadById(provider As Provider, contactTypeId As Integer) As ContactType

			' The id is checked before the provider, so an id of 0 or less returns Nothing even
			' when provider is Nothing.
			If contactTypeId <= 0 Then Return Nothing

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			' Load the object
			Return provider.ContactType.LoadById(contactTypeId)

		End Function

		Public Function Save() As Integer
			' The provider's return value becomes the new ContactTypeId, which is how a new record
			' (id 0) stops reporting IsNewObject after saving.
			ContactTypeId = Provider.ContactType.Save(Me)
			Return ContactTypeId
		End Function

		Public Shared Function CheckName(provider As Provider, contactTypeId As Integer, description As String) As Boolean

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			' An empty string is also rejected with ArgumentNullException, not only Nothing.
			If String.IsNullOrEmpty(description) Then
				Throw New ArgumentNullException("description", "The parameter haven't a empty value")
			End If

			Return provider.ContactType.CheckName(contactTypeId, description)

		End Function

		Public Shared Function InUse(provider As Provider, contactTypeId As Integer) As Boolean

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			Return provider.ContactType.InUse(contactTypeId)

		End Function

		Public Function InUse() As Boolean

			' Reads the auto-property's backing field, which always holds the same value as
			' ContactTypeId.
			Return Provider.ContactType.InUse(_ContactTypeId)

		End Function

		Public Shared Sub Delete(provider As Provider, contactTypeId As Integer)

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			provider.ContactType.Delete(contactTypeId)

		End Sub

		Public Sub Delete()

			' Only the stored row is deleted; this object keeps its ids and cached icons.
			Provider.ContactType.Delete(ContactTypeId)

		End Sub

		''' <summary>
		''' Clears all icon caches so the next read of each icon property reloads it from its
		''' current id.
		''' </summary>
		Public Sub ResetIcons()
			_ListIcon = Nothing
			_CompanyIcon = Nothing
			_PrimaryCompanyIcon = Nothing
			_PrimaryPersonIcon = Nothing
			_PersonIcon = Nothing
		End Sub

		Public Shared Function LoadAllReferenced(provider As Provider, contactId As Integer, checkPermissions As Boolean) As GartaNiaObjectList(Of ContactType)

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			' checkPermissions is forwarded unchanged; any filtering by permission happens in the
			' provider.
			Return provider.ContactType.LoadAllReferenced(contactId, checkPermissions)

		End Function

		Public Shared Function LoadByIdString(provider As Provider, idString As String) As GartaNiaObjectList(Of ContactType)

			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			' idString is passed to the provider without a null or empty check.
			Return provider.ContactType.LoadByIdString(idString)

		End Function

		''' <summary>
		''' Serializes all public properties as XmlAttributes of the element passed in the parameter
		''' </summary>
		''' <param name="parentElement">
		''' The parent element.
		''' </param>
		Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

			' Create the element
			Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)

			' Add all properties
			SetAttribute(element, "contactTypeId", ContactTypeId)
			' The attribute names written here must match those FromXml reads, including the
			' lowercase "primarycompanyIconId".
			SetAttribute(element, "description", Description)
			SetAttribute(element, "companyDesignId", CompanyDesignId)
			SetAttribute(element, "profileId", ProfileId)
			SetAttribute(element, "personDesignId", PersonDesignId)
			SetAttribute(element, "contextMenuId", ContextMenuId)
			SetAttribute(element, "propertiesMenuId", PropertiesMenuId)
			SetAttribute(element, "ribbonMenuId", RibbonMenuId)
			SetAttribute(element, "exportList", ExportList)
			SetAttribute(element, "listIconId", ListIconId)
			SetAttribute(element, "companyIconId", CompanyIconId)
			SetAttribute(element, "primarycompanyIconId", PrimaryCompanyIconId)
			SetAttribute(element, "primaryPersonIconId", PrimaryPersonIconId)
			SetAttribute(element, "personIconId", PersonIconId)
			SetAttribute(element, "hasPermission", HasPermission)
			SetAttribute(element, "columnViewId", ColumnViewId)

			' Return the element.
			Return element

		End Function

		''' <summary>
		''' Serializes all public properties as XmlAttributes of the element passed in the parameter
		''' Only serializes certain properties
		''' </summary>
		''' <param name="parentElement">
		''' The parent element.
		''' </param>
		Protected Overrides Function ToUserFriendlyXmlVersion1_0(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

			' Create the element
			Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)

			' Add all properties
			SetAttribute(element, "contactTypeId", ContactTypeId)
			' The element itself is built by MyBase.ToXml, and this method writes the same
			' attributes as ToXml.
			SetAttribute(element, "description", Description)
			SetAttribute(element, "companyDesignId", CompanyDesignId)
			SetAttribute(element, "profileId", ProfileId)
			SetAttribute(element, "personDesignId", PersonDesignId)
			SetAttribute(element, "contextMenuId", ContextMenuId)
			SetAttribute(element, "propertiesMenuId", PropertiesMenuId)
			SetAttribute(element, "ribbonMenuId", RibbonMenuId)
			SetAttribute(element, "exportList", ExportList)
			SetAttribute(element, "listIconId", ListIconId)
			SetAttribute(element, "companyIconId", CompanyIconId)
			SetAttribute(element, "primarycompanyIconId", PrimaryCompanyIconId)
			SetAttribute(element, "primaryPersonIconId", PrimaryPersonIconId)
			SetAttribute(element, "personIconId", PersonIconId)
			' columnViewId is not written here, and FromUserFriendlyXmlVersion1_0 does not read
			' it, so ColumnViewId comes back as 0 after a user-friendly round trip.
			SetAttribute(element, "hasPermission", HasPermission)

			' Return the element.
			Return element

		End Function

		Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As ContactType

			' Ensure we are working with the correct node type
			If (currentElement.Name <> GetType(ContactType).Name) Then
				' The element name must equal the class name "ContactType"; any other tag is
				' rejected before an object is built.
				Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(ContactType).Name, currentElement.Name))
			End If

			Dim output As New ContactType(provider)

			With output
				' contactTypeId, description, companyDesignId, profileId, personDesignId and
				' exportList are read without a presence check, unlike the guarded attributes
				' below.
				.ContactTypeId = GetInteger(currentElement, "contactTypeId")
				.Description = GetString(currentElement, "description")
				.CompanyDesignId = GetInteger(currentElement, "companyDesignId")
				.ProfileId = GetInteger(currentElement, "profileId")
				.PersonDesignId = GetInteger(currentElement, "personDesignId")
				' Guarded attributes are set only when present; otherwise they keep their defaults
				' (0 for ids, False for HasPermission), so XML that lacks them still loads.
				If (currentElement.Attributes("contextMenuId") IsNot Nothing) Then .ContextMenuId = GetInteger(currentElement, "contextMenuId")
				If (currentElement.Attributes("propertiesMenuId") IsNot Nothing) Then .PropertiesMenuId = GetInteger(currentElement, "propertiesMenuId")
				If (currentElement.Attributes("ribbonMenuId") IsNot Nothing) Then .RibbonMenuId = GetInteger(currentElement, "ribbonMenuId")
				.ExportList = GetBoolean(currentElement, "exportList")
				If (currentElement.Attributes("listIconId") IsNot Nothing) Then .ListIconId = GetInteger(currentElement, "listIconId")
				If (currentElement.Attributes("companyIconId") IsNot Nothing) Then .CompanyIconId = GetInteger(currentElement, "companyIconId")
				If (currentElement.Attributes("primarycompanyIconId") IsNot Nothing) Then .PrimaryCompanyIconId = GetInteger(currentElement, "primarycompanyIconId")
				If (currentElement.Attributes("primaryPersonIconId") IsNot Nothing) Then .PrimaryPersonIconId = GetInteger(currentElement, "primaryPersonIconId")
				If (currentElement.Attributes("personIconId") IsNot Nothing) Then .PersonIconId = GetInteger(currentElement, "personIconId")
				If (currentElement.Attributes("hasPermission") IsNot Nothing) Then .HasPermission = GetBoolean(currentElement, "hasPermission")
				If (currentElement.Attributes("columnViewId") IsNot Nothing) Then .ColumnViewId = GetInteger(currentElement, "columnViewId")
			End With

			Return output

		End Function

		Public Overloads Shared Function FromUserFriendlyXml(provider As Provider, currentElement As System.Xml.XmlElement, version As String) As ContactType

			Dim contactType As ContactType

			' Only "1.0" is handled; every other version string, Nothing included, reaches Case
			' Else and throws NotImplementedException.
			Select Case version
				Case "1.0"
					contactType = FromUserFriendlyXmlVersion1_0(provider, currentElement)
				Case Else
					Throw New NotImplementedException("Parsing is not implemented for type """ & GetType(Contact).Name & """ in  version " & version)
			End Select

			Return contactType
		End Function

		Protected Overloads Shared Function FromUserFriendlyXmlVersion1_0(provider As Provider, currentElement As System.Xml.XmlElement) As ContactType

			' Ensure we are working with the correct tag
			If (currentElement.Name <> GetType(ContactType).Name) Then
				Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(ContactType).Name, currentElement.Name))
			End If

			Dim output As New ContactType(provider)

			With output
				' Reads the same attributes as FromXml, including the same presence checks, but
				' omits columnViewId to match ToUserFriendlyXmlVersion1_0.
				.ContactTypeId = GetInteger(currentElement, "contactTypeId")
				.Description = GetString(currentElement, "description")
				.CompanyDesignId = GetInteger(currentElement, "companyDesignId")
				.ProfileId = GetInteger(currentElement, "profileId")
				.PersonDesignId = GetInteger(currentElement, "personDesignId")
				If (currentElement.Attributes("contextMenuId") IsNot Nothing) Then .ContextMenuId = GetInteger(currentElement, "contextMenuId")
				If (currentElement.Attributes("propertiesMenuId") IsNot Nothing) Then .PropertiesMenuId = GetInteger(currentElement, "propertiesMenuId")
				If (currentElement.Attributes("ribbonMenuId") IsNot Nothing) Then .RibbonMenuId = GetInteger(currentElement, "ribbonMenuId")
				.ExportList = GetBoolean(currentElement, "exportList")
				If (currentElement.Attributes("listIconId") IsNot Nothing) Then .ListIconId = GetInteger(currentElement, "listIconId")
				If (currentElement.Attributes("companyIconId") IsNot Nothing) Then .CompanyIconId = GetInteger(currentElement, "companyIconId")
				If (currentElement.Attributes("primarycompanyIconId") IsNot Nothing) Then .PrimaryCompanyIconId = GetInteger(currentElement, "primarycompanyIconId")
				If (currentElement.Attributes("primaryPersonIconId") IsNot Nothing) Then .PrimaryPersonIconId = GetInteger(currentElement, "primaryPersonIconId")
				If (currentElement.Attributes("personIconId") IsNot Nothing) Then .PersonIconId = GetInteger(currentElement, "personIconId")
				If (currentElement.Attributes("hasPermission") IsNot Nothing) Then .HasPermission = GetBoolean(currentElement, "hasPermission")
			End With

			Return output

		End Function

		Public Overrides Function ToString() As String

			' Returns Description through DisplayName, so a list bound to these objects shows
			' their raw descriptions.
			Return DisplayName

		End Function

	End Class

End Namespace
