' Describes one external publishing site, either SharePoint or FTP according to Type, with its
' target URL, credentials, output format, naming template, position and permitted users and
' groups. Most shared methods check the provider for Nothing and then delegate save, load, delete,
' reorder and name checks to provider.ExternalPublishSite. ValidateTargetSiteUrl checks a URL in
' two steps, first its shape and then its protocol for the site type. ResolvePublishAsName builds
' the file name a document is published under. ToXml and FromXml round-trip every field, with the
' password encrypted on write and decrypted on read through LicenseManager.Installation. The
' permission list is loaded lazily and cached until ResetPermissionList clears it.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports GartaNia.Fundamentals.Model

#If GartaNia_Core = True Then
  Imports Gartania.Licensing.Base
#End If

Namespace Model.ExternalPublish
  <CLSCompliant(True)> _
  Public Class ExternalPublishSite
    Inherits GartaNiaObject

#Region "Private member variables"
    Private _ExternalPublishSiteId As Integer
    ''' <summary>
    ''' The MaxLength constants are public limits for callers; no setter in this class enforces
    ''' them.
    ''' </summary>
    Public Const NameMaxLength As Integer = 100
    Private _Name As String
    Private _Type As ExternalPublishSiteType
    Public Const TargetSiteUrlMaxLength As Integer = 255
    Private _TargetSiteUrl As String
    Public Const GraphAPIClientIDMaxLength As Integer = 50
    ''' <summary>
    ''' Starts as "" while the other string fields start as Nothing, so GraphAPIClientID is non-null
    ''' on a fresh instance.
    ''' </summary>
    Private _GraphAPIClientID As String = ""
    Public Const PublishAsNameMaxLength As Integer = 255
    Private _PublishAsName As String
    Public Const UserNameMaxLength As Integer = 100
    Private _UserName As String
    Public Const PasswordMaxLength As Integer = 50
    ''' <summary>
    ''' A separate, larger limit applies to the encrypted password form that ToXml writes.
    ''' </summary>
    Public Const PasswordEncryptedMaxLength As Integer = 350
    Private _Password As String
    Private _Position As Integer

    ''' <summary>
    ''' Despite its name this holds a PublishType, which can be any of four formats; the default is
    ''' Original (0).
    ''' </summary>
    Private _PublishAsPdf As PublishType
    Private _UserNames As String
    Private _UserGroups As String
    ''' <summary>
    ''' Nothing means the list has not been loaded yet; see PermissionsList.
    ''' </summary>
    Private _PermissionsList As GartaNiaObjectList(Of Permission.Permission)

    Public Const FixedPathMaxLength As Integer = 255

    Private _FixedPath As String

#End Region


