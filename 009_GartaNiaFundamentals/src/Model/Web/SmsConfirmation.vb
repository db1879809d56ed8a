' Holds an SMS pin confirmation record for a user: pin code, account, IP address, creation time,
' try count and last try time. The shared methods reject a Nothing provider and then hand the work
' to provider.SmsConfirmation for loading, saving and deleting. The instance Save uses the
' provider taken at construction and keeps the returned id. ToXml and FromXml convert the record
' to and from XML attributes on an element named after the class.
Imports System.Xml

Namespace Model.Web
Public Class SmsConfirmation
    Inherits GartaNiaObject

    Private _SmsConfirmationId As Integer
    Public Property SmsConfirmationId As Integer
       Set(value As Integer)
          _SmsConfirmationId = value
       End Set
       Get
          Return _SmsConfirmationId
       End Get
    End Property

   Private _UserId As Integer
   Public Property UserId As Integer
      Set(value As Integer)
         _UserId = value
      End Set
      Get
         Return _UserId
      End Get
   End Property

   Private _Created As Date
   Public Property Created As Date
      Set(value As Date)
         _Created = value
      End Set
      Get
         Return _Created
      End Get
   End Property

   ''' <summary>
   ''' The MaxLength constants are limits for callers to check. The property setters do not enforce
   ''' them.
   ''' </summary>
   Public Const PinCodeMaxLength As Integer = 50
    Private _PinCode As String
    Public Property PinCode As String
       Set(value As String)
          _PinCode = value
       End Set
       Get
          Return _PinCode
       End Get
    End Property

   Private _LastTried As Date
   Public Property LastTried As Date
      Set(value As Date)
         _LastTried = value
      End Set
      Get
         Return _LastTried
      End Get
   End Property

   Private _TryCount As Integer
   Public Property TryCount As Integer
      Set(value As Integer)
         _TryCount = value
      End Set
      Get
         Return _TryCount
      End Get
   End Property

   Public Const AccountMaxLength As Integer = 50
   Private _Account As String
   Public Property Account As String
      Set(value As String)
         _Account = value
      End Set
      Get
         Return _Account
      End Get
   End Property

   Public Const IpAddressMaxLength As Integer = 50
   Private _IpAddress As String
   Public Property IpAddress As String
      Set(value As String)
         _IpAddress = value
      End Set
      Get
         Return _IpAddress
      End Get
   End Property

   ''' <summary>
   ''' Creates an instance. An Instance is not attached to any database. 
   ''' Call Save() to create a corresponding record in the database.
   ''' </summary>
    ''' <param name="provider">Data Provider</param>
    ''' <returns>Instance</returns>
    Public Shared Function Create(provider As Provider) As SmsConfirmation
        ' The argument check happens here because the Friend constructor does not validate
        ' provider.
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return New SmsConfirmation(provider)
    End Function

    ''' <summary>
    ''' The constructor is Friend, so code outside the assembly gets instances only through Create,
    ''' the loaders or FromXml.
    ''' </summary>
    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Cancel changes and reload
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' Finds SmsPin with a pinCode. Returns nothing if not found.
    ''' Allso filters on userId.
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <param name="userId"></param>
    ''' <param name="pinCode"></param>
    ''' <returns></returns>
    Public Shared Function LoadByPin(provider As Provider, userId As Integer, pinCode As String) As SmsConfirmation
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      ' This returns whatever the provider's lookup returns, including Nothing when no row
      ' matches.
      Return provider.SmsConfirmation.LoadByPin(userId, pinCode)
   End Function

   ''' <summary>
   ''' Loads SmsConfirmation by account/pincode. All other filters ignored.
   ''' </summary>
   ''' <param name="provider">data provider.</param>
   ''' <param name="account">account.</param>
   ''' <param name="pinCode">pin code.</param>
   Public Shared Function LoadByPinAndAccount(provider As Provider, account As String, pinCode As String) As SmsConfirmation
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.SmsConfirmation.LoadByPinAndAccount(account, pinCode)
   End Function

   ''' <summary>
   ''' Deletes all SmsConfirmation with provided account (phonenumber) and userid. UserId is non-zero.
   ''' </summary>
   ''' <param name="provider"></param>
   ''' <param name="userId"></param>
   ''' <param name="account"></param>
   Public Shared Sub Delete(provider As Provider, userId As Integer, account As String)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      ' The userId and account values are passed through unchanged; any rule on their values is up
      ' to the provider.
      provider.SmsConfirmation.Delete(userId, account)
   End Sub

    ''' <summary>
    ''' Saves SmsConfirmation and returns the Id.
    ''' </summary>
    ''' <param name="provider">Data Provider</param>
    ''' <param name="smsConfirmation">SmsConfirmation to be saved</param>
    ''' <returns>Id</returns>
    Public Shared Function Save(provider As Provider, smsConfirmation As SmsConfirmation) As Integer
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        ' Unlike the instance Save, this does not write the returned id back into smsConfirmation;
        ' the caller must assign it if needed.
        Return provider.SmsConfirmation.Save(smsConfirmation)
    End Function

    Public Sub Save()
        ' The returned id is stored so that later saves and ToXml carry the persisted id. This
        ' relies on the Provider given at construction, which Create has already checked.
        SmsConfirmationId = Provider.SmsConfirmation.Save(Me)
    End Sub

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of SmsConfirmation)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        ' The result is the provider's list as returned; no filtering is done here.
        Return provider.SmsConfirmation.LoadAll()
    End Function

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As XmlElement

        ' The attributes are added to the element that the base class returns.
        Dim n As XmlElement = MyBase.ToXml(parentElement)
        Call SetAttribute(n, "confirmationId", SmsConfirmationId)
        Call SetAttribute(n, "userId", UserId)

        Call SetAttribute(n, "pinCode", PinCode)
        Call SetAttribute(n, "created", Created)
        Call SetAttribute(n, "tryCount", TryCount)
        Call SetAttribute(n, "lastTried", LastTried)
        ' IpAddress gets no attribute here, so it does not come back through FromXml.
        Call SetAttribute(n, "account", Account)

        Return n
    End Function

   Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As SmsConfirmation
      ' The element name must match the class name exactly, "SmsConfirmation", or an
      ' ArgumentException is thrown before anything is read.
      If currentElement.Name <> GetType(SmsConfirmation).Name Then
         Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(SmsConfirmation).Name, currentElement.Name))
      End If

      ' The provider is passed straight to the Friend constructor, so the new instance can later
      ' Save through it.
      Dim retval As New SmsConfirmation(provider)
      ' The attribute names must match the ones ToXml writes. Values are looked up by name, so
      ' attribute order in the XML does not matter.
      retval.SmsConfirmationId = GetInteger(currentElement, "confirmationId")
      retval.UserId = GetInteger(currentElement, "userId")

      retval.PinCode = GetString(currentElement, "pinCode")
      retval.Created = GetDate(currentElement, "created")
      retval.LastTried = GetDate(currentElement, "lastTried")
      retval.TryCount = GetInteger(currentElement, "tryCount")
      retval.Account = GetString(currentElement, "account")

      Return retval
   End Function
End Class
End Namespace
