' Holds the settings for sending mail over SMTP, with optional OAuth2 values, and moves them
' between XML attributes, the admin settings store and a text dump. FromXml and ToXml are mirror
' images: every attribute name written in ToXml is read back in FromXml, and the password and
' OAuth2 secret are decrypted on read and encrypted on write. GetSMTPSettingArguments builds a
' fresh instance from admin settings and turns drop-down choices into MailKit and MSAL enum
' values. Validate checks the server only when the configured auth method is Basic, and logs
' failures under the instance's PotentialExceptionType.
Imports GartaNia.Fundamentals.Classes
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Objects.Generated
Imports MailKit.Security
Imports Microsoft.Identity.Client
Imports System.Text

Namespace Objects
  ''' <summary>
  ''' The debugger summary shows server, user name, sender, port and SSL flag only; the password and
  ''' OAuth2 values are left out of it.
  ''' </summary>
  <DebuggerDisplay("SMTPServer-{SMTPServer}; SMTPUserName-{SMTPUserName}; SMTPMailFrom-{SMTPMailFrom}; Port-{Port}; UseSsl-{UseSsl}")>
  Public Class SMTPArguments
    Inherits ObjectBase

    Public Const FAILED_TO_LOAD_SMTPARGUMENTS As String = "Failed to load SMTPArguments"

    Public Sub New()
      ' The new command is overloaded
    End Sub

    ''' <summary>
    ''' Me.New() runs first, so the field defaults below are in place before FromXml overwrites them
    ''' from the element.
    ''' </summary>
    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
      ' Nescessary since element does not require data - only an instance of another element
      Me.New()
      Me.FromXml(currentElement)
    End Sub

