' Holds one message record with an id, version, text, enabled flag and country, and forwards every
' load, save and delete to provider.AdsMessage. Instances come from Create or from the shared
' loaders. Each of these rejects a Nothing provider with ArgumentNullException before any other
' call. Save is the only instance method that reaches the provider. It writes the id the provider
' returns back onto the object, so the same instance can be kept and saved again after its first
' save.
Namespace Model.LicenseManager

Public Class AdsMessage
    Inherits GartaNiaObject

    Public Const VERSION_UNSUPPORTED As String = "Unsupported"

    #Region "Constructor"
    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As AdsMessage
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return New AdsMessage(provider)
    End Function
#End Region
#Region "Properties"
    Private _MessageId As Integer
    Public Property MessageId() As Integer
        Get
            Return _MessageId
        End Get
        Set(ByVal value As Integer)
            _MessageId = value
        End Set
    End Property

    ''' <summary>
    ''' The Version setter does not check this limit; the value is stored as given.
    ''' </summary>
    Public Const VersionMaxLength As Integer = 20
    Private _Version As String
    Public Property Version() As String
        Get
            Return _Version
        End Get
        Set(ByVal value As String)
            _Version = value
        End Set
    End Property

    Private _MessageText As String
    Public Property MessageText() As String
        Get
            Return _MessageText
        End Get
        Set(ByVal value As String)
            _MessageText = value
        End Set
    End Property

    Private _Enabled As Boolean
    Public Property Enabled() As Boolean
        Get
            Return _Enabled
        End Get
        Set(ByVal value As Boolean)
            _Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' New instances start with CountryId 1, unlike Customer (-1) and Country (0), and Create
    ''' leaves it at 1.
    ''' </summary>
    Private _CountryId As Integer = 1
    Public Property CountryId() As Integer
        Get
            Return _CountryId
        End Get
        Set(ByVal value As Integer)
            _CountryId = value
        End Set
    End Property
#End Region
#Region "Database functions"
    Public Overrides Sub Reload()
    End Sub

    'Static load all function
    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of AdsMessage)
        If provider Is Nothing Then Throw New ArgumentNullException("LoadAll")

        Return provider.AdsMessage.LoadAll
    End Function

    'Static load by id function
    Public Shared Function LoadById(provider As Provider, messageId As Integer) As AdsMessage
        If provider Is Nothing Then Throw New ArgumentNullException("LoadAll")

        Return provider.AdsMessage.LoadById(messageId)
    End Function

    'Save the current message object
    Public Function Save() As Integer
        If Provider Is Nothing Then Throw New ArgumentNullException("Save")

        ' The provider returns the id the message has after saving. When it differs from
        ' MessageId, the new id is kept. For example, a fresh object with MessageId 0 that gets 42
        ' back from the provider ends with MessageId 42 and returns 42, so later Save calls pass
        ' 42 to the provider.
        Dim newMessageId As Integer = Provider.AdsMessage.Save(Me)
        If (MessageId <> newMessageId) Then
            MessageId = newMessageId
        End If

        Return MessageId
    End Function

    Public Shared Sub Delete(provider As Provider, messageId As Integer)
        If provider Is Nothing Then Throw New ArgumentNullException("Delete")

        provider.AdsMessage.Delete(messageId)
    End Sub

    Public Shared Function LoadByCustomer(provider As Provider, customerName As String, encryptedDatabaseNameHash As Byte()) As AdsMessage
        If provider Is Nothing Then Throw New ArgumentNullException("LoadByCustomer")

        ' The customer name and the byte array are handed to the provider unchanged; only provider
        ' is checked here.
        Return provider.AdsMessage.LoadByCustomer(customerName, encryptedDatabaseNameHash)
    End Function
#End Region
End Class
End Namespace
