' Links an address format to a country, with an active flag, and moves that link between memory,
' XML attributes and the provider's AddressFormatCountry store. Outside code builds instances
' through Create or FromXml, because the constructor is Friend. ToXml writes the same attribute
' names that FromXml reads back. Save stores the record and keeps the id the store hands back,
' which the instance Delete later uses.
Imports System.Xml

Namespace Model.AddressBook

  Public Class AddressFormatCountry
    Inherits AddressFormatBase

#Region "Declarations"

    Private _AddressFormatCountryId As Integer
    Private _AddressFormatId As Integer
    Private _CountryId As Integer
    ''' <summary>
    ''' New instances start active unless a caller or FromXml sets otherwise.
    ''' </summary>
    Private _Active As Boolean = True

#End Region

#Region "Contructors"

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Rejects a Nothing provider before construction, whereas the Friend constructor passes
    ''' whatever it gets straight to the base.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider) As AddressFormatCountry
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Dim address As New AddressFormatCountry(provider)
      Return address
    End Function

#End Region

#Region "Properties"

    Public Property AddressFormatCountryId As Integer
      Get
        Return _AddressFormatCountryId
      End Get
      Set(value As Integer)
        _AddressFormatCountryId = value
      End Set
    End Property

    Public Property AddressFormatId As Integer
      Get
        Return _AddressFormatId
      End Get
      Set(value As Integer)
        _AddressFormatId = value
      End Set
    End Property

    Public Property CountryId As Integer
      Get
        Return _CountryId
      End Get
      Set(value As Integer)
        _CountryId = value
      End Set
    End Property

    Public Property Active As Boolean
      Get
        Return _Active
      End Get
      Set(value As Boolean)
        _Active = value
      End Set
    End Property
#End Region

#Region "Methods"

#Region "Xml and serialization"
    ''' <summary>
    ''' The base element is built first, then four attributes are added; renaming one here needs the
    ''' matching name changed in FromXml, or round-tripped values come back as whatever GetInteger
    ''' or GetBoolean yield for a missing attribute.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(currentElement, "addressFormatCountryId", AddressFormatCountryId)
      SetAttribute(currentElement, "addressFormatId", AddressFormatId)
      SetAttribute(currentElement, "countryId", CountryId)
      SetAttribute(currentElement, "active", Active)

      Return currentElement

    End Function

    Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As AddressFormatCountry
      ' The tag must match the class name exactly, so an element named AddressFormat throws
      ' ArgumentException here.
      If currentElement.Name <> GetType(AddressFormatCountry).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(AddressFormatCountry).Name, currentElement.Name))
      End If
      Dim addressFormatCountry As New AddressFormatCountry(provider)
      ' Base-class data is filled before this class's own four attributes are read.
      ExtractDataFromXml(currentElement, addressFormatCountry)

      addressFormatCountry.AddressFormatCountryId = GetInteger(currentElement, "addressFormatCountryId")
      addressFormatCountry.AddressFormatId = GetInteger(currentElement, "addressFormatId")
      addressFormatCountry.CountryId = GetInteger(currentElement, "countryId")
      addressFormatCountry.Active = GetBoolean(currentElement, "active")

      Return addressFormatCountry
    End Function

#End Region

#Region "Database operations"

    ''' <summary>
    ''' The returned id overwrites the current one, so a new record gets its store-assigned id and
    ''' later Delete or ToXml calls use it.
    ''' </summary>
    Public Function Save() As Integer
      AddressFormatCountryId = Provider.AddressFormatCountry.Save(Me)
      Return AddressFormatCountryId
    End Function

    Public Overloads Sub Delete()
      Provider.AddressFormatCountry.Delete(AddressFormatCountryId)
    End Sub

    Public Overloads Shared Sub Delete(ByVal provider As Provider, ByVal addressFormatCountryId As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      provider.AddressFormatCountry.Delete(addressFormatCountryId)
    End Sub

    Public Overloads Shared Function LoadById(ByVal provider As Provider, ByVal addressFormatCountryId As Integer) As AddressFormatCountry
      ' For an Integer, Nothing compares as 0, so an id of 0 returns Nothing without checking or
      ' calling the provider, while negative ids still reach the provider.
      If addressFormatCountryId = Nothing Then
        Return Nothing
      End If

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.AddressFormatCountry.LoadById(addressFormatCountryId)
    End Function

    Public Overloads Shared Function LoadByAddressFormat(ByVal provider As Provider, ByVal addressFormatId As Integer) As GartaNiaObjectList(Of AddressFormatCountry)
      ' Zero or negative ids return Nothing rather than an empty list, so callers must test for
      ' Nothing before iterating.
      If addressFormatId <= 0 Then
        Return Nothing
      End If

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.AddressFormatCountry.LoadByAddressFormat(addressFormatId)
    End Function

#End Region

#End Region

  End Class

End Namespace
