Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes

''' <summary>
''' Represents a person node in the tree
''' </summary>
Public Class PersonNode
	Inherits NodeBase

#Region "Constructor"
	' ******************************************************************************
	'   Creating per reference is not allowed
	' ******************************************************************************
	Friend Sub New(ByVal provider As Provider)
		MyBase.New(provider)
		NodeType = Fundamentals.Enums.NodeType.Person
	End Sub

#End Region

#Region "Methods"
	''' <summary>
	''' Create an empty person node
	''' </summary>
	''' <param name="provider">The current provider</param>
	''' <returns>A new PersonNode</returns>
	''' <remarks></remarks>
	Public Shared Function Create(provider As Provider) As PersonNode
		If provider Is Nothing Then
			Throw New ArgumentNullException("provider")
		End If

		Return New PersonNode(provider)
	End Function

	''' <summary>
	''' Create a person node using a person object
	''' </summary>
	''' <param name="provider">The current provider</param>
	''' <param name="person">The person as base of the node</param>
	''' <returns>A new PersonNode</returns>
	''' <remarks></remarks>
	Public Shared Function Create(provider As Provider, person As GartaNia.Fundamentals.Model.AddressBook.Person) As PersonNode
		' Only provider is checked. The person's fields are read directly, so callers must pass a
		' person.
		If provider Is Nothing Then
			Throw New ArgumentNullException("provider")
		End If

		' HasChildren is forced to False so a person never shows an expander. CompanyId is not
		' taken from the person and stays 0 unless set later.
		Dim _node As New PersonNode(provider) With {
			.Id = person.ContactId,
			.Name = person.DisplayName,
			.Disabled = person.Disabled,
			.IconId = person.IconId,
			.HasNotes = person.HasNotes,
			.ContactTypeId = person.ContactTypeId,
			.PrimaryAddress = person.PrimaryAddress,
			.IsShortcut = person.IsShortcut,
			.HasChildren = False
		}

		Return _node
	End Function
#End Region

#Region "Properties"

	Private _IconId As Integer = 0

	''' <summary>
	''' The icon id, if any linked to the personNode
	''' </summary>
	Public Property IconId As Integer
		Get
			Return _IconId
		End Get
		Set(ByVal value As Integer)
			_IconId = value
		End Set
	End Property

	Private _Icon As GartaNia.Fundamentals.Model.Icon.Icon

	''' <summary>
	''' The icon assigned to this person
	''' </summary>
	Public ReadOnly Property Icon() As GartaNia.Fundamentals.Model.Icon.Icon
		Get
			' The icon is loaded once and cached. Changing IconId afterwards does not reload it.
			If _Icon Is Nothing Then
				' With an IconId of zero or less, the property returns Nothing.
				If IconId > 0 Then
					Dim sqlProvider As Model.Providers.Database.Provider = TryCast(Provider, Model.Providers.Database.Provider)

					_Icon = Fundamentals.Model.Icon.Icon.LoadById(sqlProvider, IconId, True)
					' If the lookup finds nothing, an empty icon is created, so callers get an
					' object whenever IconId is positive.
					If _Icon Is Nothing Then
						_Icon = Model.Icon.Icon.Create(Provider)
					End If
				End If
			End If
			Return _Icon
		End Get
	End Property

	Private _HasNotes As Boolean

	''' <summary>
	''' Indicates whether notes exist for this person
	''' </summary>
	Public Property HasNotes As Boolean
		Get
			Return _HasNotes
		End Get
		Set(ByVal value As Boolean)
			_HasNotes = value
		End Set
	End Property

	Private _PrimaryAddress As GartaNia.Fundamentals.Model.Users.Address

	''' <summary>
	''' Primary address of this contact
	''' </summary>
	Public Property PrimaryAddress() As GartaNia.Fundamentals.Model.Users.Address
		Get
			Return _PrimaryAddress
		End Get
		Set(ByVal value As GartaNia.Fundamentals.Model.Users.Address)
			_PrimaryAddress = value
		End Set
	End Property

	''' <summary>
	''' Will return the display string of the contact's primary address or an empty string if no primary address exist
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public ReadOnly Property PrimaryAddressDisplay() As String
		Get
			If PrimaryAddress Is Nothing Then
				Return String.Empty
			Else
				Return PrimaryAddress.AddressDisplay
			End If
		End Get
	End Property

	''' <summary>
	''' Will check if the contact's primary address is available and valid
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public ReadOnly Property HasPrimaryAddress() As Boolean
		Get
			' An address that exists but fails IsValid counts as no primary address.
			If (Not PrimaryAddress Is Nothing) Then
				If PrimaryAddress.IsValid Then Return True
			End If
			Return False
		End Get
	End Property

    ''' <summary>
    ''' The contact type for the person
    ''' </summary>
    Public Property ContactTypeId As Integer

	''' <summary>
	''' The companyId linked to this person
	''' </summary>
	Public Property CompanyId As Integer

	''' <summary>
	''' True if the contact's a shortcut
	''' </summary>
	Public Property IsShortcut As Boolean

#End Region

#Region "Overrides"
	Public Overrides ReadOnly Property Image() As Images
		Get
			Return Images.Person
		End Get
	End Property

	Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
		Dim myData As System.Xml.XmlElement = MyBase.ToXml(parentElement)

		' These attributes are written even at default values, so readers always find iconId,
		' contactTypeId, isShortcut and companyId.
		SetAttribute(myData, "iconId", IconId)
        SetAttribute(myData, "contactTypeId", ContactTypeId)
		SetAttribute(myData, "isShortcut", IsShortcut)

		' The address is nested as a primaryAddress element only when present. Readers must handle
		' its absence.
		If (PrimaryAddress IsNot Nothing) Then
			PrimaryAddress.ToXml(myData, "primaryAddress")
		End If
		SetAttribute(myData, "companyId", CompanyId)

		Return myData
	End Function

	Public Overrides ReadOnly Property TypeNameSingle() As String
		Get
			Return Fundamentals.Label.GetLabel("@general_person")
		End Get
	End Property

	Public Overrides ReadOnly Property TypeNamePlural() As String
		Get
			Return Fundamentals.Label.GetLabel("@addressbook_persons")
		End Get
	End Property

#End Region

End Class

End Namespace
