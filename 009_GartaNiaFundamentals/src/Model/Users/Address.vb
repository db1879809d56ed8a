' Models a postal address attached to a parent record, which is identified by the TableId and
' RecordId pair. Most properties are plain backing fields. The exceptions are Street, which never
' returns Nothing, and AddressType, which is lazy-loaded through the provider from AddressTypeId;
' the display and validity properties are derived from these fields. XML comes in two shapes:
' ToXml and FromXml keep every field as an attribute, while the version 1.0 "user friendly" form
' moves the free-text fields into child elements. Loading, saving, deleting and type-usage checks
' are delegated to Provider.Address.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Enums

Namespace Model.Users
Public Class Address
    Inherits GartaNiaObject

    ''' <summary>
    ''' Rejects a null provider before construction, because the Friend constructor passes the
    ''' provider to the base class without checking it.
    ''' </summary>
    Public Shared Function Create(ByVal provider As GartaNia.Fundamentals.Model.Provider) As Address
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Return New Address(provider)
    End Function

    ''' <summary>
    ''' Key used by Delete; Save does not write a new id back here, so after saving a new address
    ''' this stays whatever it was set to.
    ''' </summary>
    Private _AddressId As Integer
    Public Property AddressId As Integer
        Get
            Return _AddressId
        End Get
        Set(value As Integer)
            _AddressId = value
        End Set
    End Property

    Private _Street As String
    Public Property Street As String
        Get
            ' Null is turned into an empty string on first read, so AddressDisplay can call Trim
            ' on Street without a null check, and IsValid only has to test for an empty value.
            If _Street Is Nothing Then _Street = String.Empty
            Return _Street
        End Get
        Set(value As String)
            _Street = value
        End Set
    End Property

    ''' <summary>
    ''' This limit and the other MaxLength constants are published for callers; the setters store
    ''' any length they are given.
    ''' </summary>
    Public Const ZipCodeMaxLength As Integer = 20
    Private _ZipCode As String
    Public Property ZipCode As String
        Get
            Return _ZipCode
        End Get
        Set(value As String)
            _ZipCode = value
        End Set
    End Property

    Public Const CityMaxLength As Integer = 50
    Private _City As String
    Public Property City As String
        Get
            Return _City
        End Get
        Set(value As String)
            _City = value
        End Set
    End Property

    Public Const RegionMaxLength As Integer = 50
    Private _Region As String
    Public Property Region As String
        Get
            Return _Region
        End Get
        Set(value As String)
            _Region = value
        End Set
    End Property

    Public Const CountryMaxLength As Integer = 50
    Private _Country As String
    Public Property Country As String
        Get
            Return _Country
        End Get
        Set(value As String)
            _Country = value
        End Set
    End Property

    Private _RecordId As Integer
    Public Property RecordId As Integer
        Get
            Return _RecordId
        End Get
        Set(value As Integer)
            _RecordId = value
        End Set
    End Property
    ''' <summary>
    ''' Together with RecordId, this names the owning record; LoadByParent and
    ''' LoadPrimaryByContactId query by this pair.
    ''' </summary>
    Private _TableId As TableId
    Public Property TableId As TableId
        Get
            Return _TableId
        End Get
        Set(value As TableId)
            _TableId = value
        End Set
    End Property

    ''' <summary>
    ''' Lookup key for the lazy AddressType getter; changing it after AddressType has been read does
    ''' not refresh the cached type object.
    ''' </summary>
    Private _AddressTypeId As Integer
    Public Property AddressTypeId As Integer
        Get
            Return _AddressTypeId
        End Get
        Set(value As Integer)
            _AddressTypeId = value
        End Set
    End Property

    Private _Primary As Boolean
    Public Property [Primary] As Boolean
        Get
            Return _Primary
        End Get
        Set(value As Boolean)
            _Primary = value
        End Set
    End Property

    Private _AddressType As AddressBook.AddressType
    Public Property AddressType As Model.AddressBook.AddressType
        Get
            ' Loads the type on the first read and caches it; if LoadById yields Nothing, the next
            ' read queries the provider again.
            If _AddressType Is Nothing Then
                _AddressType = Me.Provider.AddressType.LoadById(_AddressTypeId)
            End If
            Return _AddressType
        End Get

        Set(value As AddressBook.AddressType)
            _AddressType = value
        End Set
    End Property

    Private _Description As String
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    Public ReadOnly Property TypeName As String
        Get
            ' Reading the property triggers the lazy load before the backing field is used; an
            ' address without a resolvable type gets an empty name rather than a label lookup.
            If AddressType IsNot Nothing Then
                Return Label.GetLabel(Me._AddressType.Name, Me.Provider)
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Builds up to three lines (street, "zip city", country), each prefixed with vbCrLf, so a
    ''' non-empty result starts with a line break. For example, Street " Main St 1 ", ZipCode
    ''' "1000", City "Town" and an empty Country give vbCrLf &amp; "Main St 1" &amp; vbCrLf &amp;
    ''' "1000 Town". When all parts are blank, the result is empty.
    ''' </summary>
    Public ReadOnly Property AddressDisplay As String
        Get
            Dim addressStr As String = String.Empty
            Dim zipCodeStr As String = String.Empty
            Dim countryStr As String = String.Empty


            ' A street entered over several lines is joined with spaces, so it occupies a single
            ' display line.
            addressStr = Street.Trim.Replace(vbCrLf, " ")

            If String.IsNullOrEmpty(ZipCode) = False Then
                zipCodeStr = ZipCode.Trim & " "
            End If
            If String.IsNullOrEmpty(City) = False Then
                zipCodeStr = zipCodeStr & City.Trim
            End If

            ' Removes the trailing space left when there is a zip code but no city: "1000 "
            ' becomes "1000". A city alone, " Town ", becomes "Town".
            zipCodeStr = zipCodeStr.Trim
            If String.IsNullOrEmpty(Country) = False Then
                countryStr = Country.Trim
            End If

            Dim sb As New System.Text.StringBuilder
            If String.IsNullOrEmpty(addressStr) = False Then
                sb.Append(vbCrLf & addressStr)
            End If
            If String.IsNullOrEmpty(zipCodeStr) = False Then
                sb.Append(vbCrLf & zipCodeStr)
            End If
            If String.IsNullOrEmpty(countryStr) = False Then
                sb.Append(vbCrLf & countryStr)
            End If
            Return sb.ToString
        End Get
    End Property

    Public ReadOnly Property SingleLineAddressDisplay As String
        Get
            ' Because AddressDisplay begins with vbCrLf, this result keeps a leading space, for
            ' example " Main St 1 1000 Town".
            Return AddressDisplay.Replace(vbCrLf, " ")
        End Get
    End Property

    ''' <summary>
    ''' Street, City and ZipCode must be non-empty, and a value of only spaces still counts. Region
    ''' and Country are not required.
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
        Get
            If String.IsNullOrEmpty(Street) = False _
                AndAlso String.IsNullOrEmpty(City) = False _
                AndAlso String.IsNullOrEmpty(ZipCode) = False Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Defaults to False when XML read by FromXml has no synced attribute.
    ''' </summary>
    Private _Synced As Boolean
    Public Property Synced As Boolean
        Get
            Return _Synced
        End Get
        Set(value As Boolean)
            _Synced = value
        End Set
    End Property

    ''' <summary>
    ''' Not written to either XML shape, so it is lost on a serialization round trip.
    ''' </summary>
    Private _ApplicationName As String = String.Empty
    Public Property ApplicationName() As String
        Get
            Return _ApplicationName
        End Get
        Set(value As String)
            _ApplicationName = value
        End Set
    End Property

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        ' Opretter altid Address - uanset om den er dirty eller ej. 
        Dim ThisElement As XmlElement = MyBase.ToXml(parentElement)
        ' Writes the fields as attributes on the element created by the base class; TableId is
        ' stored as its integer value so FromXml can cast it back.
        SetAttribute(ThisElement, "addressId", AddressId)
        SetAttribute(ThisElement, "addressTypeId", AddressTypeId)
        SetAttribute(ThisElement, "city", City)
        SetAttribute(ThisElement, "country", Country)
        SetAttribute(ThisElement, "primary", [Primary])
        SetAttribute(ThisElement, "recordId", RecordId)
        SetAttribute(ThisElement, "region", Region)
        SetAttribute(ThisElement, "street", Street)
        SetAttribute(ThisElement, "tableId", CInt(TableId))
        SetAttribute(ThisElement, "zipCode", ZipCode)
        SetAttribute(ThisElement, "description", Description)
        SetAttribute(ThisElement, "synced", Synced)
        ' Reads the backing field rather than the property, so serializing never triggers a
        ' provider lookup; the type is nested only when it was already loaded or assigned.
        If Me._AddressType IsNot Nothing Then
            Me._AddressType.ToXml(ThisElement, "addressType")
        End If

        Return ThisElement
    End Function

    ''' <summary>
    ''' Identifiers and flags stay attributes while the free-text fields become child elements; no
    ''' addressType is written, so objects read back from this form load their type lazily.
    ''' </summary>
    Protected Overrides Function ToUserFriendlyXmlVersion1_0(parentElement As XmlElement) As XmlElement
        ' Opretter altid Address - uanset om den er dirty eller ej. 
        Dim ThisElement As XmlElement = MyBase.ToUserFriendlyXmlVersion1_0(parentElement)
        SetAttribute(ThisElement, "addressId", AddressId)
        SetAttribute(ThisElement, "addressTypeId", AddressTypeId)
        SetAttribute(ThisElement, "recordId", RecordId)
        SetAttribute(ThisElement, "tableId", CInt(TableId))
        SetAttribute(ThisElement, "primary", [Primary])
        SetAttribute(ThisElement, "synced", Synced)

        AddSimpleElement(ThisElement, "city", City)
        AddSimpleElement(ThisElement, "country", Country)
        AddSimpleElement(ThisElement, "region", Region)
        AddSimpleElement(ThisElement, "street", Street)
        AddSimpleElement(ThisElement, "zipCode", ZipCode)
        AddSimpleElement(ThisElement, "description", Description)

        Return ThisElement
    End Function

    Public Shared Function FromXml(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal currentElement As XmlElement) As Address

        ' The element must be named exactly like the class, "Address"; any other tag raises
        ' ArgumentException before any field is read.
        If currentElement.Name <> GetType(Address).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Address).Name, currentElement.Name))

        Dim ret As New Address(provider)

        ret.AddressId = SerializableObject.GetInteger(currentElement, "addressId")
        ret.AddressTypeId = SerializableObject.GetInteger(currentElement, "addressTypeId")
        ret.City = SerializableObject.GetString(currentElement, "city")
        ret.Country = SerializableObject.GetString(currentElement, "country")
        ret.[Primary] = SerializableObject.GetBoolean(currentElement, "primary")
        ret.RecordId = SerializableObject.GetInteger(currentElement, "recordId")
        ret.Region = SerializableObject.GetString(currentElement, "region")
        ret.Street = SerializableObject.GetString(currentElement, "street")
        ' The integer is cast to the enum without a range check, so any stored number is accepted.
        ret.TableId = CType(SerializableObject.GetInteger(currentElement, "tableId"), Enums.TableId)
        ret.ZipCode = SerializableObject.GetString(currentElement, "zipCode")
        ret.Description = SerializableObject.GetString(currentElement, "description")

        ' Older XML without a synced attribute is read as not synced instead of being passed to
        ' GetBoolean.
        If currentElement.HasAttribute("synced") Then
            ret.Synced = SerializableObject.GetBoolean(currentElement, "synced")
        Else
            ret.Synced = False
        End If


        If currentElement("addressType") IsNot Nothing Then
            ' The indexer finds the first child element named addressType; storing it in the
            ' backing field means the lazy getter will not query the provider later.
            ret._AddressType = GartaNia.Fundamentals.Model.AddressBook.AddressType.FromXml(provider, currentElement, "addressType")
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Scans the children of parentElement for the first node called name and treats that node's
    ''' first child as the Address element. It returns at the first match that has a child, and
    ''' returns Nothing when none matches. Unlike the other overload, it does not check the inner
    ''' element's tag name.
    ''' </summary>
    Public Shared Function FromXml(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal parentElement As XmlElement, ByVal name As String) As Address
        If parentElement.HasChildNodes Then
            For Each Node As XmlNode In parentElement.ChildNodes
                If Node.Name = name Then
                    Dim currentElement = TryCast(Node, XmlElement)
                    If currentElement IsNot Nothing Then
                        If currentElement.FirstChild IsNot Nothing Then
                            Dim addressElement As XmlElement = TryCast(currentElement.FirstChild, XmlElement)

                            Dim ret As New Address(provider)

                            ret.AddressId = SerializableObject.GetInteger(addressElement, "addressId")
                            ret.AddressTypeId = SerializableObject.GetInteger(addressElement, "addressTypeId")
                            ret.City = SerializableObject.GetString(addressElement, "city")
                            ret.Country = SerializableObject.GetString(addressElement, "country")
                            ret.[Primary] = SerializableObject.GetBoolean(addressElement, "primary")
                            ret.RecordId = SerializableObject.GetInteger(addressElement, "recordId")
                            ret.Region = SerializableObject.GetString(addressElement, "region")
                            ret.Street = SerializableObject.GetString(addressElement, "street")
                            ret.TableId = CType(SerializableObject.GetInteger(addressElement, "tableId"), Enums.TableId)
                            ret.ZipCode = SerializableObject.GetString(addressElement, "zipCode")
                            ret.Description = SerializableObject.GetString(addressElement, "description")

                            If addressElement.HasAttribute("synced") Then
                                ret.Synced = SerializableObject.GetBoolean(addressElement, "synced")
                            Else
                                ret.Synced = False
                            End If

                            If addressElement("addressType") IsNot Nothing Then
                                ret._AddressType = GartaNia.Fundamentals.Model.AddressBook.AddressType.FromXml(provider, addressElement, "addressType")
                            End If

                            Return ret
                        End If
                    End If
                End If
            Next
        End If
        Return Nothing
    End Function

    Public Shared Function FromUserFriendlyXml(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal currentElement As XmlElement, ByVal version As String) As Address

        Dim ret As Address

        ' Only "1.0" is understood; any other version string raises NotImplementedException.
        Select Case version
            Case "1.0"
                ret = FromUserFriendlyXmlVersion1_0(provider, currentElement)
            Case Else
                Throw New NotImplementedException("Parsing is not implemented for type """ & GetType(Address).Name & """ in  version " & version)
        End Select

        Return ret

    End Function

    Protected Shared Function FromUserFriendlyXmlVersion1_0(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal currentElement As XmlElement) As Address

        If currentElement.Name <> GetType(Address).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Address).Name, currentElement.Name))

        Dim ret As New Address(provider)

        ret.AddressId = SerializableObject.GetInteger(currentElement, "addressId")
        ret.AddressTypeId = SerializableObject.GetInteger(currentElement, "addressTypeId")
        ' Text fields are read from child elements; the indexer yields Nothing when a child is
        ' missing, and that Nothing is passed on to GetString.
        ret.City = SerializableObject.GetString(currentElement("city"))
        ret.Country = SerializableObject.GetString(currentElement("country"))
        ret.[Primary] = SerializableObject.GetBoolean(currentElement, "primary")
        ret.RecordId = SerializableObject.GetInteger(currentElement, "recordId")
        ret.Region = SerializableObject.GetString(currentElement("region"))
        ret.Street = SerializableObject.GetString(currentElement("street"))
        ret.TableId = CType(SerializableObject.GetInteger(currentElement, "tableId"), Enums.TableId)
        ret.ZipCode = SerializableObject.GetString(currentElement("zipCode"))
        ret.Description = SerializableObject.GetString(currentElement("description"))

        ' Unlike FromXml, the synced attribute is read without first checking that it exists.
        ret.Synced = SerializableObject.GetBoolean(currentElement, "synced")

        Return ret
    End Function

    ''' <summary>
    ''' Required override; an Address keeps no state that needs refreshing.
    ''' </summary>
    Public Overrides Sub Reload()
        ' Methods does nothing for this class/object.
    End Sub

    Public Shared Function LoadByParent(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal tableId As TableId, ByVal recordId As Integer) As GartaNiaObjectList(Of Address)
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        ' A non-positive record id returns Nothing rather than an empty list, so callers must
        ' check for Nothing.
        If recordId <= 0 Then Return Nothing

        Return provider.Address.LoadByParent(tableId, recordId)
    End Function

    Public Sub Save()
        ' Passes 0 for the two trailing arguments; the provider's return value is not used.
        Me.Provider.Address.Save(Me, 0, 0)
    End Sub

    Public Sub Delete()
        ' Deletes by the stored id, so AddressId must hold the persisted key.
        Me.Provider.Address.Delete(Me._AddressId, 0, 0)
    End Sub

    ''' <summary>
    ''' Checks if any addresss exist with this type.
    ''' </summary>
    Public Shared Function ExistByType(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal addressTypeId As Integer) As Boolean
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

        Return provider.Address.ExistByType(addressTypeId)
    End Function

    ''' <summary>
    ''' Returns the primary Address for the selected RecordId (ContactId, CompanyId, ProjectId).
    ''' </summary>
    ''' <param name="provider">Provider object used to create DAL connection.</param>
    ''' <param name="recordId">Id of the record.</param>
    ''' <param name="tableId">One of the enumerations used to seperate company data from project detail data.</param>
    ''' <returns>Address or nothing if not found.</returns>
    Public Shared Function LoadPrimaryByContactId(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal recordId As Integer, ByVal tableId As TableId) As Address
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        ' Same guard as LoadByParent: a non-positive record id means "not found" without querying
        ' the provider.
        If recordId <= 0 Then Return Nothing

        Return provider.Address.LoadPrimaryByContactId(recordId, tableId)
    End Function


    ''' <summary>
    ''' Friend visibility means code outside the assembly obtains instances through Create, the
    ''' FromXml overloads or provider loads.
    ''' </summary>
    Friend Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
        MyBase.New(provider)
    End Sub

End Class
End Namespace
