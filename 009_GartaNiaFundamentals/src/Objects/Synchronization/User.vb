' Extends the base user with address, contact, manager SID and error fields for synchronization.
' UserArrayList turns a root/users/user XML document into users and back again. Each user element
' carries one attribute per property; FromXmlDocument reads them by name and ToXmlDocument writes
' the same names, so the two must stay aligned. The list's SynchronizeSource comes from the root
' element and is stamped onto every user it loads. Both directions refuse a source of 0.
Namespace Objects.Synchronization

    Public Class User
        Inherits GartaNia.Fundamentals.Objects.User

        ' adress
        Private _Street As String
        Private _City As String
        Private _Zip As String
        Private _StateProvince As String
        Private _Country As String
        Private _Office As String
        ' contact
        Private _Email As String
        Private _Phone As String
        Private _PhoneHome As String ' telephoneHome
        Private _PhoneMobile As String ' mobile
        Private _PhoneFax As String ' facsimiletelephoneNumber
        ''' <summary>
        ''' Error text for the user; the XML conversion in this file neither reads nor writes it.
        ''' </summary>
        Private _Error As String
        ''' <summary>
        ''' SID of the user's manager, carried through the "managersid" attribute.
        ''' </summary>
        Private _managerSid As String

        ''' <summary>
        ''' If the base class has a member of the same name, a value set through a base User
        ''' reference goes there and not to this field. ToXmlDocument reads this field through the
        ''' derived type, and the same applies to every Shadows property here.
        ''' </summary>
        Public Shadows Property Street() As String
            Get
                Return _Street
            End Get
            Set(ByVal Value As String)
                _Street = Value
            End Set
        End Property
        Public Shadows Property City() As String
            Get
                Return _City
            End Get
            Set(ByVal Value As String)
                _City = Value
            End Set
        End Property
        Public Shadows Property Zip() As String
            Get
                Return _Zip
            End Get
            Set(ByVal Value As String)
                _Zip = Value
            End Set
        End Property
        Public Shadows Property StateProvince() As String
            Get
                Return _StateProvince
            End Get
            Set(ByVal Value As String)
                _StateProvince = Value
            End Set
        End Property
        Public Shadows Property Country() As String
            Get
                Return _Country
            End Get
            Set(ByVal Value As String)
                _Country = Value
            End Set
        End Property
        Public Shadows Property Office() As String
            Get
                Return _Office
            End Get
            Set(ByVal Value As String)
                _Office = Value
            End Set
        End Property
        Public Shadows Property Email() As String
            Get
                Return _Email
            End Get
            Set(ByVal Value As String)
                _Email = Value
            End Set
        End Property
        Public Shadows Property Phone() As String
            Get
                Return _Phone
            End Get
            Set(ByVal Value As String)
                _Phone = Value
            End Set
        End Property
        Public Shadows Property PhoneHome() As String
            Get
                Return _PhoneHome
            End Get
            Set(ByVal Value As String)
                _PhoneHome = Value
            End Set
        End Property
        Public Shadows Property PhoneMobile() As String
            Get
                Return _PhoneMobile
            End Get
            Set(ByVal Value As String)
                _PhoneMobile = Value
            End Set
        End Property
        Public Shadows Property PhoneFax() As String
            Get
                Return _PhoneFax
            End Get
            Set(ByVal Value As String)
                _PhoneFax = Value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
        End Sub
        Public Property ManagerSid() As String
            Get
                Return _managerSid
            End Get
            Set(ByVal Value As String)
                _managerSid = Value
            End Set
        End Property

        ''' <summary>
        ''' The name is bracketed because Error is a Visual Basic keyword.
        ''' </summary>
        Public Shadows Property [Error]() As String
            Get
                Return _Error
            End Get
            Set(ByVal Value As String)
                _Error = Value
            End Set
        End Property
    End Class

    Public Class UserArrayList
        Inherits Objects.BindingListBase(Of User)

        Private _synchronizeSource As Enums.SynchronizeSource

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal xmlDocument As Xml.XmlDocument)
            Me.New()
            ' The document is parsed during construction, so an unusable document makes the
            ' constructor throw.
            Me.FromXmlDocument(xmlDocument)
        End Sub

        Public Sub New(ByVal synchronizeSource As Enums.SynchronizeSource)
            Me.New()
            _synchronizeSource = synchronizeSource
        End Sub
        Public Property SynchronizeSource() As Enums.SynchronizeSource
            Get
                Return _synchronizeSource
            End Get
            Set(ByVal value As Enums.SynchronizeSource)
                _synchronizeSource = value
            End Set
        End Property

        Public Sub FromXmlDocument(XmlDocument As Xml.XmlDocument)
            Try
                ' A missing root or attribute, or text that cannot become the enum, ends in the
                ' Catch and falls back to NoSyncronized.
                Me.SynchronizeSource = XmlDocument.SelectSingleNode("/root").Attributes("synchronizesource").Value
            Catch ex As Exception
                Me.SynchronizeSource = Enums.SynchronizeSource.NoSyncronized
            End Try
            ' A source of 0 stops the load before any user is read.
            If Me.SynchronizeSource = 0 Then Throw New Exception("synchronizesource is not supplied. Cannot synchronize.")
            Dim node As Xml.XmlNode, usr As User
            ' Users are appended to whatever the list already holds.
            For Each node In XmlDocument.SelectNodes("/root/users/user")
                usr = New User
                ' Every attribute read below must be present. For a missing one, Attributes
                ' returns Nothing and .Value throws, ending the load with the earlier users
                ' already added.
                usr.Account = node.Attributes("account").Value
                usr.UserName = node.Attributes("displayname").Value
                usr.Domain = node.Attributes("domain").Value
                usr.HomeDirectory = node.Attributes("homeDirectory").Value
                ' The attribute text is converted implicitly to the Language property's type;
                ' ToXmlDocument writes it back as an integer.
                usr.Language = node.Attributes("language").Value
                usr.FirstName = node.Attributes("firstname").Value
                usr.LastName = node.Attributes("lastname").Value
                usr.Initials = node.Attributes("initials").Value
                usr.Description = node.Attributes("description").Value
                usr.Office = node.Attributes("office").Value
                usr.Email = node.Attributes("email").Value
                usr.WebPage = node.Attributes("webpage").Value
                usr.Title = node.Attributes("title").Value
                usr.Department = node.Attributes("department").Value
                usr.Company = node.Attributes("company").Value
                usr.ManagerSid = node.Attributes("managersid").Value
                usr.Phone = node.Attributes("phone").Value
                usr.PhoneHome = node.Attributes("phonehome").Value
                usr.PhoneMobile = node.Attributes("phonemobile").Value
                usr.PhoneFax = node.Attributes("phonefax").Value
                usr.Street = node.Attributes("street").Value
                usr.POBox = node.Attributes("pobox").Value
                usr.City = node.Attributes("city").Value
                usr.StateProvince = node.Attributes("stateprovince").Value
                usr.Zip = node.Attributes("zip").Value
                usr.Country = node.Attributes("country").Value
                ' The per-user "synchronizesource" attribute that ToXmlDocument writes is not read
                ' here; every loaded user takes the list's value instead.
                usr.SynchronizeSource = Me.SynchronizeSource
                usr.Sid = node.Attributes("sid").Value
                usr.DistinguishedName = node.Attributes("distinguishedname").Value
                ' The text goes through CInt, so numeric text such as "0" or "1" is accepted,
                ' while non-numeric text throws.
                usr.Disabled = CInt(node.Attributes("disabled").Value)
                usr.Hidden = CInt(node.Attributes("hidden").Value)

                ' A user is kept only if at least one of account, domain, display name, first name
                ' or last name is non-empty; an element with all five empty is skipped silently.
                If usr.Account.Length <> 0 OrElse usr.Domain.Length <> 0 OrElse usr.UserName.Length <> 0 OrElse usr.FirstName.Length <> 0 OrElse usr.LastName.Length <> 0 Then
                    ' An empty display name is built from first and last name and then trimmed, so
                    ' first "" and last "B" give "B" rather than " B".
                    If usr.UserName.Length = 0 Then usr.UserName = (usr.FirstName & " " & usr.LastName).Trim
                    Me.Add(usr)
                End If
            Next node
        End Sub

        Public Function ToXmlDocument() As System.Xml.XmlDocument
            ' This check runs before any document is built, so a list that was never given a
            ' source cannot be exported.
            If Me.SynchronizeSource = 0 Then Throw New Exception("synzronizesource is not supplied. Cannot create xml document.")
            Dim xmlDocument As New System.Xml.XmlDocument
            xmlDocument.AppendChild(xmlDocument.CreateXmlDeclaration("1.0", "utf-8", ""))
            Dim rootElement As System.Xml.XmlElement = xmlDocument.CreateElement("root")
            rootElement.SetAttribute("synchronizesource", CInt(Me.SynchronizeSource).ToString)
            xmlDocument.AppendChild(rootElement)

            Dim usersElement As System.Xml.XmlElement = xmlDocument.CreateElement("users")
            rootElement.AppendChild(usersElement)
            Dim usr As User
            For Each usr In Me
                Dim usrElement As System.Xml.XmlElement = xmlDocument.CreateElement("user")
                usersElement.AppendChild(usrElement)
                usrElement.SetAttribute("account", usr.Account)
                usrElement.SetAttribute("displayname", usr.UserName)
                usrElement.SetAttribute("domain", usr.Domain)
                usrElement.SetAttribute("homeDirectory", usr.HomeDirectory)
                usrElement.SetAttribute("language", CInt(usr.Language).ToString)
                usrElement.SetAttribute("firstname", usr.FirstName)
                usrElement.SetAttribute("lastname", usr.LastName)
                usrElement.SetAttribute("initials", usr.Initials)
                usrElement.SetAttribute("description", usr.Description)
                usrElement.SetAttribute("office", usr.Office)
                usrElement.SetAttribute("email", usr.Email)
                usrElement.SetAttribute("webpage", usr.WebPage)
                usrElement.SetAttribute("title", usr.Title)
                usrElement.SetAttribute("department", usr.Department)
                usrElement.SetAttribute("company", usr.Company)
                usrElement.SetAttribute("managersid", usr.ManagerSid)
                usrElement.SetAttribute("phone", usr.Phone)
                usrElement.SetAttribute("phonehome", usr.PhoneHome)
                usrElement.SetAttribute("phonemobile", usr.PhoneMobile)
                usrElement.SetAttribute("phonefax", usr.PhoneFax)
                usrElement.SetAttribute("street", usr.Street)
                usrElement.SetAttribute("pobox", usr.POBox)
                usrElement.SetAttribute("city", usr.City)
                usrElement.SetAttribute("stateprovince", usr.StateProvince)
                usrElement.SetAttribute("zip", usr.Zip)
                usrElement.SetAttribute("country", usr.Country)
                ' Each user gets the list's source here, not the user's own SynchronizeSource.
                usrElement.SetAttribute("synchronizesource", CInt(Me.SynchronizeSource).ToString)
                usrElement.SetAttribute("sid", usr.Sid)
                usrElement.SetAttribute("distinguishedname", usr.DistinguishedName)
                ' If Disabled is a Boolean, CInt(True) is -1 in VB, so Math.Abs writes True as 1
                ' and False as 0. FromXmlDocument reads these values back through CInt.
                usrElement.SetAttribute("disabled", Math.Abs(CInt(usr.Disabled)).ToString)
                usrElement.SetAttribute("hidden", Math.Abs(CInt(usr.Hidden)).ToString)
            Next
            Return xmlDocument
        End Function

    End Class


End Namespace
