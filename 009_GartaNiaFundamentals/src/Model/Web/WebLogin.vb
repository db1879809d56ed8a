' Records web login attempts and applies a throttle-and-block rule by IP address, on top of
' storage calls made through provider.WebLogin. MakeAttempt fills a WebLogin from the request
' details and hands it to the provider, whose returned object carries PeriodFromLastAttempt and
' AttemptsByIp. MakeLoginAttemptByIP reads those two values to delay the current thread and, once
' a limit is reached, to block the IP through Web.IPAddress. AttemptSucceeded reports success for
' a stored attempt, ClearHistory removes attempts by action, and the instance Save and Delete keep
' WebLoginId in step with storage.
Imports System.Threading

Namespace Model.Web

  Public Class WebLogin
    Inherits GartaNiaObject

#Region "Construction"

    ''' <summary>
    ''' Friend constructor, so outside the assembly instances come from Create, MakeAttempt or
    ''' FromXml.
    ''' </summary>
    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As WebLogin
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New WebLogin(provider)
    End Function
#End Region

#Region "Properties"
    ' The value of the property
    Private _WebLoginId As Integer = Nothing

    Public Property WebLoginId As Integer
      Get
        Return Me._WebLoginId
      End Get
      Set(value As Integer)
        Me._WebLoginId = value
      End Set
    End Property

    ' The value of the property 
    Public Const NameMaxLength As Integer = 255
    Private _Name As String = Nothing

    Public Property Name As String
      Get
        Return Me._Name
      End Get
      Set(value As String)
        Me._Name = value
      End Set
    End Property

    ' The value of the property 
    Public Const DomainMaxLength As Integer = 255
    Private _Domain As String = Nothing

    Public Property Domain As String
      Get
        Return Me._Domain
      End Get
      Set(value As String)
        Me._Domain = value
      End Set
    End Property

    ' The value of the property
    Private _IpAddress As String = Nothing

    Public Property IpAddress As String
      Get
        Return Me._IpAddress
      End Get
      Set(value As String)
        Me._IpAddress = value
      End Set
    End Property

    ' The value of the property
    Private _LoginDate As Date = Nothing

    Public Property LoginDate As Date
      Get
        Return Me._LoginDate
      End Get
      Set(value As Date)
        Me._LoginDate = value
      End Set
    End Property

    ' The value of the property
    Private _PeriodFromLastAttempt As Integer = Nothing

    ''' <summary>
    ''' Filled by the provider rather than by MakeAttempt; MakeLoginAttemptByIP compares it with
    ''' intervalBetweenRequestsMillisecs, so it is treated as milliseconds there.
    ''' </summary>
    Public Property PeriodFromLastAttempt As Integer
      Get
        Return Me._PeriodFromLastAttempt
      End Get
      Set(value As Integer)
        Me._PeriodFromLastAttempt = value
      End Set
    End Property

    ' The value of the property
    Private _AttemptsByIp As Integer = Nothing

    ''' <summary>
    ''' Filled by the provider; MakeLoginAttemptByIP blocks the IP once this value reaches
    ''' maxLoginAttemptsPerHour.
    ''' </summary>
    Public Property AttemptsByIp As Integer
      Get
        Return Me._AttemptsByIp
      End Get
      Set(value As Integer)
        Me._AttemptsByIp = value
      End Set
    End Property

    ' The value of the property
    Private _AttemptsByName As Integer = Nothing

    ''' <summary>
    ''' Filled alongside AttemptsByIp, but MakeLoginAttemptByIP makes no decision based on it.
    ''' </summary>
    Public Property AttemptsByName As Integer
      Get
        Return Me._AttemptsByName
      End Get
      Set(value As Integer)
        Me._AttemptsByName = value
      End Set
    End Property

    ' The value of the property
    Private _LoginType As WebLoginType = Nothing

    Public Property LoginType As WebLoginType
      Get
        Return Me._LoginType
      End Get
      Set(value As WebLoginType)
        Me._LoginType = value
      End Set
    End Property

    ' The value of the property
    Private _LoginAction As WebLoginAction = Nothing

    Public Property LoginAction As WebLoginAction
      Get
        Return Me._LoginAction
      End Get
      Set(value As WebLoginAction)
        Me._LoginAction = value
      End Set
    End Property

    ' The value of the property
    Private _Succeeded As Boolean = Nothing

    Public Property Succeeded As Boolean
      Get
        Return Me._Succeeded
      End Get
      Set(value As Boolean)
        Me._Succeeded = value
      End Set
    End Property

    ' The value of the property	
    Private _UserId As Integer = Nothing

    Public Property UserId As Integer
      Get
        Return Me._UserId
      End Get
      Set(value As Integer)
        Me._UserId = value
      End Set
    End Property

#End Region

#Region "Reload"
    Public Overrides Sub Reload()

    End Sub
#End Region

#Region "ToXml / FromXml"
    ''' <summary>
    ''' Only stored fields are written; PeriodFromLastAttempt, AttemptsByIp and AttemptsByName are
    ''' left out, so an object rebuilt by FromXml has them at 0.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      Me.SetAttribute(currentElement, "webLoginId", Me.WebLoginId)
      Me.SetAttribute(currentElement, "name", Me.Name)
      Me.SetAttribute(currentElement, "ipAddress", Me.IpAddress)
      Me.SetAttribute(currentElement, "domain", Me.Domain)
      Me.SetAttribute(currentElement, "loginDate", Me.LoginDate)
      ' Both enums are written as integers and read back with GetInteger in FromXml.
      Me.SetAttribute(currentElement, "loginType", CInt(Me.LoginType))
      Me.SetAttribute(currentElement, "loginAction", CInt(Me.LoginAction))
      Me.SetAttribute(currentElement, "succeeded", Me.Succeeded)
      Me.SetAttribute(currentElement, "userId", Me.UserId)
      Return currentElement
    End Function
    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As WebLogin
      ' Rejects any element whose tag is not WebLogin with ArgumentException.
      If currentElement.Name <> GetType(WebLogin).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebLogin).Name, currentElement.Name))
      Dim obj As New WebLogin(provider)
      obj.WebLoginId = GetInteger(currentElement, "webLoginId")
      obj.Name = GetString(currentElement, "name")
      obj.IpAddress = GetString(currentElement, "ipAddress")
      obj.Domain = GetString(currentElement, "domain")
      obj.LoginDate = GetDate(currentElement, "loginDate")
      obj.LoginType = GetInteger(currentElement, "loginType")
      obj.LoginAction = GetInteger(currentElement, "loginAction")
      obj.Succeeded = GetBoolean(currentElement, "succeeded")
      obj.UserId = GetInteger(currentElement, "userId")
      Return obj
    End Function
