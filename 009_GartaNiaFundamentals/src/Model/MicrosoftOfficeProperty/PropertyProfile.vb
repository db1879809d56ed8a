' Represents a named profile of Office document properties, tied by its Type to either document
' types or file types. It reaches storage only through provider.PropertyProfile, which handles
' loading, name checks, usage checks, saving and deleting. Instances come from the Create
' factories, from FromXml, or from the provider's load methods. The profile's own Property list is
' fetched lazily through Property.LoadByPropertyProfile once the profile has a positive id, and
' Reload drops that cached list so the next read queries again. ToXml writes name, id and type
' attributes and FromXml reads those three back; neither touches the property list.
Imports System.Xml

Namespace Model.MicrosoftOfficeProperty

	Public Class PropertyProfile
		Inherits GartaNiaObject


#Region "Fields"

		''' <summary>
		''' Cache behind Properties: Nothing until the first read of a saved profile, and set back
		''' to Nothing by Reload.
		''' </summary>
		Private _Properties As GartaNiaObjectList(Of [Property])
		Public Const NameMaxLength As Integer = 255
		Private _Name As String
		''' <summary>
		''' Zero means no stored record. Properties loads only when this is positive, and LoadById
		''' and InUse return early on 0.
		''' </summary>
		Private _PropertyProfileId As Int32
		Private _Type As PropertyProfileType

		Private Const NEED_WRITE_LOG As Boolean = False

#End Region

#Region "Constructors"

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Factory Methods Create"

		Public Shared Function Create(provider As Provider) As PropertyProfile
			Return New PropertyProfile(provider)
		End Function

		Public Shared Function CreateByDocumentType(provider As Provider, documentType As DocumentType) As PropertyProfile
			Return PropertyProfile.Create(provider, PropertyProfileType.DocumentType, documentType.DocumentTypeId)
		End Function

		Public Shared Function CreateByFileType(provider As Provider, fileType As FileType) As PropertyProfile
			Return PropertyProfile.Create(provider, PropertyProfileType.FileType, fileType.FileTypeId)
		End Function

		''' <summary>
		''' Shared helper for the two typed factories: it checks the provider and sets Type, leaving
		''' Name and PropertyProfileId at their defaults so the profile counts as new.
		''' </summary>
		Private Shared Function Create(provider As Provider, profileType As PropertyProfileType, recordId As Integer) As PropertyProfile

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Return New PropertyProfile(provider) With {
				.Type = profileType
			}

		End Function

#End Region

#Region "Properties Loaded from DB"

		Public ReadOnly Property Properties() As GartaNiaObjectList(Of [Property])
			Get

				' Loads once, and only for a stored profile. For a new profile with id 0 this
				' returns Nothing rather than an empty list; after Reload, the next read asks the
				' provider again.
				If _Properties Is Nothing AndAlso _PropertyProfileId > 0 Then
					_Properties = [Property].LoadByPropertyProfile(Me.Provider, Me)
				End If

				Return _Properties

			End Get
		End Property

#End Region

#Region "Properties"

		Public Property Name As String
			Get
				Return _Name
			End Get
			Set(value As String)
				_Name = value
			End Set
		End Property

		Public Property PropertyProfileId As Int32
			Get
				Return _PropertyProfileId
			End Get
			Set(value As Int32)
				_PropertyProfileId = value
			End Set
		End Property

		Public Property Type As PropertyProfileType
			Get
				Return _Type
			End Get
			Set(value As PropertyProfileType)
				_Type = value
			End Set
		End Property

		Public ReadOnly Property Image As Images
			Get

				Dim result As Images

				' Maps the profile kind to its image; any Type other than DocumentType or FileType
				' gets Images.None.
				Select Case Type
					Case PropertyProfileType.DocumentType
						result = Images.DocumentType
					Case PropertyProfileType.FileType
						result = Images.FileType
					Case Else
						result = Images.None
				End Select

				Return result

			End Get
		End Property


#End Region

#Region "Standard functions ToXml, FromXml, Save, Delete, Sort"

		Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement

			' The base class builds the element. This method adds the three scalar attributes and
			' then appends the element under parentElement, so the returned element is already
			' attached.
			Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
			SetAttribute(currentElement, "name", Name)
			SetAttribute(currentElement, "propertyProfileId", PropertyProfileId)
			SetAttribute(currentElement, "type", Type)
			parentElement.AppendChild(currentElement)

			Return currentElement

		End Function

		Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As PropertyProfile

			Dim propertyProfile As New PropertyProfile(provider)

			' The element name must equal "PropertyProfile" exactly before any attribute is read.
			If currentElement.Name <> GetType(PropertyProfile).Name Then
				Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType([Property]).Name, currentElement.Name))
			End If

			propertyProfile.Name = SerializableObject.GetString(currentElement, "name")
			propertyProfile.PropertyProfileId = SerializableObject.GetInteger(currentElement, "propertyProfileId")
			' The stored integer is converted implicitly to the PropertyProfileType enum.
			propertyProfile.Type = SerializableObject.GetInteger(currentElement, "type")

			Return propertyProfile

		End Function

		Public Overrides Sub Reload()
			_Properties = Nothing
		End Sub

#End Region

#Region "InUse, CheckName, LoadById, LoadMicrosoftOfficeProperty, Load...ProfileByXXX..."

		Public Shared Function InUse(provider As Provider, profileId As Integer) As Boolean

			' Id 0 answers False without touching the provider, so a Nothing provider is accepted
			' in that case.
			If profileId = 0 Then Return False
			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Return provider.PropertyProfile.InUse(profileId)

		End Function

		Public Shared Function CheckName(provider As Provider, profileId As Integer, name As String, type As PropertyProfileType) As Boolean

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Return provider.PropertyProfile.CheckName(profileId, name, type)

		End Function

		Public Shared Function LoadById(provider As Provider, profileId As Integer) As PropertyProfile

			' Checks run in a set order. An id of 0 returns Nothing even with no provider; a
			' missing provider is reported next; only then are negative ids rejected, so -3 with a
			' valid provider throws ArgumentOutOfRangeException.
			If profileId = 0 Then
				Return Nothing
			End If
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			If profileId <= 0 Then
				Throw New ArgumentOutOfRangeException("profileId", profileId, "The parameter has the value of 0 or below")
			End If

			Return provider.PropertyProfile.LoadById(profileId)

		End Function

		Public Shared Function LoadByDocumentType(documentType As DocumentType) As PropertyProfile


		End Function

		Public Shared Function LoadByFileType(fileType As FileType) As PropertyProfile

		End Function

		Public Shared Function LoadByType(provider As Provider, profileType As PropertyProfileType) As GartaNiaObjectList(Of PropertyProfile)

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Return provider.PropertyProfile.LoadByType(profileType)

		End Function

		Public Shared Function LoadPrimaryProfiles(provider As Provider, documentTypeId As Integer) As GartaNiaObjectList(Of PropertyProfile)

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Return provider.PropertyProfile.LoadPrimaryProfiles(documentTypeId)

		End Function

#End Region

#Region "Save, Delete"

		Public Function Save() As Integer
			Return Provider.PropertyProfile.Save(Me)
		End Function

		Public Sub Delete()

			' Deletes by the current PropertyProfileId, which is 0 for a profile that was never
			' saved or loaded.
			Me.Provider.PropertyProfile.Delete(PropertyProfileId)

		End Sub

#End Region

#Region "Debug"

		Public Function GetDebugInfo() As String

			Dim debugInfo As String = String.Empty

			Return debugInfo

		End Function

#End Region

		Public Overrides Function ToString() As String
			Return Name
		End Function

	End Class

End Namespace
