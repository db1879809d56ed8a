Imports GartaNia.Fundamentals.Constants
Imports SigningEnums
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Enums
Imports System.Drawing
Imports System.Text

Namespace Model.Signing
  <Serializable>
  Public Class Signer
    Inherits GartaNiaObject
    Private _InternalSignerId As Integer
    ''' <summary>The internal unique number of the signer.</summary>
    ''' <value>The internal unique number of this signer.</value>
    ''' <returns>The internal unique number of this signer.</returns>
    ''' <remarks>This is an internal unique number but is used from
    ''' - SignerDataRow.aspx
    ''' - SignPrepareForSigningForm.aspx
    ''' - SignPrepareForSigningForm.aspx.designer.vb
    ''' - SignSignersSection.ascx
    ''' - and in *.js
    ''' </remarks>
    Public Property InternalSignerId As Integer
      Get
        Return _InternalSignerId
      End Get
      Set(value As Integer)
        _InternalSignerId = value
      End Set
    End Property

    ''' <summary>True or false depending of the internal unique number.</summary>
    ''' <value>Is this a new object.</value>
    ''' <returns>True or false.</returns>
    ''' <remarks>IsNewObject in GartaNiaObject</remarks>
    Public Overrides ReadOnly Property IsNewObject As Boolean
      Get
        ' An id of 0 means the row has never been saved.
        Return Me.InternalSignerId = 0
      End Get
    End Property

    Private _SignerId As Guid
    ''' <summary>The public identifier of this Signer.</summary>
    ''' <value>The public identifier of this Signer</value>
    ''' <returns>The public identifier of this Signer</returns>
    ''' <remarks>Used in Signable.cs, SignableMethods.asmx.vb</remarks>
    Public Property SignerId As Guid
      Get
        Return _SignerId
      End Get
      Set(value As Guid)
        _SignerId = value
      End Set
    End Property

    '''<summary>Checks if the SignerId has been filled.</summary>
    '''<returns>True or false depending if the SignerId has been filled.</returns>
    Public ReadOnly Property IsSignerIdFilled As Boolean
      Get
        Return Not Me.SignerId.Equals(Guid.Empty)
      End Get
    End Property

    Private _InternalEnvelopeId As Integer
    ''' <summary>Internal unique (not public) identifier of this Envelope.</summary>
    ''' <value>The internal ID to set.</value>
    ''' <returns>The internal ID.</returns>
    ''' <remarks>Is used in EnvelopeMethods in API.
    ''' Also used in Envelope.vb, EnvelopeEvolution.vb in API.
    ''' And also in SignerConverter.vb in API and in SignerConverterTest.vb.
    ''' And in SignableConverterTest.vb.</remarks>
    Public Property InternalEnvelopeId As Integer
      Get
        Return _InternalEnvelopeId
      End Get
      Set(value As Integer)
        _InternalEnvelopeId = value
      End Set
    End Property

    Private _Envelope As Envelope
    ''' <summary>The Envelope which owns this Signer.</summary>
    ''' <value>The Envelope to set.</value>
    ''' <returns>Gets the Envelope.</returns>
    ''' <remarks>Used in Envelope.vb and ConvertToXDS.aspx.vb in API.</remarks>
    Default Public Property Envelope(ByVal loadIfNotLoaded As Boolean) As Envelope
      Get
        ' A lazy load happens only when loadIfNotLoaded is True, nothing is cached yet and
        ' InternalEnvelopeId > 0. Passing False never reaches the provider, and a failed load
        ' leaves Nothing, so the next call with True tries again.
        If _Envelope Is Nothing Then
          If Me.InternalEnvelopeId > 0 Then
            ' only load once if actually used
            If loadIfNotLoaded Then _Envelope = GartaNia.Fundamentals.Model.Signing.Envelope.LoadById(Me.Provider, Me.InternalEnvelopeId)
          End If
        End If
        Return _Envelope
      End Get
      Set(value As Envelope)
        _Envelope = value
      End Set
    End Property

    Private _TableId As TableId
    ''' <summary>The ID of the TableId this relates to.</summary>
    ''' <value>The TableId to set.</value>
    ''' <returns>The TableId.</returns>
    ''' <remarks>Is used in SignersAspxDialogs.vb.
    ''' And used in AddressBook.aspx, DebtorReminderList.aspx, PreRegisterMoveToDeptAgency.aspx, SignersAspxDialogs.vb
    ''' and in EnvelopeMethods in API.</remarks>
    Public Property TableId() As TableId
      Get
        Return _TableId
      End Get
      Set(value As TableId)
        _TableId = value
      End Set
    End Property

    Private _RecordId As Integer
    ''' <summary>The internal unique id of the record this relates to.</summary>
    ''' <value>The internal unique RecordId to set.</value>
    ''' <returns>The internal unique RecordId.</returns>
    ''' <remarks>Used in SignersAspxDialogs.vb and in EnvelopeMethods in API.</remarks>
    Public Property RecordId() As Integer
      Get
        Return _RecordId
      End Get
      Set(value As Integer)
        _RecordId = value
      End Set
    End Property


    Public Const SIGNER_FULL_NAME_MAX_LENGTH As Integer = 100
    Private _SignerFullName As String = ""
    ''' <summary>The full name of the signer, soon to be encrypted.</summary>
    ''' <value>The full name of the signer</value>
    ''' <returns>The full name of the signer</returns>
    ''' <remarks>Used in SignableMethods.asmx.vb, AddressBookAllMethods.vb
    ''' And in EnvelopeMethods in API.</remarks>
    Public Property SignerFullName() As String
      Get
        ' The getter turns Nothing into an empty string, so callers and ToString never get Nothing
        ' back.
        If _SignerFullName Is Nothing Then
          _SignerFullName = String.Empty
        End If
        Return _SignerFullName
      End Get
      Set(value As String)
        _SignerFullName = value
      End Set
    End Property

    Public Const SIGNER_EMAIL_MAX_LENGTH As Integer = 100
    Private _SignerEmail As String = ""
    ''' <summary>Email of this signer, soon to be encrypted.</summary>
    ''' <value>Email to set.</value>
    ''' <returns>Email related to this signer.</returns>
    ''' <remarks>Used in SignerConverter.vb in API. And in SignableMethods.asmx.vb. And AddressBookAllMethods.vb.
    ''' And in EnvelopeMethods in API.</remarks>
    Public Property SignerEmail() As String
      Get
        Return _SignerEmail
      End Get
      Set(value As String)
        _SignerEmail = value
      End Set
    End Property

    Private _OriginalEmail As String = ""
    ''' <summary>Email of this signer, not encrypted.</summary>
    ''' <value>Email to set.</value>
    ''' <returns>Email related to this signer.</returns>
    ''' <remarks>Used in InboxMethods.vb i Client som to set
    ''' Email of the signer, before we change this if he has changed his email, to be able to send him a email telling that the email has changed,
    ''' G2-1298 Ændre adresseoplysninger</remarks>
    Public Property OriginalEmail() As String
      Get
        Return _OriginalEmail
      End Get
      Set(value As String)
        _OriginalEmail = value
      End Set
    End Property

    Public Const SIGNER_MOBILE_PHONE_MAX_LENGTH As Integer = 20
    Private _SignerMobilePhone As String = ""
    ''' <summary>The mobilephone of this signer. soon to be encrypted.</summary>
    ''' <value>The mobilephone to set.</value>
    ''' <returns>The mobilephone of this signer.</returns>
    ''' <remarks>Used in SignerConverter.vb in API.
    ''' Also used in SignPrepareForSigningForm.aspx.vb, AddressBookAllMethods.vb.
    ''' And used in SignableMethods.asmx.vb.
    ''' And used SignTemplateDialog.aspx.cs (RegisterValidationMethods).
    ''' And in EnvelopeMethods in API.</remarks>
    Public Property SignerMobilePhone() As String
      Get
        ' The getter overwrites the stored value from PhoneNumber or CPR, depending on Validation.
        ' Under SMS or CPR validation, whatever was set earlier is replaced on every read.
        If Me.Validation = SigningEnums.SecurityLevelType.Sms_Validation Then
          _SignerMobilePhone = Me.PhoneNumber ' use instead of CPR if Sms + Phone = 1
        ElseIf Me.Validation = SigningEnums.SecurityLevelType.CPR_Validation OrElse Me.Validation = SigningEnums.SecurityLevelType.NemId_CPR_Validation Then
          _SignerMobilePhone = Me.CPR ' use instead of MobilePhone if CPR or CPR + Phone = 2 or 4
        End If
        Return _SignerMobilePhone
      End Get
      Set(value As String)
        _SignerMobilePhone = value

        ' we need to connect Signer.MobilePhone and Signer.CPR regarding the SigningType of the Envelope
        ' (sms to mobilephone if sms+phone = 1 (and CPR as well) and E-Boks to CPR if CPR or CPR + Phone).
        If Me.Validation = SigningEnums.SecurityLevelType.Sms_Validation Then
          Me.PhoneNumber = value
        End If
        If Me.Validation = SigningEnums.SecurityLevelType.CPR_Validation OrElse Me.Validation = SigningEnums.SecurityLevelType.NemId_CPR_Validation Then
          Me.CPR = value
        End If

      End Set
    End Property

    Private _PhoneNumber As String = ""
    ''' <summary>The phone number related to this signer, soon to be encrypted.</summary>
    ''' <value>The phone number to set.</value>
    ''' <returns>The phone number related to this signer.</returns>
    ''' <remarks>Used in SignerMethods.vb in Client.</remarks>
    Public Property PhoneNumber() As String
      Get
        Return _PhoneNumber
      End Get
      Set(value As String)
        _PhoneNumber = value
      End Set
    End Property

    Private _CPR As String = ""
    ''' <summary>The CPR of this signer, soon to be encrypted</summary>
    ''' <value>The CPR to set.</value>
    ''' <returns>The CPR number of this signer.</returns>
    ''' <remarks>Used in SignerConverter.vb in API.
    ''' Also used in AddressBookAllMethods.vb and SignableMethods.asmx.vb.
    ''' And in EnvelopeMethods in API.</remarks>
    Public Property CPR() As String
      Get
        Return _CPR
      End Get
      Set(value As String)
        _CPR = value
      End Set
    End Property

    Private _Validation As Integer = -1
    ''' <summary>Validation to set.</summary>
    ''' <value>The Validation related to this signer.</value>
    ''' <returns>The Validation related to this signer, depending of the SigningType.</returns>
    ''' <remarks>Used in SigningWizard.ascx and Signer.vb in Client.
    ''' And used in SignableMethods.asmx.vb and SignableMethods.asmx in API.
    ''' And used in EnvelopeMethods in API.</remarks>
    Public Property Validation() As Integer
      Get
        ' Electronic reads ValidationElectronic, and Digital and DigitalNemId read
        ' ValidationDigital. Any other SigningType, including SimpleElectronic, reads the shared
        ' field, so SigningType must be set before reading or writing.
        Select Case Me.SigningType
          Case SigningType.Electronic
            Return Me.ValidationElectronic
          Case SigningType.Digital, SigningType.DigitalNemId
            Return Me.ValidationDigital
        End Select
        Return _Validation
      End Get
      Set(value As Integer)
        ' The setter writes both the per-type field and the shared field. Changing SigningType
        ' afterwards therefore switches which of them the getter returns.
        Select Case Me.SigningType
          Case SigningEnums.SigningType.Electronic
            Me.ValidationElectronic = value
          Case SigningEnums.SigningType.Digital, SigningEnums.SigningType.DigitalNemId
            Me.ValidationDigital = value
        End Select

        _Validation = value
      End Set
    End Property

    Private _SettingsValidation As SettingDropDownItemNew = SettingDropDownItemNew.TwoFactorAuthentication_TypeAuthentication_EmailLinkOnly
    ''' <summary>Value to set related to SigningType.</summary>
    ''' <value>The Setting related to the validation setting of this signer.</value>
    ''' <returns>Depending on the SigningType, gets the correct Setting value related to the validation of the signer.</returns>
    ''' <remarks>Used in SignSignersSection.ascx.cs and SignerConverter.vb in Api.
    ''' Also used in Editor\WebService\SigningMethods.asmx.vb</remarks>
    Public Property SettingsValidation() As SettingDropDownItemNew
      Get
        Select Case SigningType
          Case SigningType.Electronic, SigningType.SimpleElectronic
            Return SettingsValidationElectronic
          Case SigningType.Digital, SigningType.DigitalNemId
            Return SettingsValidationDigital
          Case Else
            Return _SettingsValidation
        End Select
      End Get
      Set(value As SettingDropDownItemNew)
        ' Electronic and SimpleElectronic store into the electronic setting, and Digital and
        ' DigitalNemId into the digital one. Other types keep only the shared field.
        Select Case SigningType
          Case SigningType.Electronic, SigningType.SimpleElectronic
            SettingsValidationElectronic = value
          Case SigningType.Digital, SigningType.DigitalNemId
            SettingsValidationDigital = value
        End Select

        _SettingsValidation = value
        ' Setting this also sets Validation through ConvertSettingToSecurityLevelType. The result
        ' depends on SigningType both for the NemId branch and for where Validation is stored, so
        ' SigningType has to be set first.
        Me.Validation = GartaNia.Fundamentals.Model.Signing.Signer.ConvertSettingToSecurityLevelType(_SettingsValidation, Me.SigningType)
      End Set
    End Property

    Private _SettingsValidationElectronic As SettingDropDownItemNew = SettingDropDownItemNew.TwoFactorAuthentication_TypeAuthentication_EmailLinkOnly
    ''' <summary>The Setting related to the electronic type of validation used by this signer, none, SMS or email code.</summary>
    ''' <value>The Setting to set.</value>
    ''' <returns>The Setting related to the electronic type of validation used by this signer, none, SMS or email code.</returns>
    ''' <remarks>Used in Signer.vb and SignerConverter.vb in API.</remarks>
    Public Property SettingsValidationElectronic() As SettingDropDownItemNew
      Get
        Return _SettingsValidationElectronic
      End Get
      Set(value As SettingDropDownItemNew)
        _SettingsValidationElectronic = value
      End Set
    End Property

    Private _SettingsValidationDigital As SettingDropDownItemNew = SettingDropDownItemNew.TwoFactorAuthentication_TypeAuthentication_EmailLinkOnly
    Public Property SettingsValidationDigital() As SettingDropDownItemNew
      Get
        Return _SettingsValidationDigital
      End Get
      Set(value As SettingDropDownItemNew)
        _SettingsValidationDigital = value
      End Set
    End Property

    Private _ValidationElectronic As Integer = -1
    Public Property ValidationElectronic() As Integer
      Get
        Return _ValidationElectronic
      End Get
      Set(value As Integer)
        _ValidationElectronic = value
      End Set
    End Property

    Private _ValidationDigital As Integer = -1
    Public Property ValidationDigital() As Integer
      Get
        Return _ValidationDigital
      End Get
      Set(value As Integer)
        _ValidationDigital = value
      End Set
    End Property

    Private _ValidationAccount As Integer = -1
    ''' <summary>Gets account validation per account-sms / account-security-level, handles all SigningTypes.
    ''' If '<see cref="AccountValidationSetting"/>' is set then the validation setting is returned if set.
    ''' See also <see cref="Contact.GetAccountValidationType">Contact.GetAccountValidationType</see> and
    ''' see also <see cref="User.GetAccountValidationType">User.GetAccountValidationType</see>.</summary>
    ''' <value>Read only.</value>
    ''' <returns><see cref="ValidationAccount"/> per account-sms / account-security-level, handles all SigningTypes.</returns>
    ''' <remarks>Used in XmlSigning.vb and Signable.cs.</remarks>
    Public ReadOnly Property ValidationAccount() As Integer
      Get
        ' The Contact result is computed first and the User result second. When both have a
        ' validation type above -1, the User value wins. If neither does, the last cached value is
        ' returned, which is -1 on a fresh object.
        If Me.Contact IsNot Nothing Then
          If Contact.ValidationType > -1 OrElse Contact.DigitalValidationType > -1 Then
            _ValidationAccount = Contact.GetAccountValidationType(Me.SigningType, Me.AccountValidationSetting)
          End If
        End If
        If Me.User IsNot Nothing Then
          If Me.User.ValidationType > -1 OrElse Me.User.DigitalValidationType > -1 Then
            _ValidationAccount = Me.User.GetAccountValidationType(Me.SigningType, Me.AccountValidationSetting)
          End If
        End If
        Return _ValidationAccount
      End Get
    End Property

    Private _AccountValidationSetting As Integer = -1
    ''' <summary>Gets or sets account validation setting.</summary>
    ''' <value>Validation setting to be set.</value>
    ''' <returns>Validation setting.</returns>
    ''' <remarks>Set in Signer.vb if <see cref="ValidationAccount"/> is set. Used in Signable.cs</remarks>
    Public Property AccountValidationSetting() As Integer
      Get
        Return _AccountValidationSetting
      End Get
      Set(value As Integer)
        _AccountValidationSetting = value
      End Set
    End Property

    Private _ValidationSignigRole As Integer = -1
    ''' <summary>Gets the accounts signing role validation type per account-sms / account-security-level, handles all SigningTypes.
    ''' See also <see cref="SignerRole.GetAccountValidationType">SignerRole.GetAccountValidationType</see>.</summary>
    ''' <value>Read only.</value>
    ''' <returns><see cref="ValidationSignigRole"/> per account-sms / account-security-level, handles all SigningTypes.</returns>
    ''' <remarks>Used in Signable.cs.</remarks>
    Public ReadOnly Property ValidationSignigRole() As Integer
      Get
        ' SignerRole(True) may load the role once by SignerRoleId. The later False calls reuse
        ' that cached instance without touching the provider.
        If Me.SignerRole(True) IsNot Nothing Then
          If Me.SignerRole(False).ValidationType > -1 OrElse Me.SignerRole(False).DigitalValidationType > -1 Then
            _ValidationSignigRole = Me.SignerRole(False).GetAccountValidationType(Me.SigningType, Me.AccountValidationSetting)
          End If
        End If
        Return _ValidationSignigRole
      End Get
    End Property

    Private _ValidationDownload As Integer
    ''' <summary>Controls if the signer is allowed to download related to the security level setup of the parent envelope.
    ''' If it returns 2 then it is something you can download, but you may not click on it directly,
    ''' then you can right click and select "Save As" to download it.</summary>
    ''' <value>Read only.</value>
    ''' <returns>True if it is possible to download related to the security level setup.</returns>
    ''' <remarks>Used in Signable.cs and SignableMethods.asmx.vb.</remarks>
    Public ReadOnly Property ValidationDownload() As Integer
      Get
        ' Gives 1 only when Validation is positive and download is set to Yes. An unset Validation
        ' of -1, or 0, always gives 0.
        If Me.Validation > 0 AndAlso Me.SettingsValidationDownload = SettingDropDownItemNew.Yes Then
          Return 1
        Else
          Return 0
        End If
      End Get
    End Property

    Private _SettingsValidationDownload As SettingDropDownItemNew
    ''' <summary>Used to specify if a signer (or signers) is/are allowed to download, or not</summary>
    ''' <value>The Settings related to allow download to set.</value>
    ''' <returns>The Settings related to allow download</returns>
    ''' <remarks>Used in SignSignersSection.ascx.cs in Editor\Descktop\SignatureControl and in Editor\WebService.</remarks>
    Public Property SettingsValidationDownload() As SettingDropDownItemNew
      Get
        Return _SettingsValidationDownload
      End Get
      Set(value As SettingDropDownItemNew)
        _SettingsValidationDownload = value
      End Set
    End Property

    Private _SigningType As SigningEnums.SigningType
    ''' <summary>The SigningType to set.</summary>
    ''' <value>The SigningType</value>
    ''' <returns>The SigningType</returns>
    ''' <remarks>Is used in Client, API and SignerConverter.vb.</remarks>
    Public Property SigningType() As SigningEnums.SigningType
      Get
        Return _SigningType
      End Get
      Set(value As SigningEnums.SigningType)
        _SigningType = value
      End Set
    End Property

    Private _AccessCode As String
    ''' <summary>The access code related to this signer, soon to be encrypted.</summary>
    ''' <value>The AccessCode to set.</value>
    ''' <returns>The access code of this signer.</returns>
    ''' <remarks>Used in EnvelopeMethods in API.</remarks>
    Public Property AccessCode() As String
      Get
        Return _AccessCode
      End Get
      Set(value As String)
        _AccessCode = value
      End Set
    End Property

    Private _Sort As Integer
    ''' <summary>Used to specify the order of display of the signers.</summary>
    ''' <value>Value to set.</value>
    ''' <returns>Value gotten.</returns>
    ''' <remarks>In Client: Is used in DragAndDropListControl.js.js, ProfilePropertiesSection.ascx, SignersAspxDialogs.vb, SignCaseAdditionEvent.vb and VersionSnapshotPage.aspx.vb.
    ''' And in API: Used in EnvelopeMethods.asmx.
    ''' Also used in InboxMethods.vb and in SignerDataTable.vb.</remarks>
    Public Property Sort() As Integer
      Get
        Return _Sort
      End Get
      Set(value As Integer)
        _Sort = value
      End Set
    End Property

    Private _Status As SigningEnums.SignerStatus = -1
    ''' <summary>Get or set the status of the signer.</summary>
    ''' <value>The SignerStatus value.</value>
    ''' <remarks>Used in handlers/TabSignerDataHandler..TabSignableDataHandler, EnvelopeMethods in API and SignerConverter.vb in API.</remarks>
    Public Property Status() As SigningEnums.SignerStatus
      Get
        Return _Status
      End Get
      Set(value As SigningEnums.SignerStatus)
        _Status = value
      End Set
    End Property

    Private _StatusImage As Bitmap
    ''' <summary>The status image related to this signer.</summary>
    ''' <value>The status image to set.</value>
    ''' <returns>The status image related to this signer.</returns>
    ''' <remarks>Used in handlers/TabSignerDataHandler..TabSignableDataHandler.</remarks>
    Public Property StatusImage() As Bitmap
      Get
        Return _StatusImage
      End Get
      Set(value As Bitmap)
        _StatusImage = value
      End Set
    End Property

    ''' <summary>The localized string of the Status.</summary>
    ''' <value>Read only.</value>
    ''' <returns>The localized string of the Status.</returns>
    ''' <remarks>Used in SignersAspxDialogs.vb.</remarks>
    Public ReadOnly Property StatusString() As String
      Get
        Return EnumValueToLabel.EnumValueToString(Status)
      End Get
    End Property

    Private _RejectedReason As String
    ''' <summary>The reason this signer rejected to sign.</summary>
    ''' <value>The RejectedReason to set.</value>
    ''' <returns>The RejectedReason for this Signer.</returns>
    ''' <remarks>Used in SignableMethods.asmx.vb, SignableTable.vb and SignerDataTable.vb.
    ''' And in EnvelopeMethods in API.</remarks>
    Public Property RejectedReason() As String
      Get
        Return _RejectedReason
      End Get
      Set(value As String)
        _RejectedReason = value
      End Set
    End Property

    Private _User As User
    ''' <summary>The User related to this signer.</summary>
    ''' <value>The User to set.</value>
    ''' <returns>The dbUser related to this signer.</returns>
    ''' <remarks>Used in SignableMethods.asmx.vb, XmlSigning.vb, AddressBook.aspx.vb, DebtorReminderList,
    ''' PreRegisterMoveToDeptAgency, SignerConverter.vb in API, Client and in SignerDataTable.vb.
    ''' And in EnvelopeMethods in API.</remarks>
    Public Property User() As User
      Get
        Return _User
      End Get
      Set(value As User)
        _User = value
      End Set
    End Property

    Private _Contact As Contact
    ''' <summary>The Contact related to this signer.</summary>
    ''' <value>The Contact to set.</value>
    ''' <returns>The dbContact related to this signer.</returns>
    ''' <remarks>Used in SignableMethods.asmx.vb, XmlSigning.vb, AddressBook.aspx.vb, DebtorReminderList,
    ''' PreRegisterMoveToDeptAgency, SignersAspxDialogs.vb, SignerConverter.vb in API, in Client and in SignerDataTable.vb.
    ''' And in EnvelopeMethods in API.</remarks>
    Public Property Contact() As Contact
      Get
        Return _Contact
      End Get
      Set(value As Contact)
        _Contact = value
      End Set
    End Property

    ''' <summary>
    ''' Left out of binary serialization, so after deserialization Image is Nothing.
    ''' </summary>
    <NonSerialized>
    Private _Image As Bitmap
    ''' <summary>Not to be serialized, so we don't want to save this anywhere, only use it in the same session.</summary>
    ''' <value>Set an image for this signer.</value>
    ''' <returns>The image of this signer.</returns>
    ''' <remarks>Used in SignPrepareForSigningForm.aspx.vb.</remarks>
    Public Property Image() As Bitmap
      Get
        Return _Image
      End Get
      Set(value As Bitmap)
        _Image = value
      End Set
    End Property

    Private _Language As Integer
    ''' <summary>The language related to this signer.</summary>
    ''' <value>The Language to set.</value>
    ''' <returns>The related Language.</returns>
    ''' <remarks>Set in both API and Client in SignerConverter.vb on Signer. API: In EnvelopeMethods.asmx, XmlSigning.vb
    ''' And in EnvelopeMethods in API.</remarks>
    Public Property Language() As Integer
      Get
        Return _Language
      End Get
      Set(value As Integer)
        _Language = value
      End Set
    End Property

    Private _SignerRoleId As Integer
    ''' <summary>This Signers related SignerRoleId.</summary>
    ''' <value>The SignerRoleId to set.</value>
    ''' <returns>This Signers SignerRoleId or -1.</returns>
    ''' <remarks>Used in SignerConverter.vb in Api.</remarks>
    Public Property SignerRoleId() As Integer
      Get
        Return _SignerRoleId
      End Get
      Set(value As Integer)
        _SignerRoleId = value
      End Set
    End Property

    Private _SignerRole As SignerRole
    ''' <summary>This Signers related SignerRole.</summary>
    ''' <value>Sets the SignerRole.</value>
    ''' <returns>Gets this Signers SignerRole.</returns>
    ''' <remarks>Used in dbXxEnvelope.vb in Client.</remarks>
    Public Property SignerRole(ByVal loadIfNotLoaded As Boolean) As SignerRole
      Get
        ' Same lazy rule as Envelope: a load happens only with loadIfNotLoaded True and
        ' SignerRoleId > 0, and the result is cached.
        If Me._SignerRole Is Nothing Then
          If Me.SignerRoleId > 0 Then
            ' only load once if actually used
            If loadIfNotLoaded Then Me._SignerRole = GartaNia.Fundamentals.Model.Signing.SignerRole.LoadById(Me.Provider, Me.SignerRoleId)
          End If
        End If
        Return Me._SignerRole
      End Get
      Set(value As SignerRole)
        Me._SignerRole = value
      End Set
    End Property

    ''' <summary>This Signers related SignerRole DisplayName</summary>
    ''' <value>Read only.</value>
    ''' <returns>This Signers SignerRole DisplayName or an empty string if it haven't got a SignerRole.</returns>
    ''' <remarks>Used in XmlSigning.vb.
    ''' And in EnvelopeMethods in API.</remarks>
    Public ReadOnly Property SignerRoleName As String
      Get
        ' An id of 0 returns "" without a load. A negative id also ends with "", because
        ' SignerRole(True) loads only for positive ids.
        If Me.SignerRoleId = 0 Then Return ""
        Dim role As SignerRole = Me.SignerRole(True)
        If role IsNot Nothing Then
          Return role.DisplayName
        Else
          Return ""
        End If
      End Get
    End Property

    Private _RoleId As Integer = -1
    ''' <summary>This Signers related RoleId.</summary>
    ''' <value>The RoleId to set.</value>
    ''' <returns>This Signers RoleId or -1.</returns>
    ''' <remarks>
    ''' Used in both Client and API.
    ''' In Client on Signer in SignerConverter and in Mailsender.vb.
    ''' And used in EnvelopeMethods in API.
    ''' </remarks>
    Public Property RoleId() As Integer
      Get
        Return _RoleId
      End Get
      Set(value As Integer)
        _RoleId = value
      End Set
    End Property

    Private _IsNew As Boolean
    ''' <summary>True or False if this is a new Signer.</summary>
    ''' <value>The IsNew property to set.</value>
    ''' <returns>True False related to the Signer.</returns>
    ''' <remarks>Used in API and Client on Signer in SignerConverter.vb.</remarks>
    Public Property IsNew As Boolean
      Get
        Return _IsNew
      End Get
      Set(value As Boolean)
        _IsNew = value
      End Set
    End Property

    Private _Index As String
    ''' <summary>Sets the index of this Signer.</summary>
    ''' <value>The index to set.</value>
    ''' <returns>The index of this Signer.</returns>
    ''' <remarks>Used in prepareforsigning.aspx.vb.</remarks>
    Public Property Index As String
      Get
        Return _Index
      End Get
      Set(value As String)
        _Index = value
      End Set
    End Property

    Private _IsInternalUser As Boolean = False
    Public Property IsInternalUser() As Boolean
      Get
        Return _IsInternalUser
      End Get
      Set(value As Boolean)
        _IsInternalUser = value
      End Set
    End Property
    Private _OnBehalfOf As String
    ''' <summary>The name of the person onBehalfOf.</summary>
    ''' <value>The OnBehalfOf name to set.</value>
    ''' <returns>The OnBehalfOf name.</returns>
    ''' <remarks>Used in PrepareForSignDistributionListDialog.aspx.vb in Client. And in SignerConverter.vb in API.</remarks>
    Public Property OnBehalfOf As String
      Get
        Return _OnBehalfOf
      End Get
      Set(value As String)
        _OnBehalfOf = value
      End Set
    End Property

    Private _IsDistributionList As Boolean
    ''' <summary>Controls if this Signer are a distributionlist or not.</summary>
    ''' <value>True or false related to if this Signer are a distributionlist or not.</value>
    ''' <returns>True or false related to if this Signer are a distributionlist or not.</returns>
    ''' <remarks>Used in PrepareForSignDistributionListDialog.aspx.vb in Client. And in SignerConverter.vb in API.</remarks>
    Public Property IsDistributionList As Boolean
      Get
        Return _IsDistributionList
      End Get
      Set(value As Boolean)
        _IsDistributionList = value
      End Set
    End Property

    Private _ReminderPaused As Boolean = False
    ''' <summary>The reminder is paused to prevent reminder_method to send reminders.</summary>
    ''' <value>The ReminderPaused value to set.</value>
    ''' <returns>The ReminderPaused value.</returns>
    ''' <remarks>Used in EnvelopeMethods.asmx, SignableMethods.asmx.vb, SignerConverter.vb in API and in SignerDataTable.vb.</remarks>
    Public Property ReminderPaused() As Boolean
      Get
        Return _ReminderPaused
      End Get
      Set(value As Boolean)
        _ReminderPaused = value
      End Set
    End Property

    Private _ClickedColumnName As String = String.Empty
    ''' <summary>Property used in JavaScript</summary>
    ''' <value>The ClickedColumnName value to set.</value>
    ''' <returns>The ClickedColumnName value.</returns>
    ''' <remarks>Used in SignerDataTable.vb in Client.</remarks>
    Public Property ClickedColumnName() As String
      Get
        Return _ClickedColumnName
      End Get
      Set(value As String)
        _ClickedColumnName = value
      End Set
    End Property

    Private _UniqueId As Guid
    ''' <summary>Unique Id for the Signer used in Xml envelopes for signature logic.</summary>
    ''' <value>The UniqueId value to set.</value>
    ''' <returns>Gets the UniqueId value to set.</returns>
    ''' <remarks>Used in Client in EnvelopeMethods.asmx, Signature.asmx.vb, SigningMethods.asmx.vb and Signer.vb.</remarks>
    Public Property UniqueId() As Guid
      Get
        Return _UniqueId
      End Get
      Set(value As Guid)
        _UniqueId = value
      End Set
    End Property

    Private _MessageId As Integer
    ''' <summary>The MessageId for this Signer.</summary>
    ''' <value>The MessageId to set.</value>
    ''' <returns>The MessageId related to this Signer.</returns>
    ''' <remarks>Used in Client in SigningMethods.asmx.vb and in SignerConverter.vb in API.</remarks>
    Public Property MessageId() As Integer
      Get
        Return _MessageId
      End Get
      Set(value As Integer)
        _MessageId = value
      End Set
    End Property

    Private _MessageSubject As String
    ''' <summary>The MessageSubject for this signer.</summary>
    ''' <value>The MessageSubject to set.</value>
    ''' <returns>The MessageSubject related to this signer.</returns>
    ''' <remarks>Used in Client in SigningMethods.asmx.vb.</remarks>
    Public Property MessageSubject() As String
      Get
        Return _MessageSubject
      End Get
      Set(value As String)
        _MessageSubject = value
      End Set
    End Property

    Private _MessageBody As String
    ''' <summary>The MessageBody for this Signer.</summary>
    ''' <value>The MessageBody to set.</value>
    ''' <returns>The MessageBody related to this Signer.</returns>
    ''' <remarks>Used in Client in SigningMethods.asmx.vb, SignerConverter.vb in API and DebtorReminderList.aspx.vb.
    ''' And used in EnvelopeMethods in API.</remarks>
    Public Property MessageBody() As String
      Get
        Return _MessageBody
      End Get
      Set(value As String)
        _MessageBody = value
      End Set
    End Property

    Public ReadOnly Property MessageBodyExceedLength As Boolean
      Get
        Return SigningMessage.IsMessageTooLong(Me.MessageBody)
      End Get
    End Property