#Region "Regex"
    Private Shared ReadOnly TargetSiteUrlValidationRegex As New Regex("^(?<Protocol>[a-zA-Z]+):\/\/(?<Domain>[a-zA-Z0-9][a-zA-Z0-9\-_.:@]*)([\/\?][\w\.?=%&=\-@/$,]*)?$", RegexOptions.Compiled)
    Private Shared ReadOnly FtpSiteUrlValidationRegex As New Regex("^(?<Protocol>[a-zA-Z]+):\/\/(?<Domain>[a-zA-Z0-9][a-zA-Z0-9\-_.:@]*)([\/\?][\w\ \.?=%&=\-@/$,]*)?$", RegexOptions.Compiled)

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Private, so instances come only from Create or FromXml.
    ''' </summary>
    Private Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Sub Reload()
    End Sub
#End Region

#Region "Factory, Load and Save methods"
    Public Shared Function Create(provider As Provider) As ExternalPublishSite
      If provider Is Nothing Then
        Throw (New ArgumentNullException("provider"))
      End If
      Return New ExternalPublishSite(provider)
    End Function

    Public Shared Function Save(provider As Provider, externalPublishSite As ExternalPublishSite) As Integer
      If provider Is Nothing Then
        Throw (New ArgumentNullException("provider"))
      End If

      ' Returns the provider's integer result; the instance Save stores it as the site id.
      Return provider.ExternalPublishSite.Save(externalPublishSite)
    End Function

    Public Function Save() As Integer
      ' The saved id is written back into the instance, so a new site knows its id after the first
      ' Save.
      Me.ExternalPublishSiteId = ExternalPublishSite.Save(Me.Provider, Me)
      Return Me.ExternalPublishSiteId
    End Function

    Public Shared Function CheckName(provider As Provider, externalPublishSiteId As Integer, name As String) As Boolean
      If provider Is Nothing Then
        Throw (New ArgumentNullException("provider"))
      End If

      ' The site id is passed along with the name, so the provider can judge the name for that
      ' specific site.
      Return provider.ExternalPublishSite.CheckName(externalPublishSiteId, name)
    End Function

    Public Shared Sub Delete(provider As Provider, id As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.ExternalPublishSite.Delete(id)
    End Sub

    Public Shared Function LoadAll(provider As Provider, loadExtendedInfo As Boolean, ignorePermissions As Boolean, loadFtpSites As Boolean) As GartaNiaObjectList(Of ExternalPublishSite)
      If provider Is Nothing Then
        Throw (New ArgumentNullException("provider"))
      End If
      Return provider.ExternalPublishSite.LoadAll(loadExtendedInfo, ignorePermissions, loadFtpSites)
    End Function

    Public Shared Function LoadById(provider As Provider, id As Integer) As ExternalPublishSite
      If provider Is Nothing Then
        Throw (New ArgumentNullException("provider"))
      End If
      Return provider.ExternalPublishSite.LoadById(id)
    End Function

    Public Shared Function LoadByElement(ByVal provider As Provider, ByVal recordId As Integer, ByVal tableId As Enums.TableId, isPublished As Boolean) As GartaNiaObjectList(Of ExternalPublishSite)
      If provider Is Nothing Then
        Throw (New ArgumentNullException("provider"))
      End If
      Return provider.ExternalPublishSite.LoadByElement(recordId, tableId, isPublished)
    End Function

    Public Shared Sub MoveUp(provider As Provider, id As Integer)
      If provider Is Nothing Then
        Throw (New ArgumentNullException("provider"))
      End If
      provider.ExternalPublishSite.MoveUp(id)
    End Sub

    Public Shared Sub MoveDown(provider As Provider, id As Integer)
      If provider Is Nothing Then
        Throw (New ArgumentNullException("provider"))
      End If
      provider.ExternalPublishSite.MoveDown(id)
    End Sub

    ''' <summary>
    ''' Any type other than Ftp, including the default SharePoint, uses the HTTP pattern. A Nothing
    ''' url makes Regex.Match throw ArgumentNullException.
    ''' </summary>
    Public Shared Function ValidateTargetSiteUrl(targetSiteUrl As String, Optional siteType As ExternalPublishSiteType = ExternalPublishSiteType.SharePoint) As Boolean
      Dim regexMatch As Match
      If siteType = ExternalPublishSiteType.Ftp Then
        regexMatch = FtpSiteUrlValidationRegex.Match(targetSiteUrl)
      Else
        regexMatch = TargetSiteUrlValidationRegex.Match(targetSiteUrl)
      End If
      If Not regexMatch.Success Then
        Return False
      Else
        If siteType = ExternalPublishSiteType.Ftp Then
          Return {"ftp"}.Contains(regexMatch.Groups("Protocol").Value.ToLower())
        Else
          Return {"http", "https"}.Contains(regexMatch.Groups("Protocol").Value.ToLower())
        End If
      End If

    End Function

    Public Function ResolvePublishAsName(itemId As Integer, itemTableId As Enums.TableId) As String
      ' Only document items are accepted; any other table id throws before anything is loaded.
      If itemTableId <> Enums.TableId.Documents Then Throw New ArgumentException("TableId must be Document", "itemTableId")
      Dim doc As Document = Document.LoadById(Me.Provider, itemId, False, False, False, False, False, False, False)
      If doc Is Nothing Then
        Throw New Exception("Item not found")
      End If
      Return ResolvePublishAsName(doc)
    End Function


    ''' <summary>
    ''' With no PublishAsName the document title is the base name. Otherwise PublishAsName is a
    ''' merge template filled from the document by EmailMerge. Both paths then fix the file name,
    ''' cut it to length and replace every "~" with "_".
    ''' </summary>
    Public Function ResolvePublishAsName(document As Document) As String
      Dim res As String
      If document Is Nothing Then Throw (New ArgumentNullException("document"))
      If String.IsNullOrEmpty(Me.PublishAsName) Then
        res = Gartania.StringHelperFunctions.String.FixFileName(document.Title, True)
        res = Gartania.StringHelperFunctions.String.CutLongFileName(res)
        ' The replacement runs after cutting but swaps one character for one, so the length stays
        ' the same.
        res = res.Replace("~", "_")
      Else

        Dim emailMerge As Merge.EmailMerge = Merge.EmailMerge.Create(Me.Provider, document)

        res = emailMerge.PerformMerge(Me.PublishAsName, False, Nothing, False, Nothing)
        res = Gartania.StringHelperFunctions.String.FixFileName(res, True)
        res = Gartania.StringHelperFunctions.String.CutLongFileName(res)
        res = res.Replace("~", "_")
      End If

      Return res
    End Function

    Public Function GetPermissionsString() As String
      ' UserNames and UserGroups are concatenated directly, with each {GROUP} marker replaced by
      ' the localised group label. This relies on UserNames ending in ", " when groups follow, and
      ' UserGroups must not be Nothing. Example: "u1, " + "g1, " gives "u1, g1, ", which the split
      ' and join below turn into "u1, g1".
      Dim res As String = Me.UserNames + Me.UserGroups.Replace("{GROUP}", Label.GetLabel("@General_Group"))
      Return String.Join(", ", res.Split({", "}, StringSplitOptions.RemoveEmptyEntries))
    End Function