#End Region

#Region "Shared Function LoadById"

    Public Shared Function LoadById(provider As Provider, webLoginId As Integer) As WebLogin
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.WebLogin.LoadById(webLoginId)
    End Function
#End Region

#Region "Shared Function LoadAll"

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of WebLogin)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.WebLogin.LoadAll()
    End Function
#End Region

#Region "Shared Sub Delete"

    Public Shared Sub Delete(provider As Provider, webLoginId As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.WebLogin.Delete(webLoginId)
    End Sub

    ''' <summary>
    ''' Deletes the stored row for the current id and then resets WebLoginId to Nothing, which is 0
    ''' for Integer, so a repeated Delete passes 0.
    ''' </summary>
    Public Sub Delete()
      Me.Provider.WebLogin.Delete(Me.WebLoginId)
      Me.WebLoginId = Nothing
    End Sub
#End Region

#Region "Shared Function Save"
    Public Shared Function Save(provider As Provider, webLogin As WebLogin) As Integer
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.WebLogin.Save(webLogin)
    End Function

    Public Sub Save()
      ' The provider's return value becomes WebLoginId, so later Delete or AttemptSucceeded calls
      ' on this instance refer to the saved row.
      Me.WebLoginId = Me.Provider.WebLogin.Save(Me)
    End Sub

    ''' <summary>
    ''' Builds an unsaved WebLogin from the request values, leaving LoginDate, Succeeded and the
    ''' attempt counters at their defaults. It returns the object the provider gives back rather
    ''' than the one built here, so callers must read the counters from the returned object.
    ''' </summary>
    Public Shared Function MakeAttempt(provider As Provider, name As String, ipAddress As String, domain As String, loginType As WebLoginType, loginAction As WebLoginAction, userId As Integer) As WebLogin
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Dim login = WebLogin.Create(provider)
      login.Name = name
      login.IpAddress = ipAddress
      login.Domain = domain
      login.LoginType = loginType
      login.LoginAction = loginAction
      login.UserId = userId
      Return provider.WebLogin.MakeAttempt(login)
    End Function

    ''' <summary>
    ''' Returns Nothing when the IP is refused, and the recorded attempt otherwise. The blocked
    ''' check runs before anything is recorded, and the attempt is recorded before the delay and
    ''' limit checks because both of those read values that the provider fills in.
    ''' </summary>
    Public Shared Function MakeLoginAttemptByIP(ByVal provider As Provider, ByVal loginName As String, ByVal ipAddress As String, ByVal domainName As String, ByVal loginType As WebLoginType, ByVal intervalBetweenRequestsMillisecs As Integer, ByVal maxLoginAttemptsPerHour As Integer) As WebLogin

      'Check if the IP address is currently blocked.
      If Web.IPAddress.LoadAll(provider).Any(Function(ip) ip.Blocked And ip.IpAddress = ipAddress) Then
        ' A blocked IP leaves here before MakeAttempt runs, so no attempt is recorded for it.
        Return Nothing
      End If

      'Make a login attempt in the WebLogin table
      Dim loginAttempt As WebLogin = WebLogin.MakeAttempt(provider, loginName, ipAddress, domainName, loginType, WebLoginAction.ByIP, 0)

      'We don't block by name because we don't know if multiple users can have same name or if multiple users can log in using the same credentials.

      'Delay the request if it follows the last attempt too closely
      If loginAttempt.PeriodFromLastAttempt < intervalBetweenRequestsMillisecs Then
        ' Blocks the calling thread for the rest of the interval; for example, an interval of 2000
        ' and a PeriodFromLastAttempt of 500 give a 1500 ms wait, and a period at or above the
        ' interval skips the wait.
        Thread.Sleep(intervalBetweenRequestsMillisecs - loginAttempt.PeriodFromLastAttempt)
      End If

      'Check if the requests per hour, by IP Address, has exceeded threshold.
      If loginAttempt.AttemptsByIp >= maxLoginAttemptsPerHour Then

        'Block the IP address
        Web.IPAddress.SetLoginState(provider, ipAddress, True, loginAttempt.AttemptsByIp)
        ' Reached when the count meets the limit, for example a maxLoginAttemptsPerHour of 5 and
        ' an AttemptsByIp of 5. SetLoginState receives True and the count, and Nothing is returned
        ' even though the attempt was recorded and the delay already served.
        Return Nothing
      End If

      Return loginAttempt
    End Function

    Public Sub AttemptSucceeded()
      ' Forwards this instance's WebLoginId, Name and UserId, so these must already hold the
      ' recorded attempt's values, as on the object MakeAttempt returns.
      WebLogin.AttemptSucceeded(Me.Provider, WebLoginId, Name, UserId)
    End Sub

    Public Shared Sub AttemptSucceeded(provider As Provider, webLoginId As Integer, name As String, userId As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.WebLogin.AttemptSucceeded(webLoginId, name, userId)
    End Sub

    ''' <summary>
    ''' Passes loginActionValue and loginAction to the provider unchanged; only the provider
    ''' argument is checked.
    ''' </summary>
    Public Shared Sub ClearHistory(provider As Provider, loginActionValue As String, loginAction As WebLoginAction)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.WebLogin.ClearHistory(loginActionValue, loginAction)
    End Sub

#End Region

  End Class

End Namespace