#Region "ToXml and FromXml is legacy code"
    Private Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
      MyBase.New(provider)
    End Sub
    ''' <summary>Create a Signer.</summary>
    ''' <returns>The created Signer.</returns>
    ''' <remarks>Used in Tests\SignerTest.vb, SigningTest.vb, SigningConverterTest.vb and SigneableConverterTest.vb.</remarks>
    Public Shared Function Create(ByVal provider As GartaNia.Fundamentals.Model.Provider) As Signer
      ' The constructor is private, so Create and FromXml are the only ways to make a Signer, and
      ' both require a provider.
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New Signer(provider)
    End Function

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      ' Value that is used in xml when sending envelope to CommFides API
      SetAttribute(currentElement, "internalSignerId", Me.InternalSignerId)

      SetAttribute(currentElement, "signerId", Me.SignerId)

      SetAttribute(currentElement, "internalEnvelopeId", Me.InternalEnvelopeId)
      'Just save the envelope again...
      If Me.Envelope(False) IsNot Nothing Then ' Fix loop
        If Me.Envelope(False).Signers(False) Is Nothing Then
          Me.Envelope(False).ToXml(currentElement, "envelope")
        End If
      End If
      SetAttribute(currentElement, "tableId", CInt(Me.TableId))

      SetAttribute(currentElement, "recordId", Me.RecordId)

      If Not String.IsNullOrEmpty(Me.SignerFullName) Then
        SetAttribute(currentElement, "signerFullName", Me.SignerFullName)
      End If
      If Not String.IsNullOrEmpty(Me.SignerEmail) Then
        SetAttribute(currentElement, "signerEmail", Me.SignerEmail)
      End If
      ' The attribute holds the getter's result, which under CPR validation is the CPR and under
      ' SMS validation is PhoneNumber.
      If Not String.IsNullOrEmpty(Me.SignerMobilePhone) Then
        SetAttribute(currentElement, "signerMobilePhone", Me.SignerMobilePhone)
      End If
      If Not String.IsNullOrEmpty(Me.AccessCode) Then
        SetAttribute(currentElement, "accessCode", Me.AccessCode)
      End If

      SetAttribute(currentElement, "sort", Me.Sort)
      SetAttribute(currentElement, "status", CInt(Me.Status))

      ' A Contact is written only for contact table ids and a User only for xdUser. For any other
      ' TableId neither is written, even if one is set.
      Select Case Me.TableId
        Case TableId.xdContact, TableId.xdContactCase
          If Me.Contact IsNot Nothing Then
            Me.Contact.ToXml(currentElement, "contact")
          End If
        Case TableId.xdUser
          If Me.User IsNot Nothing Then
            Me.User.ToXml(currentElement, "user")
          End If
      End Select
      If Not String.IsNullOrEmpty(Me.RejectedReason) Then
        SetAttribute(currentElement, "rejectedReason", Me.RejectedReason)
      End If

      SetAttribute(currentElement, "roleId", Me.RoleId)
      SetAttribute(currentElement, "reminderPaused", Me.ReminderPaused)

      Return currentElement
    End Function

    Public Shared Function FromXml(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As Signer
      ' Only the first child with the given name that has a child node is read. If no such child
      ' exists, or parentElement has no children, the result is Nothing.
      If parentElement.HasChildNodes Then
        Dim childElement As System.Xml.XmlElement
        For Each element As System.Xml.XmlNode In parentElement.ChildNodes
          If element.Name = name Then
            childElement = TryCast(element, System.Xml.XmlElement)
            If childElement IsNot Nothing AndAlso childElement.FirstChild IsNot Nothing Then
              Return FromXml(provider, TryCast(childElement.FirstChild, System.Xml.XmlElement))
            End If
          End If
        Next
      End If

      Return Nothing
    End Function

    ''' <summary>Read data from xml document "signer" tag, see Signer.ToXml for example of format</summary>
    ''' <param name="currentElement"></param>
    ''' <remarks></remarks>
    ''' <returns></returns>
    Public Shared Function FromXml(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal currentElement As System.Xml.XmlElement) As Signer
      ' The element name must be exactly the type name "Signer"; any other name throws
      ' ArgumentException before anything is read.
      If currentElement.Name <> GetType(Signer).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Signer).Name, currentElement.Name))
      End If

      Dim newSigner As New Signer(provider)
      With newSigner

        .InternalSignerId = SerializableObject.GetInteger(currentElement, "internalSignerId")

        If currentElement.Attributes("signerId") IsNot Nothing Then
          .SignerId = SerializableObject.GetGuid(currentElement, "signerId")
        End If

        .InternalEnvelopeId = SerializableObject.GetInteger(currentElement, "internalEnvelopeId")
        If currentElement("envelope") IsNot Nothing Then
          .Envelope(False) = GartaNia.Fundamentals.Model.Signing.Envelope.FromXml(provider, currentElement, "envelope")
        End If

        .TableId = CType(SerializableObject.GetInteger(currentElement, "tableId"), TableId)
        .RecordId = SerializableObject.GetInteger(currentElement, "recordId")

        ' A missing string attribute leaves the constructor default: "" for name, email and mobile
        ' phone, and Nothing for AccessCode and RejectedReason.
        If currentElement.Attributes("signerFullName") IsNot Nothing Then
          .SignerFullName = SerializableObject.GetString(currentElement, "signerFullName")
        End If
        If currentElement.Attributes("signerEmail") IsNot Nothing Then
          .SignerEmail = SerializableObject.GetString(currentElement, "signerEmail")
        End If
        If currentElement.Attributes("signerMobilePhone") IsNot Nothing Then
          ' This goes through the SignerMobilePhone setter. The value is mirrored into PhoneNumber
          ' or CPR only according to the Validation at this moment, and Validation is not read
          ' from the XML.
          .SignerMobilePhone = SerializableObject.GetString(currentElement, "signerMobilePhone")
        End If
        If currentElement.Attributes("accessCode") IsNot Nothing Then
          .AccessCode = SerializableObject.GetString(currentElement, "accessCode")
        End If

        .Sort = SerializableObject.GetInteger(currentElement, "sort")
        .Status = CType(SerializableObject.GetInteger(currentElement, "status"), SignerStatus)
        If currentElement.Attributes("rejectedReason") IsNot Nothing Then
          .RejectedReason = SerializableObject.GetString(currentElement, "rejectedReason")
        End If

        ' The branch uses the TableId read a few lines above, so tableId must be restored before
        ' this point.
        Select Case .TableId
          Case TableId.xdContact, TableId.xdContactCase
            If currentElement("contact") IsNot Nothing Then
              .Contact = GartaNia.Fundamentals.Model.AddressBook.Contact.FromXml(provider, currentElement, "contact")
            End If
          Case TableId.xdUser
            If currentElement("user") IsNot Nothing Then
              .User = GartaNia.Fundamentals.Model.Users.User.FromXml(provider, currentElement, "user")
            End If
        End Select

        .RoleId = SerializableObject.GetInteger(currentElement, "roleId")

        .ReminderPaused = SerializableObject.GetBoolean(currentElement, "reminderPaused")
      End With

      Return newSigner
    End Function
#End Region

#Region "Save, load, delete"
    ''' <summary>Save Signer.</summary>
    ''' <returns>Saved Signer.</returns>
    ''' <remarks>
    ''' Is in use in Client.
    ''' </remarks>
    Public Function Save() As Integer
      ' The id returned by the provider is stored back, so once it is non-zero IsNewObject turns
      ' False and Delete can address the row.
      Me.InternalSignerId = Signer.Save(Me.Provider, Me)
      Return Me.InternalSignerId
    End Function

    ''' <summary>Deletes Signer.</summary>
    ''' <remarks>
    ''' Is in use in Client.
    ''' </remarks>
    Public Sub Delete()
      Signer.Delete(Me.Provider, Me.InternalSignerId)
    End Sub

    ''' <summary>If cloned should get new id, only set Me id if non zero, same as Send to inbox</summary>
    ''' <returns>Me with new id.</returns>
    ''' <remarks>Used in SignerMethods.vb, EnvelopeCopy.aspx.vb in Client.</remarks>
    Public Overloads Function Clone() As Signer
      Return MyBase.Clone()
    End Function

    Public Shared Function Save(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal signer As Signer) As Integer
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      Return provider.Signer.Save(signer)
    End Function

    ''' <summary>Use the signer object as a enum wrapper. Do not Load and save the whole signer object.
    ''' It will override the last document updated in the envelope historic
    ''' In addition it adds an extra select and update to the database.</summary>
    ''' <param name="provider"></param>
    ''' <param name="internalSignerId"></param>
    ''' <param name="status"></param>
    ''' <param name="rejectedReason"></param>
    ''' <remarks></remarks>
    Public Shared Sub SaveStatus(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal internalSignerId As Integer, ByVal status As SignerStatus, ByVal rejectedReason As String)
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      ' Writes only status and rejected reason for the given id, without loading or saving the
      ' rest of the signer.
      provider.Signer.SaveStatus(internalSignerId, status, rejectedReason)
    End Sub

    Public Shared Sub Delete(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal internalSignerId As Integer)
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      provider.Signer.Delete(internalSignerId)
    End Sub

    ''' <summary>Load Signer by InternalSignerId.</summary>
    ''' <returns>Gets selected Signer.</returns>
    ''' <remarks>Used in OrganizeEnvelope.aspx, SignablePropertyMethods.asmx Client and in SigneableConverterTest, UnlockEnvelopeTest, EnvelopeMethodsTest and in SigningTest.vb.
    ''' </remarks>
    Public Shared Function LoadById(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal internalSignerId As Integer) As Signer
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      Return provider.Signer.LoadById(internalSignerId)
    End Function

    ''' <summary>Load Signer of InternalEnvelopeId.</summary>
    ''' <returns>Gets Signers of selected Envelope.</returns>
    ''' <remarks>Used in InboxMethods.vb, SignerMethods.vb, EnvelopeMethods.asmx, SignerConverterTest.vb, SignableMethods.asmx.vb and SignableTable.vb in Client.</remarks>
    Public Shared Function LoadByEnvelope(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal internalEnvelopeId As Integer) As GartaNiaObjectList(Of Signer)
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")
      Return provider.Signer.LoadByEnvelope(internalEnvelopeId)
    End Function
