
Namespace Model.AddressBook
    ''' <summary>
    ''' TelleRaAddressBook record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class TelleRaAddressBook
        Inherits GartaNiaObject

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property AccountNumber As String
        Public Property Name As String
        Public Property Address As String
        Public Property ZipCode As String
        Public Property City As String
        Public Property Telephone As String
        Public Property Telefax As String
        Public Property Homepage As String
        Public Property Country As String
        Public Property KOB As String
        Public Property Email As String
        Public Property Createdby As String
        Public Property ProjectManager As String
        Public Property Created As Date?
        Public Property LastEdited As Date?
        Public Property CellularPhone As String
        ''' <summary>The note and title saved with the record; never Nothing.</summary>
        Public Property Note As String = String.Empty
        Public Property Title As String = String.Empty
        ''' <summary>The dates as OLE Automation day counts, as the older import files hold them.</summary>
        Public Property CreatedAsDouble As Double
        Public Property LastEditedAsDouble As Double
        ''' <summary>The keywords (taxonomy items) the record is linked to.</summary>
        Public Property KeywordItems As New GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)
        Public Property RefAccountNumber As String

        Public Shared Function Create(ByVal provider As Provider) As TelleRaAddressBook
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New TelleRaAddressBook(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "accountNumber", AccountNumber)
            SetAttribute(element, "name", Name)
            SetAttribute(element, "address", Address)
            SetAttribute(element, "zipCode", ZipCode)
            SetAttribute(element, "city", City)
            SetAttribute(element, "telephone", Telephone)
            SetAttribute(element, "telefax", Telefax)
            SetAttribute(element, "homepage", Homepage)
            SetAttribute(element, "country", Country)
            SetAttribute(element, "kOB", KOB)
            SetAttribute(element, "email", Email)
            SetAttribute(element, "createdby", Createdby)
            SetAttribute(element, "projectManager", ProjectManager)
            SetAttribute(element, "created", Created)
            SetAttribute(element, "lastEdited", LastEdited)
            SetAttribute(element, "cellularPhone", CellularPhone)
            SetAttribute(element, "refAccountNumber", RefAccountNumber)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As TelleRaAddressBook
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New TelleRaAddressBook(provider)
            result.AccountNumber = GetString(currentElement, "accountNumber")
            result.Name = GetString(currentElement, "name")
            result.Address = GetString(currentElement, "address")
            result.ZipCode = GetString(currentElement, "zipCode")
            result.City = GetString(currentElement, "city")
            result.Telephone = GetString(currentElement, "telephone")
            result.Telefax = GetString(currentElement, "telefax")
            result.Homepage = GetString(currentElement, "homepage")
            result.Country = GetString(currentElement, "country")
            result.KOB = GetString(currentElement, "kOB")
            result.Email = GetString(currentElement, "email")
            result.Createdby = GetString(currentElement, "createdby")
            result.ProjectManager = GetString(currentElement, "projectManager")
            result.Created = GetDate(currentElement, "created")
            result.LastEdited = GetDate(currentElement, "lastEdited")
            result.CellularPhone = GetString(currentElement, "cellularPhone")
            result.RefAccountNumber = GetString(currentElement, "refAccountNumber")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As TelleRaAddressBook
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As TelleRaAddressBook
            Return FromXml(provider, currentElement)
        End Function

    End Class
End Namespace
