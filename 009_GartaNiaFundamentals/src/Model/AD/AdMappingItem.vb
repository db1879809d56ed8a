' Models one row of the table that links an Active Directory attribute (AdField) to a local column
' reference (DnField), with Enabled and Primary flags and an AdMappingId. Rows come from Create,
' are loaded and saved by delegating to the provider's AdMappingItem accessor, and are written to
' or read from XML attributes whose names match between ToXml and FromXml. The readable label is
' never stored, because AdLabel asks AdFieldEnum on each read. Two shared helpers give the
' built-in default mapping, and AdMappingItemComparer treats rows as equal by attribute name,
' ignoring case.
Namespace Model.AD
    ''' <summary>
    ''' Represents a line in the Active Directory mapping table
    ''' </summary>
    Public Class AdMappingItem
        Inherits GartaNiaObject
        ''' <summary>
        ''' Length limits for AdField and DnField exposed to callers; the setters in this class do
        ''' not apply them.
        ''' </summary>
        Public Const ADFIELD_MAX_LENGTH As Integer = 255
        Public Const DNFIELD_MAX_LENGTH As Integer = 255
        Private _AdMappingId As Integer
        Private _AdField As String
        Private _DnField As String
        Private _Enabled As Boolean
        Private _Primary As Boolean

        ''' <summary>
        ''' Declared Friend, so code outside the assembly must go through Create, which rejects a
        ''' null provider before calling this constructor.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As AdMappingItem
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return New AdMappingItem(provider)
            End If
        End Function

        ''' <summary>
        ''' Sets AdField and DnField through the properties after construction; the names are not
        ''' checked, so empty or Nothing values are kept as given (GetAdFieldFullList passes an
        ''' empty DnField).
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider, _
              ByVal adFieldName As String, ByVal dnFieldName As String) As AdMappingItem

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return New AdMappingItem(provider) With {.AdField = adFieldName, .DnField = dnFieldName}
            End If
        End Function

        Public Property AdMappingId() As Integer
            Get
                Return _AdMappingId
            End Get
            Set(ByVal value As Integer)
                _AdMappingId = value
            End Set
        End Property

        Public Property AdField() As String
            Get
                Return _AdField
            End Get
            Set(ByVal value As String)
                _AdField = value
            End Set
        End Property

        Public Property DnField() As String
            Get
                Return _DnField
            End Get
            Set(ByVal value As String)
                _DnField = value
            End Set
        End Property


        Public Property Enabled() As Boolean
            Get
                Return _Enabled
            End Get
            Set(ByVal value As Boolean)
                _Enabled = value
            End Set
        End Property

        Public Property Primary() As Boolean
            Get
                Return _Primary
            End Get
            Set(ByVal value As Boolean)
                _Primary = value
            End Set
        End Property
        ''' <summary>
        ''' Computed on every read from AdField via AdFieldEnum.GetAdLabelForField, so it follows
        ''' any change to AdField; for example AdField "l" gives "City", an unknown name gives an
        ''' empty string, and Nothing throws.
        ''' </summary>
        Public ReadOnly Property AdLabel() As String
            Get
                Return AdFieldEnum.GetAdLabelForField(AdField)

            End Get

        End Property

        ''' <summary>
        ''' Checks the provider first, then returns whatever list the provider's AdMappingItem
        ''' accessor loads.
        ''' </summary>
        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of AdMappingItem)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.AdMappingItem.LoadAll()
            End If
        End Function

        ''' <summary>
        ''' Uses the inherited Provider property; when it is Nothing an ArgumentNullException named
        ''' "provider" is thrown before anything is saved.
        ''' </summary>
        Public Sub Save()
            If Provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Provider.AdMappingItem.Save(Me)
            End If
        End Sub

        ''' <summary>
        ''' Reads the five attributes written by ToXml and assigns the private fields directly in
        ''' the initializer, bypassing the setters; the element's tag name is not checked here.
        ''' </summary>
        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As AdMappingItem
            Return New AdMappingItem(provider) With {._AdMappingId = SerializableObject.GetInteger(currentElement, "adMappingId"), _
                        ._AdField = SerializableObject.GetString(currentElement, "adField"), _
                        ._DnField = SerializableObject.GetString(currentElement, "dnField"), _
                        ._Enabled = SerializableObject.GetBoolean(currentElement, "enabled"), _
                        ._Primary = SerializableObject.GetBoolean(currentElement, "primary")}
        End Function


        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            ' The base call supplies the element to fill; the attributes added next use the same
            ' names FromXml reads, so a row survives a round trip.
            Dim retval As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(retval, "adMappingId", _AdMappingId)
            SetAttribute(retval, "adField", _AdField)
            SetAttribute(retval, "dnField", _DnField)
            SetAttribute(retval, "enabled", _Enabled)
            SetAttribute(retval, "primary", _Primary)

            Return retval
        End Function

        ''' <summary>
        ''' Empty override: reloading leaves the row unchanged.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

        ''' <summary>
        ''' Gives the suggested DnField for one attribute, or String.Empty when there is none.
        ''' Select Case compares the raw string without lowercasing, so under the default binary
        ''' comparison "GivenName" finds nothing while "givenName" returns "tblUser.FirstName".
        ''' </summary>
        Public Shared Function GetDefaultMappingForField(ByVal AdField As String) As String
            Dim retval As String

            Select Case AdField
                Case "givenName"
                    retval = "tblUser.FirstName"
                Case "initials"
                    retval = "tblUser.Initials"
                Case "sn"
                    retval = "tblUser.LastName"
                Case "displayName"
                    retval = "tblUser.UserName"
                Case "description"
                    retval = "tblUser.Description"
                Case "physicalDeliveryOfficeName"
                    retval = "tblUser.Office"
                ' Numbered table names separate the phone rows: telephoneNumber uses tblPhone1,
                ' facsimileTelephoneNumber tblPhone2, homePhone tblPhone3 and mobile tblPhone4.
                Case "telephoneNumber"
                    retval = "tblPhone1.PhoneNumber"
                Case "mail"
                    retval = "tblEmailAddress1.Email"
                Case "wWWHomePage"
                    retval = "tblUser.WebPage"
                Case "streetAddress"
                    retval = "tblAddress1.Street"
                Case "l"
                    retval = "tblAddress1.City"
                Case "st"
                    retval = "tblAddress1.Region"
                Case "postalCode"
                    retval = "tblAddress1.ZipCode"
                Case "co"
                    retval = "tblAddress1.Country"
                Case "homePhone"
                    retval = "tblPhone3.PhoneNumber"
                Case "mobile"
                    retval = "tblPhone4.PhoneNumber"
                Case "facsimileTelephoneNumber"
                    retval = "tblPhone2.PhoneNumber"
                Case "department"
                    retval = "tblUser.Department"
                Case "company"
                    retval = "tblUser.Company"
                Case "Title"
                    retval = "tblUser.Title"
                Case "distinguishedName"
                    retval = "tblUser.DistinguishedName"
                Case Else
                    retval = String.Empty
            End Select

            Return retval
        End Function

        ''' <summary>
        ''' Returns a new list of the same 21 attributes, in the same order as
        ''' GetDefaultMappingForField, but its DnField strings use unnumbered table names, so all
        ''' four phone attributes map to tblPhone.PhoneNumber and the address attributes to
        ''' tblAddress. A Nothing provider makes the first Create call throw ArgumentNullException.
        ''' </summary>
        Public Shared Function GetDefaultMapping(ByVal provider As Provider) As GartaNiaObjectList(Of AdMappingItem)

            Dim AdMapping As New GartaNiaObjectList(Of AdMappingItem)

            AdMapping.Add(Create(provider, "givenName", "tblUser.FirstName"))
            AdMapping.Add(Create(provider, "initials", "tblUser.Initials"))
            AdMapping.Add(Create(provider, "sn", "tblUser.LastName"))
            AdMapping.Add(Create(provider, "displayName", "tblUser.UserName"))
            AdMapping.Add(Create(provider, "description", "tblUser.Description"))
            AdMapping.Add(Create(provider, "physicalDeliveryOfficeName", "tblUser.Office"))
            AdMapping.Add(Create(provider, "telephoneNumber", "tblPhone.PhoneNumber"))
            AdMapping.Add(Create(provider, "mail", "tblEmailAddress.Email"))
            AdMapping.Add(Create(provider, "wWWHomePage", "tblUser.WebPage"))
            AdMapping.Add(Create(provider, "streetAddress", "tblAddress.Street"))
            AdMapping.Add(Create(provider, "l", "tblAddress.City"))
            AdMapping.Add(Create(provider, "st", "tblAddress.Region"))
            AdMapping.Add(Create(provider, "postalCode", "tblAddress.ZipCode"))
            AdMapping.Add(Create(provider, "co", "tblAddress.Country"))
            AdMapping.Add(Create(provider, "homePhone", "tblPhone.PhoneNumber"))
            AdMapping.Add(Create(provider, "mobile", "tblPhone.PhoneNumber"))
            AdMapping.Add(Create(provider, "facsimileTelephoneNumber", "tblPhone.PhoneNumber"))
            AdMapping.Add(Create(provider, "department", "tblUser.Department"))
            AdMapping.Add(Create(provider, "company", "tblUser.Company"))
            AdMapping.Add(Create(provider, "Title", "tblUser.Title"))
            AdMapping.Add(Create(provider, "distinguishedName", "tblUser.DistinguishedName"))

            Return AdMapping
        End Function

    End Class