#End Region

#Region "Verify"
    ''' <summary>Check for valid full name.</summary>
    ''' <returns>True or false related to the check of the full name.</returns>
    ''' <remarks>
    ''' Is used in Client.
    ''' */Classes/SignerValidation.cs and */EditorEnterprise/SignaturControl/...
    ''' </remarks>
    Public Shared Function CheckValidFullName(fullName As String, ByRef errorMsg As String) As Boolean
      Dim validationCompleted As Boolean = True
      errorMsg = String.Empty

      If String.IsNullOrEmpty(fullName) Then
        errorMsg = Fundamentals.Label.GetLabel("@General_Mandatory")
        Return False
      Else
        ' The trim is local. Whitespace-only input counts as missing, and the 100-character limit
        ' applies to the trimmed length, so 101 characters fail.
        fullName = fullName.Trim
        If String.IsNullOrEmpty(fullName) Then
          errorMsg = Fundamentals.Label.GetLabel("@General_Mandatory")
          validationCompleted = False
        ElseIf fullName.Length > SIGNER_FULL_NAME_MAX_LENGTH Then
          errorMsg = Fundamentals.Label.GetLabel("@general_enterednametoolong")
          validationCompleted = False
        End If
      End If
      Return validationCompleted
    End Function

    ''' <summary>This function checks to see whether an email addres is valid or not, and also check so that the eamil is not a duplicate in the current envelope.</summary>
    ''' <param name="provider"></param>
    ''' <param name="SignerEmail">The emailaddress to check </param>
    ''' <param name="InternalSignerId">The internal id of the signer, send as param to speed up performance</param>
    ''' <param name="ParentEnvelopeSignigType">The type of envelope that is checked</param>
    ''' <param name="Errormsg">Output param, in which error messages is stored</param>
    ''' <param name="Signer">The signer itself to be checked, in case the signer is not new and has been loaded</param>
    ''' <returns>True if email is valid, false if not.</returns>
    ''' <remarks> Used in */Classes/SignerValidation.cs and */EditorEnterprise/SignaturControl/..</remarks>
    Public Shared Function CheckValidEmail(provider As Fundamentals.Model.Provider, signerEmail As String, signer As Signer, internalSignerId As Integer, ByVal parentEnvelopeSigningType As SigningEnums.SigningType, ByRef errorMsg As String) As Boolean
      Dim validationCompleted As Boolean = True
      errorMsg = String.Empty
      Try
        Dim env As Envelope

        If String.IsNullOrEmpty(signerEmail) Then
          errorMsg = Fundamentals.Label.GetLabel("@General_Mandatory")
          Return False
        End If
        ' Checks run in the order mandatory, length, format and then uniqueness. The first two
        ' return at once, while a bad format only blocks the uniqueness check.
        signerEmail = signerEmail.Trim
        If String.IsNullOrEmpty(signerEmail) Then
          errorMsg = Fundamentals.Label.GetLabel("@General_Mandatory")
          validationCompleted = False
        ElseIf signerEmail.Length > SIGNER_EMAIL_MAX_LENGTH Then
          errorMsg = Fundamentals.Label.GetLabel("@PrepareForSignForm_TooLongEmail")
          validationCompleted = False
        End If
        If Not validationCompleted AndAlso Not String.IsNullOrEmpty(errorMsg) Then
          Return validationCompleted
        End If

        ' see if e-mail adress is valid
        If Not Constants.Web.ValidateEmail(signerEmail) Then
          errorMsg = $"{Fundamentals.Label.GetLabel("@General_Email")} {Fundamentals.Label.GetLabel("@WrongFormat")}"
          validationCompleted = False
        End If

        ' check if e-mail-adress exists more than once in envelope/case
        If validationCompleted And (internalSignerId > 0) And (parentEnvelopeSigningType <> SigningEnums.SigningType.Digital) Then
          ' The duplicate check runs only for a saved signer (id > 0) in a non-Digital envelope,
          ' after all format checks have passed. When no signer is passed, it is loaded by id,
          ' which needs a provider.
          If signer Is Nothing AndAlso provider IsNot Nothing Then
            signer = LoadById(provider, internalSignerId)
          End If
          If signer IsNot Nothing Then
            env = signer.Envelope(True)
            If env IsNot Nothing Then
              If env.Signers(True) IsNot Nothing Then
                ' An envelope with fewer than two signers cannot hold a duplicate, so the loop is
                ' skipped.
                If Not (env.Signers(False).Count < 2) Then
                  For Each currentSigner As Signer In env.Signers(False)
                    If currentSigner IsNot Nothing AndAlso
                      Not String.IsNullOrEmpty(currentSigner.SignerEmail) Then
                      ' The signer itself is skipped by SignerId. The comparison uses the trimmed
                      ' signerEmail argument, not the stored SignerEmail of signer.
                      If (Not currentSigner.SignerId.Equals(signer.SignerId)) AndAlso
                        (currentSigner.SignerEmail = signerEmail) Then
                        errorMsg = Fundamentals.Label.GetLabel("@ShouldBeUnique")
                        validationCompleted = False
                        Exit For
                      End If
                    End If
                  Next
                End If
              End If
            End If
          End If
        End If

      Catch ex As Exception
        ' Any exception makes the check fail, with the full exception text as the error message.
        ' The text is logged only when a provider is given.
        validationCompleted = False
        errorMsg = ex.ToString
        If provider IsNot Nothing Then GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(provider, errorMsg, True)
      End Try
      Return validationCompleted
    End Function

    ''' <summary>Validates a CPR number.</summary>
    ''' <param name="cpr">The CPR number to validate.</param>
    ''' <param name="isApi"></param>
    ''' <remarks>Used in: OrganizUserControl.ascx.cs, SignersSection.ascx.cs, SignerConverterTest.vb, SignerConverter.vb in API,
    ''' AddressBookAllMethods.vb, SignPrepareForSigningForm.aspx.vb, Signer.vb, EditorEnterprise, Signature.ascx.cs.</remarks>
    ''' <returns>Error message on error, empty string on OK.</returns>
    Public Shared Function ValidateCPR(ByVal cpr As String, Optional isApi As Boolean = False) As String
      If String.IsNullOrEmpty(cpr) Then
        cpr = String.Empty
        Return Fundamentals.Label.GetLabel("@FilledIn")
      End If

      ' Dashes are removed before the length test, so "010203-1234" counts as 10 digits. With
      ' isApi and the CPR warning setting, any 10-character value is accepted here, before the
      ' date and checksum tests.
      Dim cprTemp As String = cpr.Replace("-", "")
      If String.IsNullOrEmpty(cprTemp) Then
        cpr = String.Empty
        Return Fundamentals.Label.GetLabel("@FilledIn")
      ElseIf cprTemp.Length <> 10 Then
        Return Fundamentals.Label.GetLabel("@General_CPRNumberNotValid")
      ElseIf isApi AndAlso CType(GartaNia.Fundamentals.Model.Settings.AllSettings(SettingEnum.CPR_Validation).Value, DropDownValueNew)(Setting.TypeSetting.UserSetting) = SettingDropDownItemNew.CPR_Validation_Warning Then
        'then allow cpr if setting is warning
        Return ""
      End If

      Dim numbers As Integer
      ' The date part comes from the argument as given, not from the dash-stripped copy. A dash
      ' placed after the sixth character leaves it unchanged.
      Dim datePart As String = cpr.Substring(0, 6)
      If Not Integer.TryParse(datePart, numbers) Then
        Return Fundamentals.Label.GetLabel("@General_CPRNumberNotValid")
      End If
      ' Splits the DDMMYY prefix arithmetically. For example, "010203" parses to 10203, which
      ' gives day 10203 \ 10000 = 1, month 102 - 100 = 2 and year 10203 - 200 - 10000 = 3. Zero
      ' values are not rejected; only day > 31 or month > 12 fail here.
      Dim day As Integer = numbers \ 10000
      Dim month As Integer = numbers \ 100 - day * 100
      Dim year As Integer = numbers - month * 100 - day * 10000
      If day > 31 OrElse month > 12 Then
        Return Fundamentals.Label.GetLabel("@General_CPRNumberNotValid")
      End If

      Dim isValid As Boolean = True
      Dim cprNumber As Long
      If Long.TryParse(cprTemp, cprNumber) Then
        Dim sum As Integer = 0
        Dim digits As Integer() = GetDigits(cprTemp)
        If digits IsNot Nothing Then
          ' Each of the 10 digits is weighted 4,3,2,7,6,5,4,3,2,1 from left to right, and the
          ' weighted sum must be a multiple of 11.
          For index As Integer = 0 To digits.Length - 1
            Dim weight As Integer = 0
            Select Case index
              Case 0
                weight = 4
              Case 1
                weight = 3
              Case 2
                weight = 2
              Case 3
                weight = 7
              Case 4
                weight = 6
              Case 5
                weight = 5
              Case 6
                weight = 4
              Case 7
                weight = 3
              Case 8
                weight = 2
              Case 9
                weight = 1
            End Select
            sum += digits(index) * weight
          Next
          isValid = (sum Mod 11 = 0)
        End If
      End If

      If Not isValid Then
        ' A number whose checksum fails can still pass if its date part is accepted by
        ' Person.CPR_IsDDMMYYException. Otherwise it gets the not-valid label.
        If GartaNia.Fundamentals.Model.AddressBook.Person.CPR_IsDDMMYYException(datePart) Then
          Return ""
        Else
          Return Fundamentals.Label.GetLabel("@General_CPRNumberNotValid")
        End If
      End If

      ' Returning an empty string means success.
      Return ""
    End Function

    '''<summary>Splits a number string into its digits.</summary>
    '''<param name="number">The string of digits.</param>
    '''<returns>The digits, or Nothing if the string is empty or holds anything but digits.</returns>
    Private Shared Function GetDigits(ByVal number As String) As Integer()
      ' Returns Nothing for an empty string or on the first non-digit, so callers must test for
      ' Nothing before using the array.
      If String.IsNullOrEmpty(number) Then Return Nothing

      Dim digits(number.Length - 1) As Integer
      For index As Integer = 0 To number.Length - 1
        Dim character As Char = number(index)
        If Not Char.IsDigit(character) Then Return Nothing
        digits(index) = AscW(character) - 48
      Next
      Return digits
    End Function

    '''<summary>An Validation of the personalNumber.</summary>
    '''<param name="personalNumber">The personalNumber parameter is the input value for the Personalnumber.</param>
    '''<param name="isApi"></param>
    '''<remarks>Used in SignerConverterTest.</remarks>
    Public Shared Function ValidatePersonalNumber(ByVal personalNumber As String, Optional isApi As Boolean = False) As String
      ' personalNumber must not be Nothing, because Replace runs before any emptiness test. A
      ' 12-digit YYYYMMDDNNNN form is expected after dashes are removed.
      Dim personalNumbertemp As String = personalNumber.Replace("-", "")
      If String.IsNullOrEmpty(personalNumbertemp) Then
        personalNumber = String.Empty
        Return Fundamentals.Label.GetLabel("@FilledIn")
      ElseIf personalNumbertemp.Length <> 12 Then
        Return Fundamentals.Label.GetLabel("@SignPrepareForSigningForm_InvalidPersonalNumber")
      Else
        If isApi = True AndAlso CType(GartaNia.Fundamentals.Model.Settings.AllSettings(SettingEnum.CPR_Validation).Value, DropDownValueNew)(Setting.TypeSetting.UserSetting) = SettingDropDownItemNew.CPR_Validation_Warning Then
          'then allow personalnummer if setting is warning
          Return ""
        End If

        Dim Numbers As Integer = 0
        ' Characters 2 to 7 of the argument are YYMMDD. For example, "19811228-9874" gives 811228,
        ' so Year = 81, Month = (811228 - 810000) \ 100 = 12 and Day = 28.
        If Integer.TryParse(personalNumber.Substring(2, 6), Numbers) = False Then
          Return Fundamentals.Label.GetLabel("@SignPrepareForSigningForm_InvalidPersonalNumber")
        End If
        Dim Year As Integer = Numbers \ 10000
        Dim Month As Integer = (Numbers - (Year * 10000)) \ 100
        Dim Day As Integer = (Numbers - (Year * 10000) - (Month * 100))
        ' Please note that the exception for the 29th of February in a non leap year
        ' is not checked. So this code identifies 29th of February as a valid date for
        ' any year.
        If Day > 31 OrElse Month > 12 Then
          Return Fundamentals.Label.GetLabel("@SignPrepareForSigningForm_InvalidPersonalNumber")
        End If

        ' The first two (century) digits are dropped, so the checksum runs over the remaining 10
        ' digits. Any non-digit makes GetDigits return Nothing, and the number is then rejected.
        Dim DigitsToCheck As Integer() = GetDigits(personalNumbertemp.Substring(2))
        If DigitsToCheck Is Nothing OrElse Not CheckSum(DigitsToCheck) Then
          If isApi = True AndAlso CType(GartaNia.Fundamentals.Model.Settings.AllSettings(SettingEnum.CPR_Validation).Value, DropDownValueNew)(Setting.TypeSetting.UserSetting) = SettingDropDownItemNew.CPR_Validation_Warning Then
            'then allow personalnummer if setting is warning
            Return ""
          Else
            Return Fundamentals.Label.GetLabel("@SignPrepareForSigningForm_InvalidPersonalNumber")
          End If
        End If
      End If

      ' Returning an empty string means success.
      Return ""
    End Function

    '''<summary>A check for summing the different numbers in the personalnumer.</summary>
    '''<param name="digits">The digits parameter is the input value from the numbers in the Pernonalnumber.</param>
    '''<returns>A Boolean value.</returns>
    '''<remarks>Used in SignerConverterTest, SignerConverter.vb in API, Signer.vb in Client and in SigningTest.
    ''' Also used in CPRDataTest.vb, FolderListMethods.vb, ContactListMethods.vb, */Controls/AnnotationBody/CPRDataServiceDataSection.ascx.cs and in CPRRequestTest.vb.
    ''' </remarks>
    Private Shared Function CheckSum(ByVal Digits As Integer()) As Boolean
      ' Digits must hold at least one element. The last element is the check digit and is left out
      ' of the sum.
      Dim summed As Integer = 0
      Dim noOfDigits As Integer = Digits.Length
      For index As Integer = 0 To noOfDigits - 2
        ' Weights alternate 2,1,2,… counted so that the digit just before the check digit gets 2.
        ' Products above 9 lose 9. For example, 811228987 gives 7+1+2+2+4+8+9+8+5 = 46, and (10 -
        ' 46 Mod 10) Mod 10 = 4 must equal the last digit, so "8112289874" passes.
        Dim nextdigit As Integer = Digits(index) * (2 - (index + noOfDigits) Mod 2)
        nextdigit -= If(nextdigit > 9, 9, 0)
        summed += nextdigit
      Next
      Return ((10 - summed Mod 10) Mod 10 = System.Convert.ToInt32(Digits(noOfDigits - 1)))
    End Function

    '''<summary></summary>
    '''<param name="Setting"></param>
    '''<param name="Signingtype"></param>
    '''<returns></returns>
    '''<remarks>Used in SignerConverterTest in API.</remarks>
    Public Shared Function ConvertSettingToSecurityLevelType(ByVal Setting As Integer, ByVal Signingtype As SigningEnums.SigningType) As Integer
      ' An unknown setting yields -1, which is the same value the validation fields start with.
      Select Case Setting
        Case SettingDropDownItemNew.None
          Return SigningEnums.SecurityLevelType.No_Validation
        ' The email-link-only setting is grouped with the SMS settings and maps to Sms_Validation.
        Case SettingDropDownItemNew.Sms_Validation,
          SettingDropDownItemNew.TwoFactorAuthentication_TypeAuthentication_EmailLinkOnly,
          SettingDropDownItemNew.Sms_Validation_With_Full_Phonelink,
          SettingDropDownItemNew.Sms_Validation_With_LastFour_Phonelink
          Return SigningEnums.SecurityLevelType.Sms_Validation
        Case SettingDropDownItemNew.CPR_Validation, SettingDropDownItemNew.CPR_Validation_Warning
          ' CPR settings map to NemId_CPR_Validation only for DigitalNemId. Every other signing
          ' type gets CPR_Validation.
          If Signingtype = SigningEnums.SigningType.DigitalNemId Then ' NemId Not BankId
            Return SigningEnums.SecurityLevelType.NemId_CPR_Validation
          End If
          Return SigningEnums.SecurityLevelType.CPR_Validation
        Case Else
          ' Should never happen
          Return -1
      End Select
    End Function
#End Region

    ''' <summary>Used for debug and testing purposes only don't localize or extend in production code</summary>
    ''' <param name="prefix"></param>
    ''' <returns></returns>
    ''' <remarks>Used in SignerTest.vb, EnvelopeMethodsTest.vb, SignerConverterTest.vb, MailSenderTest.vb in Api
    ''' and OrganizeEnvelope.aspx.vb and TabDataHandler.ashx.vb in Client.</remarks>
    Public Function DebugGetString(ByVal prefix As String) As String
      Dim result As StringBuilder = New StringBuilder
      Try
        result.AppendLine(prefix & String.Format("InternalSignerId: {0}", InternalSignerId.ToString))
        result.AppendLine(prefix & String.Format("SignerId: {0}", SignerId.ToString))
        result.AppendLine(prefix & String.Format("TableId: {0}", CInt(TableId).ToString))
        result.AppendLine(prefix & String.Format("RecordId: {0}", RecordId.ToString))
        result.AppendLine(prefix & String.Format("Sort: {0}", Sort.ToString))
        result.AppendLine(prefix & String.Format("Status: {0}({1})", Status.ToString, CInt(Status).ToString))
        result.AppendLine(prefix & String.Format("RoleId: {0}", RoleId.ToString))
        If Not String.IsNullOrEmpty(SignerFullName) Then
          result.AppendLine(prefix & String.Format("SignerFullName: {0}", SignerFullName))
        Else
          result.AppendLine(prefix & "SignerFullName: is null")
        End If
        If Not String.IsNullOrEmpty(SignerEmail) Then
          result.AppendLine(prefix & String.Format("SignerEmail: {0}", SignerEmail))
        Else
          result.AppendLine(prefix & "SignerEmail: is null")
        End If
        result.AppendLine(prefix & String.Format("ReminderPaused: {0}", ReminderPaused.ToString))
        ' The enum name is added only when Validation matches a defined SecurityLevelType. The
        ' unset -1 is printed as a bare number.
        If [Enum].IsDefined(GetType(SigningEnums.SecurityLevelType), Validation) Then
          result.AppendLine(prefix & String.Format("Validation: {0} ({1})", Validation.ToString, CType(Validation, SigningEnums.SecurityLevelType).ToString))
        Else
          result.AppendLine(prefix & String.Format("Validation: {0}", Validation.ToString))
        End If
        result.AppendLine(prefix & String.Format("SettingsValidation: {0}({1})", SettingsValidation.ToString, CInt(SettingsValidation).ToString))
        If InternalEnvelopeId > 0 Then
          result.AppendLine(prefix & String.Format("InternalEnvelopeId: {0}", InternalEnvelopeId.ToString))
        Else
          result.AppendLine(prefix & String.Format("InternalEnvelopeId: {0} !!!", InternalEnvelopeId.ToString))
        End If
      Catch ex As Exception

      End Try
      Return result.ToString
    End Function

    ''' <summary>Used for debug and testing purposes only</summary>
    ''' <returns>String</returns>
    ''' <remarks>Used in EnvelopeTest.vb, SignerTest.vb, InboxMethodsTest.vb and EnvelopeMethodsTest.vb.</remarks>
    Public Function DebugGetExtendedString() As String
      Dim result As StringBuilder = New StringBuilder
      Try
        result.Append(DebugGetString(String.Empty))
        If Me.Envelope(False) IsNot Nothing Then
          result.AppendLine("~~~~~~~~~~~~~~~~~~~ Envelope ~~~~~~~~~~~~~~~~~~~")
          result.AppendLine(Me.Envelope(False).DebugGetString)
        End If
      Catch ex As Exception

      End Try
      Return result.ToString
    End Function

    Public Overrides Function ToString() As String
      Return Me.SignerFullName
    End Function
  End Class
End Namespace
