' Stands in for the SQL Server database of the GartaNia application server: one small XML file
' that holds the users (each with the salt and scrypt hash of its password), the setting values,
' the nodes of the organisation tree (organisational units, their folders, files and documents,
' written in the element form the client's NodeBase.FromXml reads), and further records by
' element name (document versions, file types, labels ...). What the client saves is written back
' to the same file.
Imports System.IO
Imports System.Text
Imports Org.BouncyCastle.Crypto.Generators

Public Class DataStore

    ' scrypt cost parameters of the stored password hashes.
    Private Const SCRYPT_N As Integer = 16384
    Private Const SCRYPT_R As Integer = 8
    Private Const SCRYPT_P As Integer = 1
    Private Const HASH_LENGTH As Integer = 32

    Private _Document As XDocument
    Public ReadOnly Property FileName As String

    Private Sub New(ByVal fileName As String)
        Me.FileName = fileName
    End Sub

    Public Shared Function Load(ByVal fileName As String) As DataStore
        Dim result As New DataStore(fileName)
        result.Reload()
        Return result
    End Function

    ''' <summary>
    ''' Reads the file again, taking in what was changed in it by hand.
    ''' </summary>
    Public Sub Reload()
        ' Values may hold the control characters the client's log entries are joined with.
        Using reader As Xml.XmlReader = Xml.XmlReader.Create(FileName, New Xml.XmlReaderSettings() With {.CheckCharacters = False})
            _Document = XDocument.Load(reader, LoadOptions.PreserveWhitespace)
        End Using
    End Sub

    Public Sub Save()
        Using writer As Xml.XmlWriter = Xml.XmlWriter.Create(FileName, New Xml.XmlWriterSettings() With {.CheckCharacters = False})
            _Document.Save(writer)
        End Using
    End Sub

    Private Function Section(ByVal name As String) As XElement
        Dim result As XElement = _Document.Root.Element(name)
        If result Is Nothing Then
            result = New XElement(name)
            _Document.Root.Add(result)
        End If
        Return result
    End Function

    ''' <summary>
    ''' An attribute of the &lt;general&gt; element (the server's general data, e.g. its version).
    ''' </summary>
    Public Function General(ByVal name As String) As String
        Return If(CStr(Section("general").Attribute(name)), String.Empty)
    End Function