#End Region

#Region "Testconnection"

    ''' <summary>
    ''' No provider check is made here; the test is done entirely by the provider's site store with
    ''' the given values, not with a saved site.
    ''' </summary>
    Public Shared Function TestConnection(provider As Provider, url As String, userName As String, password As String, type As ExternalPublishSiteType) As Boolean
      Return provider.ExternalPublishSite.TestConnection(url, userName, password, type)
    End Function
#End Region


#Region "Xml Methods"

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement

      currentElement = MyBase.ToXml(parentElement)
      SetAttribute(currentElement, "externalPublishSiteId", Me.ExternalPublishSiteId)
      SetAttribute(currentElement, "name", Me.Name)
      ' Enums are written as integers, which FromXml casts back, so their numbering is part of the
      ' stored format.
      SetAttribute(currentElement, "type", CInt(Me.Type))
      SetAttribute(currentElement, "targetSiteUrl", Me.TargetSiteUrl)
      SetAttribute(currentElement, "graphAPIClientID", Me.GraphAPIClientID)
      SetAttribute(currentElement, "publishAsName", Me.PublishAsName)

      SetAttribute(currentElement, "userName", Me.UserName)
      ' The password is written encrypted. FromXml decrypts it with the same second argument, so
      ' the two calls must keep matching arguments or saved passwords cannot be read back.
      SetAttribute(currentElement, "password", LicenseManager.Installation.EncryptData(Me.Password, "G0PA!"))
      SetAttribute(currentElement, "position", Me.Position)

      SetAttribute(currentElement, "userNames", Me.UserNames)
      SetAttribute(currentElement, "userGroups", Me.UserGroups)

      SetAttribute(currentElement, "publishAsPdf", CInt(Me.PublishAsPdf))
      SetAttribute(currentElement, "fixedPath", Me.FixedPath)


      Return currentElement

    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As ExternalPublishSite
      Dim res As ExternalPublishSite

      ' Only an element named exactly like the class is accepted; anything else throws
      ' ArgumentException before any field is read.
      If currentElement.Name <> GetType(ExternalPublishSite).Name Then
        Throw (New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(ExternalPublishSite).Name, currentElement.Name)))
      End If

      res = New ExternalPublishSite(provider)

      With res
        .ExternalPublishSiteId = SerializableObject.GetInteger(currentElement, "externalPublishSiteId")
        .Name = SerializableObject.GetString(currentElement, "name")
        .Type = CType(SerializableObject.GetInteger(currentElement, "type"), ExternalPublishSiteType)
        .TargetSiteUrl = SerializableObject.GetString(currentElement, "targetSiteUrl")
        .GraphAPIClientID = SerializableObject.GetString(currentElement, "graphAPIClientID")
        .PublishAsName = SerializableObject.GetString(currentElement, "publishAsName")

        .UserName = SerializableObject.GetString(currentElement, "userName")
        .Password = LicenseManager.Installation.DecryptData(SerializableObject.GetString(currentElement, "password"), "G0PA!")
        .Position = SerializableObject.GetInteger(currentElement, "position")

        .UserNames = SerializableObject.GetString(currentElement, "userNames")
        .UserGroups = SerializableObject.GetString(currentElement, "userGroups")

        ' The attribute is read only if present, so XML without it leaves PublishAsPdf at
        ' Original.
        If Not currentElement.Attributes("publishAsPdf") Is Nothing Then
          .PublishAsPdf = CType(SerializableObject.GetInteger(currentElement, "publishAsPdf"), PublishType)
        End If

        .FixedPath = SerializableObject.GetString(currentElement, "fixedPath")

      End With

      Return res

    End Function