#Region " Variables "

    ''' <summary>
    ''' String fields start as String.Empty rather than Nothing, so a fresh instance passes
    ''' String.IsNullOrEmpty checks the same way as one loaded with empty attributes.
    ''' </summary>
    Private _SMTPServer As String = String.Empty
    Private _SMTPMailFrom As String = String.Empty
    Private _SMTPNameFrom As String = String.Empty
    Private _SMTPUserName As String = String.Empty
    Private _SMTPPassword As String = String.Empty
    Private _Port As String = String.Empty
    ''' <summary>
    ''' FromXml always overwrites UseSsl, but it overwrites SecurityMode only when the attribute
    ''' exists, so these two defaults survive loading in different cases.
    ''' </summary>
    Private _UseSsl As Boolean = True
    Private _SecurityMode As SecureSocketOptions = SecureSocketOptions.Auto

    Private _OAuth2_ClientId As String = String.Empty
    Private _OAuth2_TenantId As String = String.Empty
    Private _OAuth2_SecretId As String = String.Empty
    ''' <summary>
    ''' GetSMTPSettingArguments keeps this default when the cloud-instance drop-down value matches
    ''' none of its cases.
    ''' </summary>
    Private _OAuth2_AzureCloudInstance As AzureCloudInstance = AzureCloudInstance.AzurePublic

    ''' <summary>
    ''' Validate logs under this category; GetSMTPSettingArguments sets it from its caller.
    ''' </summary>
    Private _PotentialExceptionType As ExceptionType

#End Region

#Region " Methods & Functions "
#Region " XML "
    ''' <summary>
    ''' SecurityMode is stored as its integer value. XML without it keeps the default of Auto.
    ''' </summary>
    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
      MyBase.FromXml(currentElement)

      ' Attribute names, including the odd casing of "sMTPServer", must match the ones written in
      ' ToXml exactly, or saved values will not load.
      Me._SMTPServer = Me.GetAttributeValueString(currentElement, "sMTPServer")
      Me._SMTPMailFrom = Me.GetAttributeValueString(currentElement, "sMTPMailFrom")
      Me._SMTPNameFrom = Me.GetAttributeValueString(currentElement, "sMTPNameFrom")
      Me._SMTPUserName = Me.GetAttributeValueString(currentElement, "sMTPUserName")
      ' The password and the OAuth2 secret are stored encrypted; a value stored as it is reads unchanged.
      Me._SMTPPassword = Functions.Password.DecryptData(Me.GetAttributeValueString(currentElement, "sMTPPassword"))
      Me._Port = Me.GetAttributeValueString(currentElement, "port")
      Me._UseSsl = Me.GetAttributeValueBoolean(currentElement, "useSsl")
      If currentElement.HasAttribute("securityMode") Then
        ' The stored integer is cast to the enum without a range check, so any integer comes
        ' through as an enum value, defined or not; ToXml writes it as an integer to match.
        Me._SecurityMode = CType(Me.GetAttributeValueInteger(currentElement, "securityMode"), SecureSocketOptions)
      End If
      Me._PotentialExceptionType = CType(Me.GetAttributeValueInteger(currentElement, "potentialExceptionType"), ExceptionType)

      Me._OAuth2_AzureCloudInstance = CType(Me.GetAttributeValueInteger(currentElement, "azureCloudInstance"), AzureCloudInstance)
      Me._OAuth2_ClientId = Me.GetAttributeValueString(currentElement, "oAuthClientId")
      Me._OAuth2_TenantId = Me.GetAttributeValueString(currentElement, "oAuthTenantId")
      ' The OAuth2 secret is kept under the attribute name "oAuthExchangeWebServiceURL", and ToXml
      ' writes the same name, so the two must be renamed together.
      Me._OAuth2_SecretId = Functions.Password.DecryptData(Me.GetAttributeValueString(currentElement, "oAuthExchangeWebServiceURL"))

    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      Me.SetAttributeValue(currentElement, "sMTPServer", Me._SMTPServer)
      Me.SetAttributeValue(currentElement, "sMTPMailFrom", Me._SMTPMailFrom)
      Me.SetAttributeValue(currentElement, "sMTPNameFrom", Me._SMTPNameFrom)
      Me.SetAttributeValue(currentElement, "sMTPUserName", Me._SMTPUserName)
      ' An empty or Nothing password is written unencrypted, as it is. For example, "" is stored
      ' as "" and FromXml then passes "" through DecryptData.
      Me.SetAttributeValue(currentElement, "sMTPPassword", If(String.IsNullOrEmpty(Me._SMTPPassword), Me._SMTPPassword, Functions.Password.EncryptData(Me._SMTPPassword)))
      Me.SetAttributeValue(currentElement, "port", Me._Port)
      Me.SetAttributeValue(currentElement, "useSsl", Me._UseSsl)
      ' SecurityMode is stored as its integer value, the form FromXml casts back.
      Me.SetAttributeValue(currentElement, "securityMode", CType(Me._SecurityMode, Integer))
      Me.SetAttributeValue(currentElement, "potentialExceptionType", CType(Me._PotentialExceptionType, Integer))

      Me.SetAttributeValue(currentElement, "azureCloudInstance", CType(Me._OAuth2_AzureCloudInstance, Integer))
      Me.SetAttributeValue(currentElement, "oAuthClientId", Me._OAuth2_ClientId)
      Me.SetAttributeValue(currentElement, "oAuthTenantId", Me._OAuth2_TenantId)
      ' The secret follows the same rule as the password: it is encrypted only when it is not
      ' empty.
      Me.SetAttributeValue(currentElement, "oAuthExchangeWebServiceURL", If(String.IsNullOrEmpty(Me._OAuth2_SecretId), Me._OAuth2_SecretId, Functions.Password.EncryptData(Me._OAuth2_SecretId)))

      Return currentElement

    End Function
