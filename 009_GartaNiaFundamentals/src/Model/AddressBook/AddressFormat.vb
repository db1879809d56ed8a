#Region " Imports "

Option Explicit On 
Option Strict On

#End Region

#Region " Namespace Declarations "

Namespace Model.AddressBook

#End Region

	''' <summary>
	''' Represents one address format.
	''' </summary>
	''' <remarks></remarks>
	Public Class AddressFormat
		Inherits AddressFormatBase

#Region " Error message comments "

#End Region

#Region " Constants "

		''' <summary>
		''' The Name property does not check this length. Code that needs the limit enforced must do
		''' it itself.
		''' </summary>
		Public Const NameMaxLength As Integer = 50

#End Region

#Region " Private fields "

		''' <summary>
		''' Nothing means the list is not loaded yet. An empty list means it was loaded and holds no
		''' country formats.
		''' </summary>
		Private _LocalFormats As GartaNiaObjectList(Of AddressFormatCountry)

#End Region

#Region " Constructors "

		Friend Sub New(ByVal provider As Fundamentals.Model.Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region " Shared Functions "

		''' <summary>
		''' Creates a new instance.
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function Create(ByVal provider As Fundamentals.Model.Provider) As AddressFormat
			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Return New AddressFormat(provider)
		End Function

		Public Shared Function LoadById(ByVal provider As Fundamentals.Model.Provider, ByVal addressFormatId As Integer) As Fundamentals.Model.AddressBook.AddressFormat
			' For an Integer, comparing with Nothing means comparing with 0. An id of 0 therefore
			' returns Nothing at once, without checking or using the provider.
			If addressFormatId = Nothing Then
				Return Nothing
			Else
				If provider Is Nothing Then Throw New ArgumentNullException("provider")
				Return provider.AddressFormat.LoadById(addressFormatId)
			End If
		End Function

		''' <summary>
		''' Checks if addressFormat with provided addressFormatId is in use.
		''' </summary>
		''' <param name="provider"></param>
		''' <param name="addressFormatId"></param>
		''' <returns>True if addressFormat is in use, false if not.</returns>
		''' <remarks></remarks>
		Public Shared Function InUse(ByVal provider As Fundamentals.Model.Provider, ByVal addressFormatId As Integer) As Boolean
			If provider Is Nothing Then Throw New ArgumentNullException("provider")
			Return provider.AddressFormat.InUse(addressFormatId)
		End Function

#End Region

#Region " Public Interface "

		''' <summary>
		''' Id of the addressFormat
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property AddressFormatId() As Integer

		''' <summary>
		''' Name of the addressFormat
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property Name() As String

		''' <summary>LocalFormats under the name its callers use.</summary>
		Public Property AddressFormatCountries(Optional ByVal loadAllowed As Boolean = False) As GartaNiaObjectList(Of AddressFormatCountry)
			Get
				Return LocalFormats(loadAllowed)
			End Get
			Set(ByVal value As GartaNiaObjectList(Of AddressFormatCountry))
				LocalFormats(loadAllowed) = value
			End Set
		End Property

		''' <summary>
		''' Country specific formats of the addressFormat. Loaded on first access if loading is allowed.
		''' </summary>
		''' <param name="loadAllowed"></param>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property LocalFormats(ByVal loadAllowed As Boolean) As GartaNiaObjectList(Of AddressFormatCountry)
			Get
				' With loadAllowed False, an unloaded list comes back as Nothing. With True, the
				' load runs once and the result is cached.
				If _LocalFormats Is Nothing Then
					If loadAllowed Then
						_LocalFormats = AddressFormatCountry.LoadByAddressFormat(Me.Provider, Me.AddressFormatId)
						' A Nothing load result becomes an empty list, so the next read does not
						' load again.
						If _LocalFormats Is Nothing Then _LocalFormats = New GartaNiaObjectList(Of AddressFormatCountry)
					End If
				End If
				Return _LocalFormats
			End Get
			Set(ByVal value As GartaNiaObjectList(Of AddressFormatCountry))
				_LocalFormats = value
			End Set
		End Property

#End Region

#Region " Public Overloaded Functions "

		''' <summary>
		''' Converts this object to its XML representation
		''' </summary>
		''' <param name="parentElement"></param>
		''' <returns>Returns the XmlElement with all needed subelements etc added.</returns>
		''' <remarks></remarks>
		Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
			Dim thisElement As System.Xml.XmlElement

			' Base class
			thisElement = MyBase.ToXml(parentElement)

			SetAttribute(thisElement, "addressFormatId", Me.AddressFormatId)
			SetAttribute(thisElement, "name", Me.Name)

			' Passing False keeps serialisation from triggering a load. A list that was never
			' loaded is left out of the XML.
			If Not Me.LocalFormats(False) Is Nothing Then Me.LocalFormats(False).ToXml(thisElement, "localFormats")

			Return thisElement
		End Function

#End Region

#Region " Shared Functions "

		''' <summary>
		''' Instansiates this object based on the XML code.
		''' </summary>
		''' <param name="provider"></param>
		''' <param name="currentElement"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function FromXml(ByVal provider As Fundamentals.Model.Provider, ByVal currentElement As System.Xml.XmlElement) As AddressFormat

			' If the tagname isn't the name of the class, then raise exception
			If currentElement.Name <> GetType(AddressFormat).Name Then
				' The element name must be exactly AddressFormat, matching the class name.
				Throw New ArgumentException("The tag name of the current element in the XML is not correct. Expected: " & GetType(AddressFormat).Name & ". Was " & currentElement.Name & ".")
			End If

			Dim newAddressFormat As New AddressFormat(provider)

			' Base class
			AddressFormatBase.ExtractDataFromXml(currentElement, CType(newAddressFormat, AddressFormatBase))

			newAddressFormat.AddressFormatId = SerializableObject.GetInteger(currentElement, "addressFormatId")
			newAddressFormat.Name = SerializableObject.GetString(currentElement, "name")

			' The provider is used only when a localFormats element is present, so a Nothing
			' provider throws only then. Without the element, LocalFormats stays Nothing, and a
			' later LocalFormats(True) loads from the provider.
			If Not currentElement.Item("localFormats") Is Nothing Then
				newAddressFormat.LocalFormats(False) = GartaNiaObjectList(Of AddressFormatCountry).FromXml(provider.AddressFormatCountry, currentElement, "localFormats")
				If newAddressFormat.LocalFormats(False) Is Nothing Then newAddressFormat.LocalFormats(False) = New GartaNiaObjectList(Of AddressFormatCountry)
			End If

			Return newAddressFormat
		End Function

#End Region

#Region " Public Functions "

		Public Function Save() As Integer
			' _addressFormatId is the backing field of the AddressFormatId auto-property, because
			' Visual Basic names are case-insensitive. Storing the returned id lets later Save and
			' Delete calls use it.
			_addressFormatId = Provider.AddressFormat.Save(Me)
			Return _addressFormatId
		End Function

		Public Sub Delete()
			' The id and any loaded country formats are kept after deletion.
			Provider.AddressFormat.Delete(_AddressFormatId)
		End Sub

#End Region

#Region " Public Overloaded Functions "

		Public Overrides Function ToString() As String
			' This returns Nothing when no name has been set.
			Return Me.Name
		End Function

#End Region

#Region " Shared Functions "

		Public Shared Sub Delete(ByVal provider As Fundamentals.Model.Provider, ByVal addressFormatId As Integer)
			If provider Is Nothing Then Throw New ArgumentNullException("provider")
			provider.AddressFormat.Delete(addressFormatId)
		End Sub

		''' <summary>
		''' Loads a list of all existing addressFormat
		''' </summary>
		''' <param name="provider"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function LoadAll(ByVal provider As Fundamentals.Model.Provider) As GartaNiaObjectList(Of AddressFormat)
			If provider Is Nothing Then Throw New ArgumentNullException("provider")
			Return provider.AddressFormat.LoadAll
		End Function

		''' <summary>
		''' Checks if the name is allowed to be used.
		''' </summary>
		''' <param name="provider"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function CheckName(ByVal provider As Fundamentals.Model.Provider, ByVal addressFormatId As Integer, ByVal name As String) As Boolean
			If provider Is Nothing Then Throw New ArgumentNullException("provider")
			Return provider.AddressFormat.CheckName(addressFormatId, name)
		End Function

#End Region

	End Class

#Region " Namespace End "

End Namespace

#End Region