End Namespace

Namespace Model.AD


    ''' <summary>
    ''' Equality for mapping rows compares both AdField values and their labels, ignoring case;
    ''' because AdLabel is derived from the lowercased AdField, "Mail" and "mail" both give the
    ''' label "Mail" and count as equal. Suited to LINQ Distinct or a HashSet of rows.
    ''' </summary>
    Public Class AdMappingItemComparer
        Implements IEqualityComparer(Of AdMappingItem)

        Public Overloads Function Equals(ByVal x As AdMappingItem, ByVal y As AdMappingItem) As Boolean Implements IEqualityComparer(Of AdMappingItem).Equals
            Return (x.AdField.ToLower = y.AdField.ToLower AndAlso x.AdLabel.ToLower = y.AdLabel.ToLower)
        End Function

        ''' <summary>
        ''' Hashes the lowercased AdField, so rows that Equals treats as equal always land on the
        ''' same hash. Passing Nothing as obj, or a row whose AdField is Nothing, throws
        ''' NullReferenceException, just as Equals does.
        ''' </summary>
        Public Overloads Function GetHashCode(ByVal obj As AdMappingItem) As Integer Implements IEqualityComparer(Of AdMappingItem).GetHashCode
            Return obj.AdField.ToLower.GetHashCode()
        End Function
    End Class
End Namespace