#End Region

    ''' <summary>
    ''' Reads each admin-level setting through Value.GetValueNew and casts it to its concrete value
    ''' type; a setting of another type makes the cast throw.
    ''' </summary>
    Public Shared Function GetSMTPSettingArguments(ByVal provider As Provider, ByVal potentialExceptionType As ExceptionType) As SMTPArguments
      Dim arguments As New SMTPArguments

      arguments.SMTPServer = CType(Value.GetValueNew(provider, SettingEnum.Notification_Smtp_Server),
                                                         UrlValue).Value(TypeSetting.AdminSetting)
      arguments.SMTPMailFrom = CType(Value.GetValueNew(provider, SettingEnum.Notification_Smtp_MailFrom),
                                         EmailValue).Value(TypeSetting.AdminSetting)
      arguments.SMTPNameFrom = CType(Value.GetValueNew(provider, SettingEnum.Notification_Smtp_NameFrom),
                                         StringValue).Value(TypeSetting.AdminSetting)
      arguments.SMTPUserName = CType(Value.GetValueNew(provider, SettingEnum.Notification_Smtp_UserName),
                                         StringValue).Value(TypeSetting.AdminSetting)
      ' The stored password setting is decrypted only when it is not empty; otherwise SMTPPassword
      ' keeps its String.Empty default.
      Dim encryptedPassword As String = CType(Value.GetValueNew(provider, SettingEnum.Notification_Smtp_Password),
                           PasswordValue).Value(TypeSetting.AdminSetting)
      If Not String.IsNullOrEmpty(encryptedPassword) Then
        arguments.SMTPPassword = Functions.Password.DecryptData(encryptedPassword)
      End If

      arguments.OAuth2_ClientId = CType(Value.GetValueNew(provider, SettingEnum.Notification_OAuth2_ClientId),
                                                         StringValue).Value(TypeSetting.AdminSetting)
      arguments.OAuth2_TenantId = CType(Value.GetValueNew(provider, SettingEnum.Notification_OAuth2_TenantId),
                                         StringValue).Value(TypeSetting.AdminSetting)
      ' Unlike the password, the OAuth2 secret is taken from the setting as it is, with no
      ' decryption step here.
      arguments.OAuth2_SecretId = CType(Value.GetValueNew(provider, SettingEnum.Notification_OAuth2_SecretId),
                                         StringValue).Value(TypeSetting.AdminSetting)
      ' Maps the drop-down choice to an MSAL cloud instance; an item outside these five cases
      ' leaves the AzurePublic default.
      Select Case CType(Value.GetValueNew(provider, SettingEnum.Notification_OAuth2_AzureCloudInstance),
                        DropDownValueNew).Value(TypeSetting.AdminSetting)
        Case SettingDropDownItemNew.OAuth2_AzureChina
          arguments.OAuth2_AzureCloudInstance = AzureCloudInstance.AzureChina
        Case SettingDropDownItemNew.OAuth2_AzureGermany
          arguments.OAuth2_AzureCloudInstance = AzureCloudInstance.AzureGermany
        Case SettingDropDownItemNew.OAuth2_AzurePublic
          arguments.OAuth2_AzureCloudInstance = AzureCloudInstance.AzurePublic
        Case SettingDropDownItemNew.OAuth2_AzureUSGovernment
          arguments.OAuth2_AzureCloudInstance = AzureCloudInstance.AzureUsGovernment
        Case SettingDropDownItemNew.OAuth2_None
          arguments.OAuth2_AzureCloudInstance = AzureCloudInstance.None
      End Select

      ' Maps the drop-down choice to a MailKit socket option; an unmatched item leaves
      ' SecurityMode at Auto.
      Select Case CType(Value.GetValueNew(provider, SettingEnum.Notification_Smtp_SecurityMode),
                        DropDownValueNew).Value(TypeSetting.AdminSetting)
        Case SettingDropDownItemNew.Notification_SMTP_SecirityMode_None
          arguments.SecurityMode = SecureSocketOptions.None
        Case SettingDropDownItemNew.Notification_SMTP_SecirityMode_Auto
          arguments.SecurityMode = SecureSocketOptions.Auto
        Case SettingDropDownItemNew.Notification_SMTP_SecirityMode_SSlOnConnect
          arguments.SecurityMode = SecureSocketOptions.SslOnConnect
        Case SettingDropDownItemNew.Notification_SMTP_SecirityMode_StartTsl
          arguments.SecurityMode = SecureSocketOptions.StartTls
        Case SettingDropDownItemNew.Notification_SMTP_SecirityMode_StartTslWhenAvailable
          arguments.SecurityMode = SecureSocketOptions.StartTlsWhenAvailable
      End Select
      arguments.Port = CType(Value.GetValueNew(provider, SettingEnum.Notification_EmailSettings_Port),
                                 StringValue).Value(TypeSetting.AdminSetting)
      arguments.UseSsl = CType(Value.GetValueNew(provider, SettingEnum.Notification_EmailSettings_Use_Ssl),
                                   BooleanValue).Value(TypeSetting.AdminSetting)

      ' The caller's category is carried on the instance so that later logging, as in Validate,
      ' files errors under it.
      arguments.PotentialExceptionType = potentialExceptionType

      Return arguments

    End Function

    ''' <summary>
    ''' Validates the values of the smtpArguments
    ''' </summary>
    ''' <param name="provider">The current provider, used for logging exceptions</param>
    ''' <param name="smtpArguments">The arguments, that should be checked</param>
    ''' <param name="errorMessage"> The error message, in case the arguments is no good.
    ''' The error message is ready for translation by the customer</param>
    Public Shared Function Validate(ByVal provider As Provider,
                                    ByVal smtpArguments As SMTPArguments,
                                    ByRef errorMessage As String) As Boolean
      ' Returns True when the arguments pass, or False with errorMessage set; failures inside the
      ' check are caught and turned into a False result.
      Try

        ' Checks run only for Basic authentication; for any other method the result is True
        ' without looking at the arguments, even when they are Nothing.
        If Model.Setting.Values.GetSetting_Notification_Smtp_Auth_Method() = SettingDropDownItemNew.Authentication_Basic Then
          If smtpArguments Is Nothing Then
            errorMessage = "smtpArguments is null"
            Return False
          End If
          If String.IsNullOrEmpty(smtpArguments.SMTPServer) Then
            errorMessage = "smtpArguments.SMTPServer cannot be empty"
            Return False
          End If

        End If
        Return True
      Catch ex As Exception
        ' Logging happens only when a provider is given. The category is the arguments'
        ' PotentialExceptionType, or EmailDispatcherService when the arguments are Nothing.
        If provider IsNot Nothing Then
          Dim logType As ExceptionType = ExceptionType.EmailDispatcherService
          If smtpArguments IsNot Nothing Then
            logType = smtpArguments.PotentialExceptionType
          End If
          LogException.Log(provider, ex.ToString(), logType, True)
        End If

        ' On failure the caller gets the full exception text, stack trace included, as the
        ' message.
        errorMessage = ex.ToString()
        Return False
      End Try
    End Function

    ''' <summary>
    ''' Builds one line per field, each starting with prefix; an empty or Nothing value is written
    ''' as "is null". For example, prefix "  " with Port "587" gives "  Port: 587". The password,
    ''' SecurityMode and OAuth2 fields are not written, and any exception is swallowed, so the text
    ''' built so far is returned.
    ''' </summary>
    Public Function DebugGetString(ByVal prefix As String) As String
      Dim builder As New StringBuilder
      Try
        If Not String.IsNullOrEmpty(Me.SMTPServer) Then
          builder.AppendLine(prefix & String.Format("SMTPServer: {0}", Me.SMTPServer))
        Else
          builder.AppendLine(prefix & "SMTPServer: is null")
        End If


        If Not String.IsNullOrEmpty(Me.SMTPMailFrom) Then
          builder.AppendLine(prefix & String.Format("SMTPMailFrom: {0}", Me.SMTPMailFrom))
        Else
          builder.AppendLine(prefix & "SMTPMailFrom: is null")
        End If

        If Not String.IsNullOrEmpty(Me.SMTPNameFrom) Then
          builder.AppendLine(prefix & String.Format("SMTPNameFrom: {0}", Me.SMTPNameFrom))
        Else
          builder.AppendLine(prefix & "SMTPNameFrom: is null")
        End If

        If Not String.IsNullOrEmpty(Me.SMTPUserName) Then
          builder.AppendLine(prefix & String.Format("SMTPUserName: {0}", Me.SMTPUserName))
        Else
          builder.AppendLine(prefix & "SMTPUserName: is null")
        End If
        If Not String.IsNullOrEmpty(Me.Port) Then
          builder.AppendLine(prefix & String.Format("Port: {0}", Me.Port))
        Else
          builder.AppendLine(prefix & "Port: is null")
        End If
        builder.AppendLine(prefix & String.Format("UseSsl: {0}", Me.UseSsl.ToString()))
        builder.AppendLine(prefix & String.Format("PotentialExceptionType: {0}", Me.PotentialExceptionType.ToString()))
      Catch ex As Exception
        ' do nothing
      End Try
      Return builder.ToString()
    End Function

#End Region
#Region " Properties "
    Public Property SMTPServer() As String
      Get
        Return Me._SMTPServer
      End Get
      Set(ByVal value As String)
        Me._SMTPServer = value
      End Set
    End Property

    Public Property SMTPMailFrom() As String
      Get
        Return Me._SMTPMailFrom
      End Get
      Set(ByVal value As String)
        Me._SMTPMailFrom = value
      End Set
    End Property

    Public Property SMTPNameFrom() As String
      Get
        Return Me._SMTPNameFrom
      End Get
      Set(ByVal value As String)
        Me._SMTPNameFrom = value
      End Set
    End Property

    Public Property SMTPUserName() As String
      Get
        Return Me._SMTPUserName
      End Get
      Set(ByVal value As String)
        Me._SMTPUserName = value
      End Set
    End Property

    ''' <summary>
    ''' Holds the decrypted password: both FromXml and GetSMTPSettingArguments decrypt before
    ''' storing, and only ToXml encrypts it again.
    ''' </summary>
    Public Property SMTPPassword() As String
      Get
        Return Me._SMTPPassword
      End Get
      Set(ByVal value As String)
        Me._SMTPPassword = value
      End Set
    End Property

    ''' <summary>
    ''' The port is kept as text; no parsing or range check is done here.
    ''' </summary>
    Public Property Port() As String
      Get
        Return Me._Port
      End Get
      Set(ByVal value As String)
        Me._Port = value
      End Set
    End Property

    Public Property UseSsl() As Boolean
      Get
        Return Me._UseSsl
      End Get
      Set(ByVal value As Boolean)
        Me._UseSsl = value
      End Set
    End Property


    Public Property SecurityMode As SecureSocketOptions
      Get
        Return _SecurityMode
      End Get
      Set(value As SecureSocketOptions)
        _SecurityMode = value
      End Set
    End Property

    Public Property OAuth2_ClientId() As String
      Get
        Return Me._OAuth2_ClientId
      End Get
      Set(ByVal value As String)
        Me._OAuth2_ClientId = value
      End Set
    End Property

    Public Property OAuth2_TenantId() As String
      Get
        Return Me._OAuth2_TenantId
      End Get
      Set(ByVal value As String)
        Me._OAuth2_TenantId = value
      End Set
    End Property
    ''' <summary>
    ''' The secret is held unencrypted in memory and encrypted only when ToXml writes it.
    ''' </summary>
    Public Property OAuth2_SecretId() As String
      Get
        Return Me._OAuth2_SecretId
      End Get
      Set(ByVal value As String)
        Me._OAuth2_SecretId = value
      End Set
    End Property

    Public Property OAuth2_AzureCloudInstance As AzureCloudInstance
      Get
        Return _OAuth2_AzureCloudInstance
      End Get
      Set(value As AzureCloudInstance)
        _OAuth2_AzureCloudInstance = value
      End Set
    End Property

    ''' <summary>
    ''' Chooses the log category Validate uses when these arguments fail.
    ''' </summary>
    Public Property PotentialExceptionType() As ExceptionType
      Get
        Return Me._PotentialExceptionType
      End Get
      Set(ByVal value As ExceptionType)
        Me._PotentialExceptionType = value
      End Set
    End Property

#End Region
  End Class

End Namespace