#End Region

#Region "Properties"
    Public Property ExternalPublishSiteId As Integer
      Get
        Return _ExternalPublishSiteId
      End Get
      Set(value As Integer)
        _ExternalPublishSiteId = value
      End Set
    End Property

    Public Property Name As String
      Get
        Return _Name
      End Get
      Set(value As String)
        _Name = value
      End Set
    End Property

    Public Property Type As ExternalPublishSiteType
      Get
        Return _Type
      End Get
      Set(value As ExternalPublishSiteType)
        _Type = value
      End Set
    End Property

    Public Property TargetSiteUrl As String
      Get
        Return _TargetSiteUrl
      End Get
      Set(value As String)
        _TargetSiteUrl = value
      End Set
    End Property

    Public Property GraphAPIClientID As String
      Get
        Return _GraphAPIClientID
      End Get
      Set(value As String)
        _GraphAPIClientID = value
      End Set
    End Property

    Public Property PublishAsName As String
      Get
        Return _PublishAsName
      End Get
      Set(value As String)
        _PublishAsName = value
      End Set
    End Property

    Public Property UserName As String
      Get
        Return _UserName
      End Get
      Set(value As String)
        _UserName = value
      End Set
    End Property

    Public Property Password As String
      Get
        Return _Password
      End Get
      Set(value As String)
        _Password = value
      End Set
    End Property

    Public Property Position As Integer
      Get
        Return _Position
      End Get
      Set(value As Integer)
        _Position = value
      End Set
    End Property

    ''' <summary>
    ''' ToXml also writes these values as integers, so they persist in XML as well as in the
    ''' database.
    ''' </summary>
    Public Enum PublishType
      '  DO NOT RENUMBER ENUM VALUES, AS THEY ARE SAVED IN DB
      Original = 0
      Pdf = 1
      Xml = 2
        ' Further members that callers use, numbered after the last value in order of first use.
        File = 3
    End Enum

    Public Property PublishAsPdf As PublishType
      Get
        Return Me._PublishAsPdf
      End Get
      Set(value As PublishType)
        Me._PublishAsPdf = value
      End Set
    End Property


    Public Property UserNames As String
      Get
        Return Me._UserNames
      End Get
      Set(value As String)
        Me._UserNames = value
      End Set
    End Property

    Public Property UserGroups As String
      Get
        Return Me._UserGroups
      End Get
      Set(value As String)
        Me._UserGroups = value
      End Set
    End Property

    ''' <summary>
    ''' Loaded on first read from organisational permissions for this site id, then cached. Reading
    ''' it before the id is set caches the list for id 0, and later id changes are not reflected
    ''' until ResetPermissionList runs.
    ''' </summary>
    Public ReadOnly Property PermissionsList As GartaNiaObjectList(Of Permission.Permission)
      Get
        If (Me._PermissionsList Is Nothing) Then
          Me._PermissionsList = Permission.OrganizationalPermission.LoadByNodeIdAndType(Me.Provider, Me.ExternalPublishSiteId, Enums.NodeType.ExternalPublishSite)
        End If
        Return Me._PermissionsList
      End Get
    End Property

    Public Property FixedPath As String
      Get
        Return Me._FixedPath
      End Get
      Set(value As String)
        Me._FixedPath = value
      End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Clearing the cache makes the next PermissionsList read load again with the current id.
    ''' </summary>
    Public Sub ResetPermissionList()
      Me._PermissionsList = Nothing
    End Sub

    Public Overrides Function ToString() As String
      ' Returns Nothing for a site whose Name was never set.
      Return Me.Name
    End Function

#End Region



  End Class
End Namespace
