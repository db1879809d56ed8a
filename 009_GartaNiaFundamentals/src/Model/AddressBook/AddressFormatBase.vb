' Models the shared part of an address format: three template strings for contact, company and
' company-contact addresses, with the placeholder tokens they may contain listed as constants.
' Template picks one of the three by TemplateType and returns an empty string for any other value.
' ToXml writes the templates as attributes onto the element the base class builds, and FromXml
' reads them back through ExtractDataFromXml. ExtractDataFromXml sets a template only when its
' attribute is present. Derived formats call ExtractDataFromXml to fill their inherited part.
#Region " Imports "

Option Explicit On 
Option Strict On

#End Region

#Region " Namespace Declarations "

Namespace Model.AddressBook

#End Region

	Public Class AddressFormatBase
		Inherits Model.GartaNiaObject

#Region " Error message comments "

#End Region

#Region " Constants "

		''' <summary>
		''' CONTACT and COMPANY are bare prefixes; each token below wraps prefix.field in angle
		''' brackets, for example &lt;contact.city&gt;.
		''' </summary>
		Public Const CONTACT As String = "contact"
		Public Const CONTACT_DISPLAYNAME As String = "<contact.displayname>"
		Public Const CONTACT_STREET As String = "<contact.street>"
		Public Const CONTACT_REGION As String = "<contact.region>"
		Public Const CONTACT_ZIPCODE As String = "<contact.zipcode>"
		Public Const CONTACT_CITY As String = "<contact.city>"
		Public Const CONTACT_COUNTRY As String = "<contact.country>"
		''' <summary>
		''' Position and relation exist only as contact tokens; the company group below has no
		''' counterpart for them.
		''' </summary>
		Public Const CONTACT_POSITION As String = "<contact.position>"
		Public Const CONTACT_RELATION As String = "<contact.relation>"

		Public Const COMPANY As String = "company"
		Public Const COMPANY_DISPLAYNAME As String = "<company.displayname>"
		Public Const COMPANY_STREET As String = "<company.street>"
		Public Const COMPANY_REGION As String = "<company.region>"
		Public Const COMPANY_ZIPCODE As String = "<company.zipcode>"
		Public Const COMPANY_CITY As String = "<company.city>"
		Public Const COMPANY_COUNTRY As String = "<company.country>"

#End Region

#Region " Constructors "

		''' <summary>
		''' Friend, so code outside the assembly gets instances only through Create, which rejects a
		''' null provider first.
		''' </summary>
		Friend Sub New(ByVal provider As Model.Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region " Shared Functions "

		''' <summary>
		''' Creates a new instance.
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function Create(ByVal provider As Model.Provider) As AddressFormatBase

			' Checked before construction so a missing provider fails here, naming the parameter.
			If provider Is Nothing Then Throw New ArgumentNullException("provider")
			Return New AddressFormatBase(provider)

		End Function

#End Region

#Region " Public Interface "

		''' <summary>
		''' Contact template.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property ContactTemplate() As String

		''' <summary>
		''' Company template.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property CompanyTemplate() As String

		''' <summary>
		''' Used when contact is connected to a company
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property CompanyContactTemplate() As String

		''' <summary>
		''' Returns the template that matches the templateType
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Overridable ReadOnly Property Template(ByVal templateType As TemplateType) As String
			Get
				' Maps each named template type to its property; Unknown (-1), or any integer cast
				' to TemplateType outside 0 to 2, reaches Case Else and yields String.Empty rather
				' than Nothing.
				Select Case templateType
					Case AddressFormatBase.TemplateType.ContactTemplate
						Return Me.ContactTemplate
					Case AddressFormatBase.TemplateType.CompanyTemplate
						Return Me.CompanyTemplate
					Case AddressFormatBase.TemplateType.CompanyContactTemplate
						Return Me.CompanyContactTemplate
					Case Else
						Return String.Empty
				End Select
			End Get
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

			' Attributes 
			SetAttribute(thisElement, "contactTemplate", Me.ContactTemplate)
			' Attribute names here must match those ExtractDataFromXml reads, or the template is
			' silently lost on the way back.
			SetAttribute(thisElement, "companyTemplate", Me.CompanyTemplate)
			SetAttribute(thisElement, "companyContactTemplate", Me.CompanyContactTemplate)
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
		Public Shared Function FromXml(ByVal provider As Model.Provider, ByVal currentElement As System.Xml.XmlElement) As AddressFormatBase
			' Unlike AddressFormat.FromXml, this makes no check of the element's tag name.
			Dim newAddressFormatBase As AddressFormatBase
			newAddressFormatBase = New AddressFormatBase(provider)
			ExtractDataFromXml(currentElement, newAddressFormatBase)
			Return newAddressFormatBase

		End Function

		''' <summary>
		''' Fills the template properties of an instance the caller already created;
		''' AddressFormat.FromXml passes its new object here so the inherited part is read the same
		''' way.
		''' </summary>
		Public Shared Sub ExtractDataFromXml(ByVal currentElement As System.Xml.XmlElement, ByRef addressFormatBase As AddressFormatBase)

			' The HasAttribute guard means a missing attribute leaves the property at its current
			' value, which on a freshly constructed instance is Nothing.
			If currentElement.HasAttribute("contactTemplate") Then addressFormatBase.ContactTemplate = SerializableObject.GetString(currentElement, "contactTemplate")
			If currentElement.HasAttribute("companyTemplate") Then addressFormatBase.CompanyTemplate = SerializableObject.GetString(currentElement, "companyTemplate")
			If currentElement.HasAttribute("companyContactTemplate") Then addressFormatBase.CompanyContactTemplate = SerializableObject.GetString(currentElement, "companyContactTemplate")
		End Sub

#End Region

#Region " Public Overloaded Functions "

		''' <summary>
		''' Reloading is not supported for this object; does nothing.
		''' </summary>
		''' <remarks></remarks>
		Public Overrides Sub Reload()
		End Sub

#End Region

#Region " Enums "

		''' <summary>
		''' Template maps only the values 0 to 2; Unknown takes the Case Else path and gives an
		''' empty string.
		''' </summary>
		Public Enum TemplateType
			Unknown = -1
			ContactTemplate = 0
			CompanyTemplate = 1
			CompanyContactTemplate = 2
		End Enum

#End Region

	End Class

#Region " Namespace End "

End Namespace

#End Region