#Region " Users "

    ''' <summary>
    ''' The account elements: &lt;account salt=".." hash=".."&gt;&lt;User userId=".." account=".." .../&gt;&lt;/account&gt;.
    ''' </summary>
    Private ReadOnly Property Accounts As IEnumerable(Of XElement)
        Get
            Return Section("users").Elements("account")
        End Get
    End Property

    ''' <summary>Every user of the data (without the accounts' password records).</summary>
    Public Function FindUsers() As IEnumerable(Of XElement)
        Return Accounts.Select(Function(a) a.Element("User")).Where(Function(u) u IsNot Nothing)
    End Function

    Public Function FindUser(ByVal attributeName As String, ByVal value As String) As XElement
        Return Accounts.Select(Function(a) a.Element("User")).FirstOrDefault(Function(u) u IsNot Nothing AndAlso String.Equals(CStr(u.Attribute(attributeName)), value, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' The user whose account (and domain, where both name one) matches and whose password hashes
    ''' to the stored hash; Nothing otherwise. An account without a stored hash has no password
    ''' and cannot sign in with one.
    ''' </summary>
    Public Function FindUserByPassword(ByVal account As String, ByVal domain As String, ByVal password As String) As XElement
        For Each accountElement As XElement In Accounts
            Dim user As XElement = accountElement.Element("User")
            If user Is Nothing OrElse Not String.Equals(CStr(user.Attribute("account")), account, StringComparison.OrdinalIgnoreCase) Then Continue For
            ' A user kept without a domain signs in from any domain.
            Dim userDomain As String = If(CStr(user.Attribute("domain")), "")
            If Not String.IsNullOrEmpty(domain) AndAlso userDomain <> "" AndAlso Not String.Equals(userDomain, domain, StringComparison.OrdinalIgnoreCase) Then Continue For
            Dim salt As String = CStr(accountElement.Attribute("salt"))
            Dim hash As String = CStr(accountElement.Attribute("hash"))
            If String.IsNullOrEmpty(salt) OrElse String.IsNullOrEmpty(hash) Then Return Nothing
            If HashPassword(If(password, ""), salt) = hash Then Return user
            Return Nothing
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Stores the user element the client sent in place of the one with its userId; a user with
    ''' userId 0 becomes a new account (without a password) under the next free userId.
    ''' </summary>
    Public Function SaveUser(ByVal user As XElement) As Integer
        Dim userId As Integer = CInt(If(CStr(user.Attribute("userId")), "0"))
        Dim existing As XElement = If(userId > 0, FindUser("userId", userId.ToString()), Nothing)
        If existing IsNot Nothing Then
            existing.ReplaceWith(user)
        Else
            userId = FindUsers().Select(Function(u) CInt(u.Attribute("userId"))).DefaultIfEmpty(0).Max() + 1
            user.SetAttributeValue("userId", userId)
            Section("users").Add(New XElement("account", user))
        End If
        Save()
        Return userId
    End Function

    ''' <summary>
    ''' Gives the user a new salt and stores the hash of password with it. False when no user has
    ''' that account (or id).
    ''' </summary>
    Public Function SetPassword(ByVal accountOrId As String, ByVal password As String) As Boolean
        Dim accountElement As XElement = Accounts.FirstOrDefault(Function(a) a.Element("User") IsNot Nothing AndAlso
                                                                     (String.Equals(CStr(a.Element("User").Attribute("account")), accountOrId, StringComparison.OrdinalIgnoreCase) OrElse
                                                                      CStr(a.Element("User").Attribute("userId")) = accountOrId))
        If accountElement Is Nothing Then Return False
        Dim salt As String = NewSalt()
        ' The password it replaces joins the account's history (the password-history check reads it).
        If accountElement.Attribute("hash") IsNot Nothing Then
            accountElement.Add(New XElement("Previous", New XAttribute("salt", CStr(accountElement.Attribute("salt"))), New XAttribute("hash", CStr(accountElement.Attribute("hash")))))
        End If
        accountElement.SetAttributeValue("salt", salt)
        accountElement.SetAttributeValue("hash", HashPassword(password, salt))
        accountElement.Element("User").SetAttributeValue("hasPassword", "1")
        accountElement.Element("User").SetAttributeValue("passwordLastChanged", DateTime.UtcNow.ToString("u"))
        Save()
        Return True
    End Function

    ''' <summary>
    ''' scrypt over the password followed by the salt, the order in which the server's own user
    ''' provider joins them; the salt is also scrypt's salt.
    ''' </summary>
    ''' <summary>
    ''' Whether the user with userId has password now or had it before (its account's history).
    ''' </summary>
    Public Function WasPasswordUsed(ByVal userId As String, ByVal password As String) As Boolean
        Dim accountElement As XElement = Accounts.FirstOrDefault(Function(a) a.Element("User") IsNot Nothing AndAlso CStr(a.Element("User").Attribute("userId")) = userId)
        If accountElement Is Nothing Then Return False
        Return {accountElement}.Concat(accountElement.Elements("Previous")).Any(
            Function(entry) Not String.IsNullOrEmpty(CStr(entry.Attribute("salt"))) AndAlso HashPassword(If(password, ""), CStr(entry.Attribute("salt"))) = CStr(entry.Attribute("hash")))
    End Function

    Friend Shared Function HashPassword(ByVal password As String, ByVal salt As String) As String
        Dim key As Byte() = SCrypt.Generate(Encoding.UTF8.GetBytes(password & salt), Encoding.UTF8.GetBytes(salt), SCRYPT_N, SCRYPT_R, SCRYPT_P, HASH_LENGTH)
        Return Convert.ToBase64String(key)
    End Function

    ''' <summary>16 random bytes in Base64, the salt of a password.</summary>
    Friend Shared Function NewSalt() As String
        Dim saltBytes(15) As Byte
        Using random As New Security.Cryptography.RNGCryptoServiceProvider()
            random.GetBytes(saltBytes)
        End Using
        Return Convert.ToBase64String(saltBytes)
    End Function

#End Region

#Region " Settings "

    ''' <summary>
    ''' The stored setting values, in the element form of the model's Setting.Value:
    ''' &lt;Value setting="n" value=".." userValue=".." allowUserSetting="0|1"/&gt;.
    ''' </summary>
    Public ReadOnly Property SettingValues As IEnumerable(Of XElement)
        Get
            Return Section("settings").Elements("Value")
        End Get
    End Property

    Public Function FindSetting(ByVal settingId As Integer) As XElement
        Return SettingValues.FirstOrDefault(Function(v) CStr(v.Attribute("setting")) = settingId.ToString())
    End Function

    ''' <summary>
    ''' Stores the value element the client sent in place of the one with the same setting number.
    ''' </summary>
    Public Function SaveSetting(ByVal value As XElement) As Integer
        Dim settingId As Integer = CInt(value.Attribute("setting"))
        Dim existing As XElement = FindSetting(settingId)
        If existing IsNot Nothing Then
            existing.ReplaceWith(value)
        Else
            Section("settings").Add(value)
        End If
        Save()
        Return settingId
    End Function

#End Region

#Region " Tree nodes and records "

    ''' <summary>
    ''' The tree: OU, OUFolder, File, FileFolder and Document elements, each with id, name,
    ''' parent, parentNodeType and nodeType.
    ''' </summary>
    Public ReadOnly Property Nodes As IEnumerable(Of XElement)
        Get
            Return Section("nodes").Elements()
        End Get
    End Property

    ''' <summary>
    ''' Every other record, under its model element name (OrganizationalUnit, File, Document,
    ''' DocumentVersion, FileType, Label ...), keyed by its "id" attribute.
    ''' </summary>
    Public Function Records(ByVal elementName As String) As IEnumerable(Of XElement)
        Return Section("records").Elements(elementName)
    End Function

    Public Function FindRecord(ByVal elementName As String, ByVal attributeName As String, ByVal value As String) As XElement
        Return Records(elementName).FirstOrDefault(Function(r) CStr(r.Attribute(attributeName)) = value)
    End Function

    Public Sub AddRecord(ByVal record As XElement)
        Section("records").Add(record)
        Save()
    End Sub

    ''' <summary>
    ''' Adds a node (a new document ...) to the tree.
    ''' </summary>
    Public Sub AddNode(ByVal node As XElement)
        Section("nodes").Add(node)
        Save()
    End Sub

#End Region

End Class
