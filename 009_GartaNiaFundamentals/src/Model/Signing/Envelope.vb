' Holds one signing envelope in memory: its identifiers, creator, main document and parent file,
' expiry dates, status, reply contact, message settings, signers and envelope documents. Most
' properties only store values. A few properties lazily load related objects through the Provider
' inherited from GartaNiaObject and cache them in their backing fields: the creator, the document
' and file status, the file type, the signers and the documents. The Status and SubStatus setters
' rebuild a cached display string. ToXml and FromXml round-trip a subset of the fields, and the
' shared methods hand saving, deleting and loading to provider.Envelope.
Imports System.Xml
Imports GartaNia.Fundamentals.Model
Imports System.Text
Imports GartaNia.Fundamentals.Model.Email
Imports GartaNia.Fundamentals.Model.Providers.Database
Imports GartaNia.Fundamentals.Model.Signing
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Signing
''' <summary>
''' The constructor is private, so instances come only from Create, FromXml or the provider's load
''' methods. Every lazy load and every save goes through the Provider the instance was built with,
''' so an envelope is tied to one data source for its lifetime.
''' </summary>
Public Class Envelope
  Inherits GartaNiaObject

  Public Const FILTER_ALLSTATUSES As Integer = -2
  Public Const MAX_COUNT_SHOWED_SIGNERS As Integer = 400

#Region " Private variables "

  ''' <summary>
  ''' Zero marks an envelope that has never been saved. IsNewObject tests for zero, and the instance
  ''' Save overwrites this field with the id the provider returns.
  ''' </summary>
  Private _InternalEnvelopeId As Integer
  ''' <summary>
  ''' Guid.Empty counts as "not set" for IsEnvelopeIdFilled. This is separate from the integer key,
  ''' which decides whether the object is new.
  ''' </summary>
  Private _EnvelopeId As Guid
  Private _Account As Integer
  '=========================================================
  Private _CreatedById As Integer
  ''' <summary>
  ''' Cache for the creator. It stays Nothing until CreatedBy(True) loads it or a caller assigns it.
  ''' It is not cleared when CreatedById changes, so a later id change keeps returning the old user.
  ''' </summary>
  Private _CreatedBy As GartaNia.Fundamentals.Model.Users.User
  Private _CreatedByImage As Drawing.Bitmap
  Private _CreatedByName As String = String.Empty
  Private _Created As DateTime
  '=========================================================
  Private _MainDocumentDocumentId As Integer = 0
  Private _MainDocumentTitle As String = String.Empty
  Private _MainDocumentExtension As String = String.Empty
  Private _MainDocumentLocked As Boolean = False

  Private _MainDocumentShowIconInGreyTone As Boolean = False 'For task 63493
  ''' <summary>
  ''' -1 means no certifying signing type. ToXml skips the attribute for that value, and FromXml
  ''' then leaves this default in place, so -1 survives a round trip.
  ''' </summary>
  Private _MainDocumentCertifiedBySigning As SigningEnums.SigningType = -1

  Private _MainDocumentStatusId As Integer
  ''' <summary>
  ''' Filled on first read of MainDocumentStatus from MainDocumentStatusId. Changing the id
  ''' afterwards does not reset this cache.
  ''' </summary>
  Private _MainDocumentStatus As GartaNia.Fundamentals.Model.DocumentStatus 'WI 69941
  ''' <summary>
  ''' Nothing here means the value has not been decided yet. The first read of
  ''' ShowMainDocumentAsConfidential fixes it, either from the document status or as False, and
  ''' every later read returns that cached value.
  ''' </summary>
  Private _ShowMainDocumentAsConfidential As Boolean? 'WI 69941, must be set from the outside

  Private _MainDocumentHasPermissionDocumentView As Boolean = True 'WI 96833
  Private _MainDocumentParentFileFileId As Integer = 0

  Private _MainDocumentParentFileTitle As String = String.Empty
  Private _MainDocumentParentFileLocked As Boolean = False

  Private _MainDocumentParentFileHasWebPage As Boolean = False

  Private _mainDocumentParentFileIsGeneralArchive As Boolean = False

  Private _MainDocumentParentFileStatusId As Integer = 0
  Private _MainDocumentParentFileStatusIconId As Integer = 0
  Private _MainDocumentParentFileTypeId As Integer = 0
  Private _MainDocumentParentFileTypeIconId As Integer = 0
  Private _MainDocumentParentFileHasPermissionFileView As Boolean = True

  ''' <summary>
  ''' Lazily filled caches for the parent file's status and type. Once set, they ignore later
  ''' changes to MainDocumentParentFileStatusId and MainDocumentParentFileTypeId.
  ''' </summary>
  Private _MainDocumentParentFileStatus As FileStatus
  Private _MainDocumentParentFileFileType As FileType
  Private _MainDocumentIcon As Drawing.Bitmap = Nothing
  Private _MainDocumentParentFileIcon As Drawing.Bitmap = Nothing
  '=========================================================
  Private _SigningOrder As SigningEnums.SigningOrder = -1
  '=========================================================
  Private _CompletedEnvelopeExpireDate As DateTime?
  '=========================================================
  Private _SignExpireDate As DateTime?
  Private _SigningExpiresIn As Integer '0,1,2 = 8,24,48 hours
  '=========================================================
  Private _Note As String
  '=========================================================
  Private _Signers As GartaNiaObjectList(Of Signer)
  '=========================================================
  Private _EnvelopeDocuments As GartaNiaObjectList(Of EnvelopeDocument)
  '=========================================================

  Private _Status As SigningEnums.EnvelopeStatus = -1

  Private _StatusImage As Drawing.Bitmap = Nothing

  Private _AvoidLocalizeStatusString As Boolean = False 'Used in ENVELOPE_ChangeStatus in SigningWF.vb to load from DP resource file

  ''' <summary>
  ''' Cached display text built by CombineStatusString. It is rebuilt by the Status and SubStatus
  ''' setters and by the first StatusString read, but only while AvoidLocalizeStatusString is False.
  ''' </summary>
  Private _StatusString As String
  Private _StatusDateTime As DateTime?
  Private _StatusText As String = ""

  ''' <summary>
  ''' Starts at -1 like _Status. FromXml overwrites it only when the subStatus attribute is present.
  ''' </summary>
  Private _SubStatus As SigningEnums.EnvelopeSubStatus = -1
  Private _ExpireDays As Integer 'ved foersteinducering alle underskrivere får samme ReminderDelay, ValidToDate. Dvs må gemmes på envelope niveau.
  Private _ReplyEmail As String
  Private _ReplyFullName As String
  Private _ReplyCompany As String

  ' WI 74506: Setting the reply picture if available in the company settings.
  Private _ReplyPicture As Byte()

  Private _ReplyMobilePhone As String = ""

  ' WI 74506: Setting the reply validation level.
  Private _ReplyValidation As SigningEnums.SecurityLevelType
  Private _ReplyLanguage As Integer

  Private _CombinedDocument As Document
  Private _RemindFreaquency As Integer 'can be 0 or 1,3,7
  Private _ReminderDelay As Integer 'can be 0,1,2 = 8,24,48 hours

  Private _DedicatedTemplateForInternalUsers As Boolean = False
  '=========================================================
  Private _SigningType As SigningEnums.SigningType
  Private _SkipWsme As Boolean
  Private _HideGoogleFontSignatures As Boolean

  Private _UniqueId As Guid

  Private _MessageBody As String
  Private _MessageSubject As String
  Private _SigningLanguage As Integer
  Private _Delegation As Boolean
  Private _ShowApproversNames As Boolean 'Used for delegation task: 88841

  Private _CombinedDocumentPathToDocumentStore As String = String.Empty
  Private _NewCombinedDocument As Document = Nothing

#End Region

#Region " Public Constants "

  Public Const SearchTextMaxLength As Integer = 255

#End Region

#Region " Public Properties "

  Public Property InternalEnvelopeId() As Integer
    Get
      Return Me._InternalEnvelopeId
    End Get
    Set(value As Integer)
      Me._InternalEnvelopeId = value
    End Set
  End Property

  ''' <summary>
  ''' Keyed on the integer id, not on EnvelopeId. An envelope with a filled Guid but id 0 still
  ''' counts as new, and Save turns it into an existing one by storing the returned id.
  ''' </summary>
  Public Overrides ReadOnly Property IsNewObject() As Boolean
    Get
      Return (Me.InternalEnvelopeId = 0)
    End Get
  End Property

  Public Property EnvelopeId() As Guid
    Get
      Return Me._EnvelopeId
    End Get
    Set(value As Guid)
      Me._EnvelopeId = value
    End Set
  End Property

  Public ReadOnly Property IsEnvelopeIdFilled() As Boolean
    Get
      ' Only Guid.Empty reads as unfilled. Any other Guid, including one never saved, reports
      ' True.
      Return (Not (EnvelopeId.Equals(Guid.Empty)))
    End Get
  End Property

  Public Property Account() As Integer
    Get
      Return Me._Account
    End Get
    Set(value As Integer)
      Me._Account = value
    End Set
  End Property

  '=========================================================
  Public Property CreatedById() As Integer
    Get
      Return Me._CreatedById
    End Get
    Set(value As Integer)
      Me._CreatedById = value
    End Set
  End Property

  ''' <summary>
  ''' A VB default property, so it needs its parameter: envelope(True) loads the creator on demand.
  ''' The provider is queried only when nothing is cached, CreatedById is above zero and
  ''' loadIfNotLoaded is True. Otherwise the cached user, possibly Nothing, is returned. The setter
  ''' ignores the parameter, so FromXml's CreatedBy(False) = ... simply stores the user.
  ''' </summary>
  Default Public Property CreatedBy(loadIfNotLoaded As Boolean) As GartaNia.Fundamentals.Model.Users.User
    Get
      If (Me._CreatedBy Is Nothing) AndAlso (Me.CreatedById > 0) Then
        If (loadIfNotLoaded) Then
          Me._CreatedBy = GartaNia.Fundamentals.Model.Users.User.LoadById(Me.Provider, Me.CreatedById, False, False)
        End If
      End If

      Return Me._CreatedBy
    End Get
    Set(value As GartaNia.Fundamentals.Model.Users.User)
      Me._CreatedBy = value
    End Set
  End Property

  Public Property CreatedByImage() As Drawing.Bitmap
    Get
      Return Me._CreatedByImage
    End Get
    Set(value As Drawing.Bitmap)
      Me._CreatedByImage = value
    End Set
  End Property

  Public Property CreatedByName() As String
    Get
      Return Me._CreatedByName
    End Get
    Set(value As String)
      Me._CreatedByName = value
    End Set
  End Property

  Public Property Created() As DateTime
    Get
      Return Me._Created
    End Get
    Set(value As DateTime)
      Me._Created = value
    End Set
  End Property

  Public ReadOnly Property IsCreatedDateFilled() As Boolean
    Get
      ' Delegates to the base class's IsDateFilled. ToXml uses this flag to decide whether the
      ' created attribute is written at all.
      Return Me.IsDateFilled(Me.Created)
    End Get
  End Property

  Public Property CreatedLocalTime() As DateTime
    Get
      ' Created is kept in UTC. This getter converts it for display, and the setter converts back
      ' with ToUniversalTime, which leaves a value already of Kind Utc unchanged and treats an
      ' Unspecified value as local time.
      Return Me.Created.ToLocalTime()
    End Get
    Set(value As DateTime)
      Me.Created = value.ToUniversalTime()
    End Set
  End Property

  Public ReadOnly Property Created_AsShortDateTimeString() As String
    Get
      ' Formats the local-time value, so the text follows the machine's time zone rather than the
      ' stored UTC value.
      Return Me.GetShortDateTimeString(Me.CreatedLocalTime)
    End Get
  End Property
  '=========================================================
  Public Property MainDocumentDocumentId() As Integer
    Get
      Return Me._MainDocumentDocumentId
    End Get
    Set(value As Integer)
      Me._MainDocumentDocumentId = value
    End Set
  End Property

  Public Property MainDocumentTitle() As String
    Get
      Return Me._MainDocumentTitle
    End Get
    Set(value As String)
      Me._MainDocumentTitle = value
    End Set
  End Property

  Public Property MainDocumentExtension() As String
    Get
      Return Me._MainDocumentExtension
    End Get
    Set(value As String)
      Me._MainDocumentExtension = value
    End Set
  End Property

  Public Property MainDocumentLocked() As Boolean
    Get
      Return Me._MainDocumentLocked
    End Get
    Set(value As Boolean)
      Me._MainDocumentLocked = value
    End Set
  End Property

  Public Property MainDocumentShowIconInGreyTone() As Boolean 'For task 63493
    Get
      Return Me._MainDocumentShowIconInGreyTone
    End Get
    Set(value As Boolean)
      Me._MainDocumentShowIconInGreyTone = value
    End Set
  End Property

  Public Property MainDocumentCertifiedBySigning() As SigningEnums.SigningType
    Get
      Return Me._MainDocumentCertifiedBySigning
    End Get
    Set(value As SigningEnums.SigningType)
      Me._MainDocumentCertifiedBySigning = value
    End Set
  End Property

  Public Property MainDocumentStatusId() As Integer
    Get
      Return Me._MainDocumentStatusId
    End Get
    Set(value As Integer)
      Me._MainDocumentStatusId = value
    End Set
  End Property

  Public ReadOnly Property MainDocumentStatus() As GartaNia.Fundamentals.Model.DocumentStatus
    Get
      ' Loaded from the provider at most once, and only for a positive status id. With id 0 or
      ' below it returns Nothing, which ShowMainDocumentAsConfidential then treats as "not
      ' confidential".
      If (Me._MainDocumentStatus Is Nothing) AndAlso (Me.MainDocumentStatusId > 0) Then
        Me._MainDocumentStatus = GartaNia.Fundamentals.Model.DocumentStatus.LoadById(Me.Provider, Me.MainDocumentStatusId)
      End If

      Return Me._MainDocumentStatus
    End Get
  End Property

  Public Property ShowMainDocumentAsConfidential() As Boolean 'WI 69941, must be set from the outside
    Get
      ' Resolved on the first read only. The default is False, replaced by the status's
      ' ShowDocumentAsConfidential flag when a document status can be loaded. A value assigned
      ' through the setter wins over this lookup, because HasValue is then already True.
      If (Not Me._ShowMainDocumentAsConfidential.HasValue) Then
        Me._ShowMainDocumentAsConfidential = False

        If (Not Me.MainDocumentStatus Is Nothing) Then
          Me._ShowMainDocumentAsConfidential = Me.MainDocumentStatus.ShowDocumentAsConfidential
        End If

      End If

      Return Me._ShowMainDocumentAsConfidential.Value
    End Get
    Set(value As Boolean)
      Me._ShowMainDocumentAsConfidential = value
    End Set
  End Property

  Public Property MainDocumentHasPermissionDocumentView() As Boolean 'WI 96833
    Get
      Return Me._MainDocumentHasPermissionDocumentView
    End Get
    Set(value As Boolean)
      Me._MainDocumentHasPermissionDocumentView = value
    End Set
  End Property
  '=========================================================
  Public Property MainDocumentParentFileFileId() As Integer
    Get
      Return Me._MainDocumentParentFileFileId
    End Get
    Set(value As Integer)
      Me._MainDocumentParentFileFileId = value
    End Set
  End Property

  Public Property MainDocumentParentFileTitle() As String
    Get
      Return Me._MainDocumentParentFileTitle
    End Get
    Set(value As String)
      Me._MainDocumentParentFileTitle = value
    End Set
  End Property

  Public Property MainDocumentParentFileLocked() As Boolean
    Get
      Return Me._MainDocumentParentFileLocked
    End Get
    Set(value As Boolean)
      Me._MainDocumentParentFileLocked = value
    End Set
  End Property

  Public Property MainDocumentParentFileHasWebPage() As Boolean
    Get
      Return Me._MainDocumentParentFileHasWebPage
    End Get
    Set(value As Boolean)
      Me._MainDocumentParentFileHasWebPage = value
    End Set
  End Property

  <Obsolete("This property is no longer used. See WI 135375")>
  Public Property mainDocumentParentFileIsGeneralArchive() As Boolean
    Get
      ' ToXml and FromXml still carry this value under mainDocumentParentFileIsGeneralArchive, so
      ' XML that contains it keeps loading.
      Return Me._mainDocumentParentFileIsGeneralArchive
    End Get
    Set(value As Boolean)
      Me._mainDocumentParentFileIsGeneralArchive = value
    End Set
  End Property

  Public Property MainDocumentParentFileStatusId() As Integer
    Get
      Return Me._MainDocumentParentFileStatusId
    End Get
    Set(value As Integer)
      Me._MainDocumentParentFileStatusId = value
    End Set
  End Property

  Public Property MainDocumentParentFileStatusIconId() As Integer
    Get
      Return Me._MainDocumentParentFileStatusIconId
    End Get
    Set(value As Integer)
      Me._MainDocumentParentFileStatusIconId = value
    End Set
  End Property

  Public Property MainDocumentParentFileTypeId() As Integer
    Get
      Return Me._MainDocumentParentFileTypeId
    End Get
    Set(value As Integer)
      Me._MainDocumentParentFileTypeId = value
    End Set
  End Property

  Public Property MainDocumentParentFileTypeIconId() As Integer
    Get
      Return Me._MainDocumentParentFileTypeIconId
    End Get
    Set(value As Integer)
      Me._MainDocumentParentFileTypeIconId = value
    End Set
  End Property

  Public Property MainDocumentParentFileHasPermissionFileView() As Boolean
    Get
      Return Me._MainDocumentParentFileHasPermissionFileView
    End Get
    Set(value As Boolean)
      Me._MainDocumentParentFileHasPermissionFileView = value
    End Set
  End Property

  Public ReadOnly Property MainDocumentParentFileStatus() As FileStatus
    Get
      ' Loads through the shared FileStatus.LoadById the first time a positive status id is
      ' present. Later reads return the cached object.
      If (Me._MainDocumentParentFileStatus Is Nothing) AndAlso (Me.MainDocumentParentFileStatusId > 0) Then
        Me._MainDocumentParentFileStatus = FileStatus.LoadById(Me.Provider, Me.MainDocumentParentFileStatusId)
      End If

      Return Me._MainDocumentParentFileStatus
    End Get
  End Property

  Public ReadOnly Property MainDocumentParentFileFileType() As FileType
    Get
      ' Unlike the status lookup above, this goes through Provider.FileType directly. It still
      ' loads at most once, and only for a positive type id.
      If (Me._MainDocumentParentFileFileType Is Nothing) AndAlso (Me.MainDocumentParentFileTypeId > 0) Then
        Me._MainDocumentParentFileFileType = Me.Provider.FileType.LoadById(Me.MainDocumentParentFileTypeId)
      End If

      Return Me._MainDocumentParentFileFileType
    End Get
  End Property

  Public Property MainDocumentIcon() As Drawing.Bitmap
    Get
      Return Me._MainDocumentIcon
    End Get
    Set(value As Drawing.Bitmap)
      Me._MainDocumentIcon = value
    End Set
  End Property

  Public Property MainDocumentParentFileIcon() As Drawing.Bitmap
    Get
      Return Me._MainDocumentParentFileIcon
    End Get
    Set(value As Drawing.Bitmap)
      Me._MainDocumentParentFileIcon = value
    End Set
  End Property

  '=========================================================
  Public Property SigningOrder() As SigningEnums.SigningOrder
    Get
      Return Me._SigningOrder
    End Get
    Set(value As SigningEnums.SigningOrder)
      Me._SigningOrder = value
    End Set
  End Property

  Public ReadOnly Property SigningOrderString() As String
    Get
      ' Label text for the enum value. For the -1 default, the result depends on how
      ' EnumValueToString treats a value the enum does not define.
      Return GartaNia.Fundamentals.EnumValueToLabel.EnumValueToString(Me.SigningOrder)
    End Get
  End Property
  '=========================================================

  Public Property CompletedEnvelopeExpireDate() As DateTime?
    Get
      Return Me._CompletedEnvelopeExpireDate
    End Get
    Set(value As DateTime?)
      Me._CompletedEnvelopeExpireDate = value
    End Set
  End Property

  Public ReadOnly Property IsCompletedEnvelopeExpireDateDateFilled() As Boolean
    Get
      ' Lets ToXml skip the attribute when no date is set, which FromXml mirrors by checking that
      ' the attribute exists.
      Return Me.IsDateFilled(Me.CompletedEnvelopeExpireDate)
    End Get
  End Property

  Public Property CompletedEnvelopeExpireDateLocalTime() As DateTime?
    Get
      ' Nothing passes through in both directions. Only a real value is converted, to local time
      ' on read and back to UTC on write.
      If Not Me.CompletedEnvelopeExpireDate.HasValue Then
        Return Nothing
      Else
        Return Me.CompletedEnvelopeExpireDate.Value.ToLocalTime
      End If
    End Get
    Set(value As DateTime?)
      If Not value.HasValue Then
        Me.CompletedEnvelopeExpireDate = Nothing
      Else
        Me.CompletedEnvelopeExpireDate = value.Value.ToUniversalTime
      End If
    End Set
  End Property

  Public ReadOnly Property CompletedEnvelopeExpireDate_AsShortDate() As String
    Get
      ' Formats the stored value as it is, without the local-time conversion used by
      ' SignExpireDate_AsShortDateString.
      Return Me.GetShortDateString(Me.CompletedEnvelopeExpireDate)
    End Get
  End Property
  '=========================================================
  Public Property SignExpireDate() As DateTime?
    Get
      Return Me._SignExpireDate
    End Get
    Set(value As DateTime?)
      Me._SignExpireDate = value
    End Set
  End Property

  Public Property SigningExpiresIn() As Integer
    Get
      Return Me._SigningExpiresIn
    End Get
    Set(value As Integer)
      Me._SigningExpiresIn = value
    End Set
  End Property

  Public ReadOnly Property IsSignExpireDateDateFilled() As Boolean
    Get
      Return Me.IsDateFilled(Me.SignExpireDate)
    End Get
  End Property

  Public Property SignExpireDateLocalTime() As DateTime?
    Get
      ' Same UTC storage rule as CreatedLocalTime, with Nothing kept as Nothing instead of being
      ' converted.
      If (Not Me.SignExpireDate.HasValue) Then
        Return Nothing
      Else
        Return Me.SignExpireDate.Value.ToLocalTime
      End If
    End Get
    Set(value As DateTime?)
      If (Not value.HasValue) Then
        Me.SignExpireDate = Nothing
      Else
        Me.SignExpireDate = value.Value.ToUniversalTime
      End If
    End Set
  End Property

  Public ReadOnly Property SignExpireDate_AsShortDateString() As String
    Get
      ' Formats the local-time view, so an empty SignExpireDate reaches GetShortDateString as
      ' Nothing.
      Return Me.GetShortDateString(Me.SignExpireDateLocalTime)
    End Get
  End Property

  '=========================================================
  Public Property Note() As String
    Get
      Return Me._Note
    End Get
    Set(value As String)
      Me._Note = value
    End Set
  End Property
  '=========================================================
  Public Property Signers(Optional loadIfNotLoaded As Boolean = True) As GartaNiaObjectList(Of Signer)
    Get
      ' Loads from the provider only when nothing is cached and loadIfNotLoaded is True. When the
      ' first read passes False on an unloaded envelope, an empty list is cached below. Later
      ' reads with True then return that empty list instead of loading; SignersLoadIfZero is the
      ' getter that reloads in that case.
      If Me._Signers Is Nothing
        If loadIfNotLoaded
          Me._Signers = Signer.LoadByEnvelope(Me.Provider, Me.InternalEnvelopeId)
        End If
      End If

      ' Callers never get Nothing. An empty list is cached instead, which also marks the
      ' collection as loaded for the next read.
      If Me._Signers Is Nothing
        Me._Signers = New GartaNiaObjectList(Of Signer)
      End If

      Return Me._Signers
    End Get
    Set(value As GartaNiaObjectList(Of Signer))
      Me._Signers = value
    End Set
  End Property

  ''' <summary>
  ''' Reloads whenever the cache is missing or empty, so it recovers from an empty list cached by
  ''' Signers(False). It also queries the provider again every time for an envelope that really has
  ''' no signers.
  ''' </summary>
  Public ReadOnly Property SignersLoadIfZero() As GartaNiaObjectList(Of Signer)
    Get
      'WI 40273 This is a sneaky place, where Signers sometimes was not loaded, when it should.

      If Me._Signers Is Nothing OrElse Me._Signers.Count = 0 Then
        Me._Signers = Signer.LoadByEnvelope(Me.Provider, Me.InternalEnvelopeId)
      End If

      If (Me._Signers Is Nothing) Then
        Me._Signers = New GartaNiaObjectList(Of Signer)
      End If

      Return Me._Signers
    End Get
  End Property
  '=========================================================
  Public Property EnvelopeDocuments(Optional loadIfNotLoaded As Boolean = True) As GartaNiaObjectList(Of EnvelopeDocument)
    Get
      ' Same lazy-load rule as Signers: passing False on an unloaded envelope caches an empty
      ' list, and later reads with True keep returning it.
      If Me._EnvelopeDocuments Is Nothing
        If loadIfNotLoaded
          Me._EnvelopeDocuments = EnvelopeDocument.LoadByEnvelopeId(Me.Provider, Me.InternalEnvelopeId, False)
        End If
      End If

      If Me._EnvelopeDocuments Is Nothing
        Me._EnvelopeDocuments = New GartaNiaObjectList(Of EnvelopeDocument)
      End If

      Return Me._EnvelopeDocuments
    End Get
    Set(value As GartaNiaObjectList(Of EnvelopeDocument))
      Me._EnvelopeDocuments = value
    End Set
  End Property

  Public ReadOnly Property EnvelopeDocumentsLoadIfZero() As GartaNiaObjectList(Of EnvelopeDocument)
    Get
      ' Reloads when the cache is Nothing or empty. The False passed to LoadByEnvelopeId is the
      ' same flag the ordinary getter uses.
      If Me._EnvelopeDocuments Is Nothing OrElse Me._EnvelopeDocuments.Count = 0
        Me._EnvelopeDocuments = EnvelopeDocument.LoadByEnvelopeId(Me.Provider, Me.InternalEnvelopeId, False)
      End If

      If Me._EnvelopeDocuments Is Nothing
        Me._EnvelopeDocuments = New GartaNiaObjectList(Of EnvelopeDocument)
      End If

      Return Me._EnvelopeDocuments
    End Get
  End Property

  Private Sub DebugSubCheckNoEnvelopeDocuments(documentsList As GartaNiaObjectList(Of EnvelopeDocument))
  End Sub
  '=========================================================

  '=========================================================
  Public Property Status() As SigningEnums.EnvelopeStatus
    Get
      Return Me._Status
    End Get
    Set(value As SigningEnums.EnvelopeStatus)
      ' Each assignment rebuilds the cached display string unless AvoidLocalizeStatusString is
      ' True. To keep a custom StatusString, set that flag before assigning Status or SubStatus;
      ' otherwise the assignment overwrites the custom text.
      Me._Status = value
      If (Not Me.AvoidLocalizeStatusString) Then
        Me._StatusString = Me.CombineStatusString()
      End If
    End Set
  End Property

  Public Property StatusImage() As Drawing.Bitmap
    Get
      Return Me._StatusImage
    End Get
    Set(value As Drawing.Bitmap)
      Me._StatusImage = value
    End Set
  End Property

  ''' <summary>
  ''' While True, the Status and SubStatus setters and the StatusString getter leave _StatusString
  ''' untouched, so whatever was assigned through StatusString is returned as is.
  ''' </summary>
  Public Property AvoidLocalizeStatusString() As Boolean
    Get
      Return Me._AvoidLocalizeStatusString
    End Get
    Set(value As Boolean)
      Me._AvoidLocalizeStatusString = value
    End Set
  End Property

  Public Property StatusString() As String
    Get
      ' The combined string is built on the first read while the field is empty, then cached. The
      ' Status and SubStatus setters rebuild it. With AvoidLocalizeStatusString True, this returns
      ' whatever was assigned, possibly Nothing.
      If (String.IsNullOrEmpty(Me._StatusString)) AndAlso (Not Me.AvoidLocalizeStatusString) Then
        Me._StatusString = Me.CombineStatusString()
      End If

      Return Me._StatusString
    End Get
    Set(value As String)
      Me._StatusString = value
    End Set
  End Property

  ''' <summary>
  ''' Builds the status label, then appends the sub-status label in italics inside an HTML div when
  ''' there is one. For example, labels "Sent" and "Reminded" give Sent&lt;div
  ''' align="vcenter"&gt;&lt;i&gt;(Reminded)&lt;/i&gt;&lt;/div&gt;. An Unknown sub-status, or one
  ''' whose label comes back empty, leaves just "Sent".
  ''' </summary>
  Public Function CombineStatusString() As String
    'WI 80287
    Dim envelopeStatus As String
    Dim envelopeSubStatus As String = String.Empty

    envelopeStatus = GartaNia.Fundamentals.EnumValueToLabel.EnumValueToString(Me.Status)
    ' Unknown is filtered out explicitly so that its label, if it has one, never shows in the
    ' combined text.
    Select Case Me.SubStatus
      Case SigningEnums.EnvelopeSubStatus.Unknown
        envelopeSubStatus = String.Empty
      Case Else
        envelopeSubStatus = GartaNia.Fundamentals.EnumValueToLabel.EnumValueToString(Me.SubStatus)
    End Select

    Dim combinedString As String = String.Empty
    If Not String.IsNullOrEmpty(envelopeSubStatus) Then
      combinedString = envelopeStatus & "<div align=""vcenter""><i>" & "(" & envelopeSubStatus & ")" & "</i></div>"
    Else
      combinedString = envelopeStatus
    End If

    Return combinedString
  End Function

  ''' <summary>
  ''' Sort key of status label, creator name and a fixed-width minute count, joined by underscores.
  ''' For a given status and creator, newer envelopes get smaller counts, so an ascending string
  ''' sort lists them first.
  ''' </summary>
  Public ReadOnly Property StatusAndCreatedByNameSortingString() As String
    Get
      'WI 96431
      Dim envelopeStatus As String
      Dim creatorName As String

      envelopeStatus = GartaNia.Fundamentals.EnumValueToLabel.EnumValueToString(Me.Status)
      creatorName = Me.CreatedByName

      ' Nothing becomes an empty string, so the key always keeps its two underscores and its
      ' three-part shape.
      If String.IsNullOrEmpty(envelopeStatus) Then envelopeStatus = String.Empty
      If String.IsNullOrEmpty(creatorName) Then creatorName = String.Empty

      'Convert date to string is a WI 68882
      Dim maxDefaultDateForSorting As New DateTime(2070, 12, 31)

      Dim totalMinutesDifference As TimeSpan = New TimeSpan
      ' Counts the minutes from Created up to a fixed far-future date. An envelope created exactly
      ' one day before that date gives 1440 minutes.
      totalMinutesDifference = maxDefaultDateForSorting.Subtract(Me.Created)

      ' CLng rounds the fractional minutes, and D8 pads to eight digits, so 1440 becomes
      ' "00001440". The padding keeps string order equal to numeric order only while the count
      ' fits in eight digits. An unset Created, which is DateTime.MinValue, yields a longer
      ' number, and a Created after the fixed date yields a leading minus sign.
      Dim totalMinutesDifferenceROUNDstring As String = CLng(totalMinutesDifference.TotalMinutes).ToString("D8")

      Return envelopeStatus & "_" & creatorName & "_" & totalMinutesDifferenceROUNDstring

    End Get
  End Property

  ''' <summary>
  ''' Same minute-count scheme as StatusAndCreatedByNameSortingString, without the status part.
  ''' Within one creator name, the newest envelopes sort first.
  ''' </summary>
  Public ReadOnly Property CreatedByNameAndCreatedSortingString() As String
    Get
      'wi 84236
      Dim creatorName As String

      creatorName = Me.CreatedByName
      If String.IsNullOrEmpty(creatorName) Then creatorName = String.Empty

      'Convert date to string is a WI 68882
      Dim maxDefaultDateForSorting As New DateTime(2070, 12, 31)

      Dim totalMinutesDifference As TimeSpan = New TimeSpan
      totalMinutesDifference = maxDefaultDateForSorting.Subtract(Me.Created)

      Dim totalMinutesDifferenceROUNDstring As String = CLng(totalMinutesDifference.TotalMinutes).ToString("D8")

      Return creatorName & "_" & totalMinutesDifferenceROUNDstring

    End Get
  End Property

  Public Property StatusDateTime() As DateTime?
    Get
      Return Me._StatusDateTime
    End Get
    Set(value As DateTime?)
      Me._StatusDateTime = value
    End Set
  End Property

  Public ReadOnly Property IsStatusDateTimeFilled() As Boolean
    Get
      ' Governs whether ToXml writes statusDateTime, matching the optional read in FromXml.
      Return Me.IsDateFilled(Me.StatusDateTime)
    End Get
  End Property

  Public Property StatusDateTime_Local() As DateTime?
    Get
      ' Stored in UTC like the other dates here. Nothing stays Nothing, and real values are
      ' converted on each read and write.
      If (Not Me.StatusDateTime.HasValue) Then
        Return Nothing
      Else
        Return Me.StatusDateTime.Value.ToLocalTime
      End If
    End Get
    Set(value As DateTime?)
      If (Not value.HasValue) Then
        Me.StatusDateTime = Nothing
      Else
        Me.StatusDateTime = value.Value.ToUniversalTime
      End If
    End Set
  End Property

  Public ReadOnly Property StatusDateTime_AsShortDateTimeString() As String
    Get
      ' Formats the local-time view of the status moment.
      Return Me.GetShortDateTimeString(Me.StatusDateTime_Local)
    End Get
  End Property

  Public Property StatusText() As String
    Get
      Return Me._StatusText
    End Get

    Set(value As String)
      Me._StatusText = value
    End Set
  End Property

  Public Property SubStatus() As SigningEnums.EnvelopeSubStatus
    Get
      Return Me._SubStatus
    End Get
    Set(value As SigningEnums.EnvelopeSubStatus)
      ' Rebuilds the display string like the Status setter. In FromXml, SubStatus is assigned
      ' after Status, so the final cached text reflects both values.
      Me._SubStatus = value
      If Not Me.AvoidLocalizeStatusString Then
        Me._StatusString = Me.CombineStatusString()
      End If
    End Set
  End Property

  Public ReadOnly Property SubStatusString() As String
    Get
      ' Unlike CombineStatusString, this does not filter out Unknown, so it returns whatever label
      ' that value maps to.
      Return GartaNia.Fundamentals.EnumValueToLabel.EnumValueToString(Me.SubStatus)
    End Get
  End Property
  '=========================================================
  Public Property ExpireDays() As Integer
    Get
      Return Me._ExpireDays
    End Get
    Set(value As Integer)
      Me._ExpireDays = value
    End Set
  End Property

  Public Property ReplyEmail() As String
    Get
      Return Me._ReplyEmail
    End Get
    Set(value As String)
      Me._ReplyEmail = value
    End Set
  End Property

  Public Property ReplyFullName() As String
    Get
      Return Me._ReplyFullName
    End Get
    Set(value As String)
      Me._ReplyFullName = value
    End Set
  End Property

  Public Property ReplyCompany() As String
    Get
      Return Me._ReplyCompany
    End Get
    Set(value As String)
      Me._ReplyCompany = value
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the contact sender GartaNia account's picture.
  ''' </summary>
  ''' <value>The byte array containing the picture data.</value>
  ''' <returns>The byte array containing the picture data.</returns>
  Public Property ReplyPicture() As Byte()
    Get
      Return Me._ReplyPicture
    End Get
    Set(value As Byte())
      Me._ReplyPicture = value
    End Set
  End Property

  Public Property ReplyMobilePhone() As String
    Get
      Return Me._ReplyMobilePhone
    End Get
    Set(value As String)
      Me._ReplyMobilePhone = value
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the contact sender's validation's security level.
  ''' </summary>
  ''' <returns>SecurityLeveType Enum</returns>
  Public Property ReplyValidation() As SigningEnums.SecurityLevelType
    Get
      Return Me._ReplyValidation
    End Get
    Set(value As SigningEnums.SecurityLevelType)
      Me._ReplyValidation = value
    End Set
  End Property

  Public Property ReplyLanguage() As Integer
    Get
      Return Me._ReplyLanguage
    End Get
    Set(value As Integer)
      Me._ReplyLanguage = value
    End Set
  End Property

  '=========================================================

  Public Property CombinedDocument() As Document
    Get
      Return Me._CombinedDocument
    End Get
    Set(value As Document)
      Me._CombinedDocument = value
    End Set
  End Property

  '=========================================================
  Public Property RemindFreaquency() As Integer
    Get
      Return Me._RemindFreaquency
    End Get
    Set(value As Integer)
      Me._RemindFreaquency = value
    End Set
  End Property

  Public Property ReminderDelay() As Integer
    Get
      Return Me._ReminderDelay
    End Get
    Set(value As Integer)
      Me._ReminderDelay = value
    End Set
  End Property

  Public Property DedicatedTemplateForInternalUsers() As Boolean
    Get
      Return Me._DedicatedTemplateForInternalUsers
    End Get
    Set(value As Boolean)
      Me._DedicatedTemplateForInternalUsers = value
    End Set
  End Property

  '=========================================================
  Public Property SigningType() As SigningEnums.SigningType
    Get
      Return Me._SigningType
    End Get
    Set(value As SigningEnums.SigningType)
      Me._SigningType = value
    End Set
  End Property
  '=========================================================
  Public Property SkipWsme() As Boolean
    Get
      Return Me._SkipWsme
    End Get
    Set(value As Boolean)
      Me._SkipWsme = value
    End Set
  End Property
  '=========================================================
  Public Property HideGoogleFontSignatures() As Boolean
    Get
      Return Me._HideGoogleFontSignatures
    End Get
    Set(value As Boolean)
      Me._HideGoogleFontSignatures = value
    End Set
  End Property
  '=========================================================
  Public Property UniqueId() As Guid
    Get
      Return Me._UniqueId
    End Get
    Set(value As Guid)
      Me._UniqueId = value
    End Set
  End Property
  '=========================================================
  Public Property MessageBody() As String
    Get
      Return Me._MessageBody
    End Get
    Set(value As String)
      Me._MessageBody = value
    End Set
  End Property
  '=========================================================
  Public Property MessageSubject() As String
    Get
      Return Me._MessageSubject
    End Get
    Set(value As String)
      Me._MessageSubject = value
    End Set
  End Property
  '=========================================================
  Public Property SigningLanguage() As Integer
    Get
      Return Me._SigningLanguage
    End Get
    Set(value As Integer)
      Me._SigningLanguage = value
    End Set
  End Property
  '=========================================================
  Public Property Delegation() As Boolean
    Get
      Return Me._Delegation
    End Get
    Set(value As Boolean)
      Me._Delegation = value
    End Set
  End Property
  '=========================================================
  Public Property ShowApproversNames() As Boolean
    Get
      Return Me._ShowApproversNames
    End Get
    Set(value As Boolean)
      Me._ShowApproversNames = value
    End Set
  End Property

  Public Property CombinedDocumentPathToDocumentStore() As String
    Get
      Return Me._CombinedDocumentPathToDocumentStore
    End Get
    Set(value As String)
      Me._CombinedDocumentPathToDocumentStore = value
    End Set
  End Property

  Public Property NewCombinedDocument() As Document
    Get
      Return Me._NewCombinedDocument
    End Get
    Set(value As Document)
      Me._NewCombinedDocument = value
    End Set
  End Property
#End Region

#Region " constructors "

  ''' <summary>
  ''' Private so that outside code must use Create, which checks the provider, or FromXml. The base
  ''' constructor keeps the provider that later lazy loads and saves use.
  ''' </summary>
  Private Sub New(provider As GartaNia.Fundamentals.Model.Provider)
    MyBase.New(provider)

  End Sub

  Public Shared Function Create(provider As GartaNia.Fundamentals.Model.Provider) As Envelope

    ' Rejects a missing provider up front. Otherwise the failure would show up only on the first
    ' lazy load or save.
    If provider Is Nothing Then
      Throw New ArgumentNullException("provider")
    End If

    Return New Envelope(provider)
  End Function

#End Region

#Region " Public Methods "

#Region " Serialization "

  Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement

    ' The base class supplies the element. Only envelope-specific attributes and child lists are
    ' added here. Account, Note, the reply details, message text and reminder settings are not
    ' written, so they do not survive a ToXml and FromXml round trip.
    Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

    SetAttribute(currentElement, "internalEnvelopeId", Me.InternalEnvelopeId)
    SetAttribute(currentElement, "envelopeId", Me.EnvelopeId)

    SetAttribute(currentElement, "createdById", Me.CreatedById)

    ' Passing False reads only the cached creator, so serialization never triggers a provider
    ' load. The user is written only if something already loaded or assigned it.
    If Me.CreatedBy(False) IsNot Nothing
      Me.CreatedBy(False).ToXml(currentElement, "createdBy")
    End If

    ' Dates, status text and the optional main-document values are written only when set. FromXml
    ' checks for each attribute before reading it, so absent attributes leave the new object's
    ' defaults in place.
    If Me.IsCreatedDateFilled Then
      SetAttribute(currentElement, "created", Me.Created)
    End If

    SetAttribute(currentElement, "createdByName", Me.CreatedByName)

    SetAttribute(currentElement, "signingOrder", Me.SigningOrder)

    If Me.IsCompletedEnvelopeExpireDateDateFilled Then
      SetAttribute(currentElement, "completedEnvelopeExpireDate", Me.CompletedEnvelopeExpireDate)
    End If

    If Me.IsSignExpireDateDateFilled Then
      SetAttribute(currentElement, "signExpireDate", Me.SignExpireDate)
    End If

    SetAttribute(currentElement, "status", Me.Status)
    If Me.IsStatusDateTimeFilled Then
      SetAttribute(currentElement, "statusDateTime", Me.StatusDateTime)
    End If
    If Not (String.IsNullOrEmpty(Me.StatusText)) Then
      SetAttribute(currentElement, "statusText", Me.StatusText)
    End If

    SetAttribute(currentElement, "subStatus", Me.SubStatus)

    SetAttribute(currentElement, "signingType", Me.SigningType)
    SetAttribute(currentElement, "skipWsme", Me.SkipWsme)

    ' Reads the backing fields rather than the properties, so unloaded signers or documents are
    ' left out instead of being fetched. A list that was cached empty is written as an empty list.
    If Me._Signers IsNot Nothing
      Me._Signers.ToXml(currentElement, "signers")
    End If

    If Me._EnvelopeDocuments IsNot Nothing
      Me._EnvelopeDocuments.ToXml(currentElement, "envelopeDocuments")
    End If

    ' Ids of zero or below are not written. After FromXml the field keeps its default of 0, which
    ' the lazy status and type getters also treat as "none".
    If Me.MainDocumentDocumentId > 0 Then
      SetAttribute(currentElement, "mainDocumentDocumentId", Me.MainDocumentDocumentId)
    End If

    If Not String.IsNullOrEmpty(Me.MainDocumentTitle) Then
      SetAttribute(currentElement, "mainDocumentTitle", Me.MainDocumentTitle)
    End If

    If Not String.IsNullOrEmpty(Me.MainDocumentExtension) Then
      SetAttribute(currentElement, "mainDocumentExtension", Me.MainDocumentExtension)
    End If

    SetAttribute(currentElement, "mainDocumentLocked", Me.MainDocumentLocked)
    SetAttribute(currentElement, "mainDocumentShowIconInGreyTone", Me.MainDocumentShowIconInGreyTone)
    ' The -1 default stands for "no certifying signing type" and is left out. FromXml then keeps
    ' -1, because that is also the field's initial value.
    If (Me.MainDocumentCertifiedBySigning <> -1) Then
      SetAttribute(currentElement, "mainDocumentCertifiedBySigning", Me.MainDocumentCertifiedBySigning)
    End If

    If Me.MainDocumentStatusId > 0 Then
      SetAttribute(currentElement, "mainDocumentStatusId", Me.MainDocumentStatusId)
    End If

    SetAttribute(currentElement, "mainDocumentHasPermissionDocumentView", Me.MainDocumentHasPermissionDocumentView)

    If Me.MainDocumentParentFileFileId > 0 Then
      SetAttribute(currentElement, "mainDocumentParentFileFileId", Me.MainDocumentParentFileFileId)
    End If

    If Not String.IsNullOrEmpty(Me.MainDocumentParentFileTitle) Then
      SetAttribute(currentElement, "mainDocumentParentFileTitle", Me.MainDocumentParentFileTitle)
    End If

    SetAttribute(currentElement, "mainDocumentParentFileLocked", Me.MainDocumentParentFileLocked)
    SetAttribute(currentElement, "mainDocumentParentFileHasWebPage", Me.MainDocumentParentFileHasWebPage)
    SetAttribute(currentElement, "mainDocumentParentFileIsGeneralArchive", Me.mainDocumentParentFileIsGeneralArchive) 'Not used anmore

    If Me.MainDocumentParentFileStatusId > 0 Then
      SetAttribute(currentElement, "mainDocumentParentFileStatusId", Me.MainDocumentParentFileStatusId)
    End If

    If Me.MainDocumentParentFileStatusIconId > 0 Then
      SetAttribute(currentElement, "mainDocumentParentFileStatusIconId", Me.MainDocumentParentFileStatusIconId)
    End If

    If Me.MainDocumentParentFileTypeId > 0 Then
      SetAttribute(currentElement, "mainDocumentParentFileTypeId", Me.MainDocumentParentFileTypeId)
    End If

    If Me.MainDocumentParentFileTypeIconId > 0 Then
      SetAttribute(currentElement, "mainDocumentParentFileTypeIconId", Me.MainDocumentParentFileTypeIconId)
    End If

    SetAttribute(currentElement, "mainDocumentParentFileHasPermissionFileView", Me.MainDocumentParentFileHasPermissionFileView)

    Return currentElement
  End Function

  Public Shared Function FromXml(provider As GartaNia.Fundamentals.Model.Provider, parentElement As XmlElement, name As String) As Envelope

    ' Looks for the first direct child named name that has a child of its own, and parses that
    ' child as the Envelope element. Matching children without content are skipped. When no child
    ' matches, the result is Nothing rather than an exception.
    If parentElement.HasChildNodes Then
      For Each node As XmlNode In parentElement.ChildNodes
        If node.Name = name Then
          Dim element As XmlElement = TryCast(node, XmlElement)
          If Not (element Is Nothing) AndAlso Not (element.FirstChild Is Nothing) Then
            Return FromXml(provider, TryCast(element.FirstChild, XmlElement))
          End If
        End If
      Next node
    End If

    Return Nothing

  End Function

  Public Shared Function FromXml(provider As GartaNia.Fundamentals.Model.Provider, currentElement As XmlElement) As Envelope

    ' The element must be named after the class, so only "Envelope" is accepted. Any other tag
    ' throws ArgumentException before any field is read.
    If currentElement.Name <> GetType(Envelope).Name Then
      Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Envelope).Name, currentElement.Name))
    End If

    ' Uses the private constructor directly. Unlike Create, it does not check the provider, which
    ' the signer and document lists below also need.
    Dim result As New Envelope(provider)

    With result

      .InternalEnvelopeId = GetInteger(currentElement, "internalEnvelopeId")

      .EnvelopeId = GetGuid(currentElement, "envelopeId")

      .CreatedById = GetInteger(currentElement, "createdById")
      ' The XmlElement indexer looks for a child element named createdBy, not an attribute,
      ' matching the child element that ToXml writes for the creator.
      If (currentElement("createdBy") IsNot Nothing) Then
        .CreatedBy(False) = Users.User.FromXml(provider, currentElement, "createdBy")
      End If

      If currentElement.Attributes("created") IsNot Nothing Then
        .Created = GetDate(currentElement, "created")
      End If

      If currentElement.Attributes("createdByName") IsNot Nothing Then
        .CreatedByName = GetString(currentElement, "createdByName")
      End If

      ' Read without a presence check, unlike most values below. ToXml always writes this
      ' attribute, as it does status.
      .SigningOrder = CType(GetInteger(currentElement, "signingOrder"), SigningEnums.SigningOrder)

      If currentElement.Attributes("completedEnvelopeExpireDate") IsNot Nothing Then
        .CompletedEnvelopeExpireDate = GetDate(currentElement, "completedEnvelopeExpireDate")
      End If

      If currentElement.Attributes("signExpireDate") IsNot Nothing Then
        .SignExpireDate = GetDate(currentElement, "signExpireDate")
      End If

      ' Assigning Status here also rebuilds the cached status string, because
      ' AvoidLocalizeStatusString is still False on a fresh object.
      .Status = CType(GetInteger(currentElement, "status"), SigningEnums.EnvelopeStatus)
      If currentElement.Attributes("statusDateTime") IsNot Nothing Then
        .StatusDateTime = GetDate(currentElement, "statusDateTime")
      End If
      If currentElement.Attributes("statusText") IsNot Nothing Then
        .StatusText = GetString(currentElement, "statusText")
      End If

      If currentElement.Attributes("subStatus") IsNot Nothing Then
        .SubStatus = CType(GetInteger(currentElement, "subStatus"), SigningEnums.EnvelopeSubStatus)
      End If

      If (currentElement.Attributes("signingType") IsNot Nothing) Then
        .SigningType = CType(GetInteger(currentElement, "signingType"), SigningEnums.SigningType)
      End If

      If currentElement.Attributes("skipWsme") IsNot Nothing Then
        .SkipWsme = GetBoolean(currentElement, "skipWsme")
      End If

      If (currentElement("signers") IsNot Nothing) Then
        ' Assigned straight to the field, so the signers from the XML count as loaded and the
        ' Signers getter will not query the provider.
        ._Signers = GartaNiaObjectList(Of Signer).FromXml(provider.Signer, currentElement, "signers")
      End If

      If (currentElement("envelopeDocuments") IsNot Nothing) Then
        Dim documentsList As GartaNiaObjectList(Of EnvelopeDocument) = GartaNiaObjectList(Of EnvelopeDocument).FromXml(provider.EnvelopeDocument, currentElement, "envelopeDocuments")
        ' An empty document list is stored as Nothing rather than as an empty list. A later
        ' EnvelopeDocuments read then loads from the provider instead of returning an empty cached
        ' list.
        If (documentsList IsNot Nothing) AndAlso (documentsList.Count = 0) Then
          '13.10.2020 Denne QC defekt, se bemærkninger i denne halesejler i Quality Central ved at kikke på comment.
          result._EnvelopeDocuments = Nothing
        Else
          result._EnvelopeDocuments = documentsList
        End If

      End If

      If (currentElement.Attributes("mainDocumentDocumentId") IsNot Nothing) Then
        .MainDocumentDocumentId = GetInteger(currentElement, "mainDocumentDocumentId")
      End If

      If (currentElement.Attributes("mainDocumentTitle") IsNot Nothing) Then
        .MainDocumentTitle = GetString(currentElement, "mainDocumentTitle")
      End If

      If currentElement.Attributes("mainDocumentExtension") IsNot Nothing Then
        .MainDocumentExtension = GetString(currentElement, "mainDocumentExtension")
      End If

      If (currentElement.Attributes("mainDocumentLocked") IsNot Nothing) Then
        .MainDocumentLocked = GetBoolean(currentElement, "mainDocumentLocked")
      End If

      If (currentElement.Attributes("mainDocumentShowIconInGreyTone") IsNot Nothing) Then
        .MainDocumentShowIconInGreyTone = GetBoolean(currentElement, "mainDocumentShowIconInGreyTone")
      End If

      If (currentElement.Attributes("mainDocumentCertifiedBySigning") IsNot Nothing) Then
        .MainDocumentCertifiedBySigning = CType(GetInteger(currentElement, "mainDocumentCertifiedBySigning"), SigningEnums.SigningType)
      End If

      If (currentElement.Attributes("mainDocumentStatusId") IsNot Nothing) Then
        .MainDocumentStatusId = GetInteger(currentElement, "mainDocumentStatusId")
      End If

      If currentElement.Attributes("mainDocumentHasPermissionDocumentView") IsNot Nothing Then
        .MainDocumentHasPermissionDocumentView = GetBoolean(currentElement, "mainDocumentHasPermissionDocumentView")
      End If

      If (currentElement.Attributes("mainDocumentParentFileFileId") IsNot Nothing) Then
        .MainDocumentParentFileFileId = GetInteger(currentElement, "mainDocumentParentFileFileId")
      End If

      If (currentElement.Attributes("mainDocumentParentFileTitle") IsNot Nothing) Then
        .MainDocumentParentFileTitle = GetString(currentElement, "mainDocumentParentFileTitle") 'WI 61690 var GetInteger
      End If

      If (currentElement.Attributes("mainDocumentParentFileLocked") IsNot Nothing) Then
        .MainDocumentParentFileLocked = GetBoolean(currentElement, "mainDocumentParentFileLocked")
      End If

      If (currentElement.Attributes("mainDocumentParentFileHasWebPage") IsNot Nothing) Then
        .MainDocumentParentFileHasWebPage = GetBoolean(currentElement, "mainDocumentParentFileHasWebPage")
      End If

      If (currentElement.Attributes("mainDocumentParentFileIsGeneralArchive") IsNot Nothing) Then
        .mainDocumentParentFileIsGeneralArchive = GetBoolean(currentElement, "mainDocumentParentFileIsGeneralArchive")
      End If

      If (currentElement.Attributes("mainDocumentParentFileStatusId") IsNot Nothing) Then
        .MainDocumentParentFileStatusId = GetInteger(currentElement, "mainDocumentParentFileStatusId")
      End If

      If (currentElement.Attributes("mainDocumentParentFileStatusIconId") IsNot Nothing) Then
        .MainDocumentParentFileStatusIconId = GetInteger(currentElement, "mainDocumentParentFileStatusIconId")
      End If

      If (currentElement.Attributes("mainDocumentParentFileTypeId") IsNot Nothing) Then
        .MainDocumentParentFileTypeId = GetInteger(currentElement, "mainDocumentParentFileTypeId")
      End If

      If (currentElement.Attributes("mainDocumentParentFileTypeIconId") IsNot Nothing) Then
        .MainDocumentParentFileTypeIconId = GetInteger(currentElement, "mainDocumentParentFileTypeIconId")
      End If

      If (currentElement.Attributes("mainDocumentParentFileHasPermissionFileView") IsNot Nothing) Then
        .MainDocumentParentFileHasPermissionFileView = GetBoolean(currentElement, "mainDocumentParentFileHasPermissionFileView")
      End If

    End With

    Return result
  End Function

#End Region

#Region " Save and Delete methods "

  Public Function Save() As Integer
    ' Writes the provider's returned id back onto this instance, so IsNewObject turns False after
    ' the first successful save.
    Me.InternalEnvelopeId = Save(Me.Provider, Me)
    Return Me.InternalEnvelopeId
  End Function

  Public Sub Delete()
    ' Removes the stored record by id only. This object keeps its InternalEnvelopeId, so
    ' IsNewObject still reports False afterwards.
    Delete(Me.Provider, Me.InternalEnvelopeId)
  End Sub

  Public Shared Function DeleteObsolete(provider As GartaNia.Fundamentals.Model.Provider) As Integer
    ' Works on the whole store rather than one envelope, so it is shared and needs only a
    ' provider. CheckProvider throws ArgumentNullException when the provider is missing.
    CheckProvider(provider, "DeleteObsolete")
    Return provider.Envelope.DeleteObsolete()
  End Function

#End Region

  Public Function Clone() As Envelope
    ' Relies on the base class's Clone and casts the result with DirectCast, which throws
    ' InvalidCastException if the base ever returns another type.
    Return DirectCast(MyBase.Clone(), Envelope)
  End Function

#End Region

#Region " Private Methods"
  Private Shared Sub CheckProvider(provider As GartaNia.Fundamentals.Model.Provider, nameOfMethod As String)
    If provider Is Nothing Then
      Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
    End If
  End Sub
#End Region

#Region " Public Class Methods "

  Public Shared Function Save(provider As GartaNia.Fundamentals.Model.Provider, envelope As Envelope) As Integer
    If provider Is Nothing
      Throw New ArgumentException("provider is nothing")
    End If

    ' Each shared method below checks the provider and then forwards to provider.Envelope. A
    ' missing provider raises ArgumentException here, not ArgumentNullException.
    Return provider.Envelope.Save(envelope)
  End Function

  Public Shared Function SaveStatus(provider As GartaNia.Fundamentals.Model.Provider, internalEnvelopeId As Integer, status As SigningEnums.EnvelopeStatus, statusDateTime As DateTime, statusText As String, subStatus As SigningEnums.EnvelopeSubStatus, signExpireDate As DateTime?) As Integer
    If provider Is Nothing
      Throw New ArgumentException("provider is nothing")
    End If

    ' Updates the status values of a stored envelope by id, without loading or changing any
    ' Envelope instance. Objects already in memory keep their old Status until they are loaded
    ' again.
    Return provider.Envelope.SaveStatus(internalEnvelopeId, status, statusDateTime, statusText, subStatus, signExpireDate)
  End Function

  Public Shared Sub Delete(provider As GartaNia.Fundamentals.Model.Provider, internalEnvelopeId As Integer)

    If provider Is Nothing
      Throw New ArgumentException("provider is nothing")
    End If

    provider.Envelope.Delete(internalEnvelopeId)
  End Sub

  Public Shared Function LoadById(provider As GartaNia.Fundamentals.Model.Provider, internalEnvelopeId As Integer) As Envelope

    If provider Is Nothing
      Throw New ArgumentException("provider is nothing")
    End If

    Return provider.Envelope.LoadById(internalEnvelopeId)
  End Function

  Public Shared Function LoadActive(provider As GartaNia.Fundamentals.Model.Provider) As GartaNiaObjectList(Of Envelope)
    If provider Is Nothing
      Throw New ArgumentException("provider is nothing")
    End If

    Return provider.Envelope.LoadActive()
  End Function

  Public Shared Function LoadByDocumentId(provider As GartaNia.Fundamentals.Model.Provider, documentId As Integer, loadSigners As Boolean) As GartaNiaObjectList(Of Envelope)

    If provider Is Nothing
      Throw New ArgumentException("provider is nothing")
    End If

    ' loadSigners is passed straight to the provider. Envelopes returned with it False still fill
    ' their signers later through the lazy Signers getter.
    Return provider.Envelope.LoadByDocumentId(documentId, loadSigners)
  End Function

  Public Shared Function LoadBySearchQuery(provider As GartaNia.Fundamentals.Model.Provider, searchQuery As SearchQuery) As GartaNiaObjectList(Of Envelope)

    If provider Is Nothing
      Throw New ArgumentException("provider is nothing")
    End If

    Return provider.Envelope.LoadBySearchQuery(searchQuery)
  End Function

  Public Shared Function LoadBySimpleSearch(provider As GartaNia.Fundamentals.Model.Provider, searchText As String) As GartaNiaObjectList(Of Envelope)

    If provider Is Nothing
      Throw New ArgumentException("provider is nothing")
    End If

    ' Forwards the text with String.Empty as the provider's second argument, so callers of this
    ' overload cannot supply that argument.
    Return provider.Envelope.LoadBySimpleSearch(searchText, String.Empty)
  End Function
#End Region

#Region " Debugging "

  Public ReadOnly Property DebugGetProviderConnectionString As String
    Get
      Dim result As String = String.Empty

      ' Returns a connection string only for the database provider type. With any other provider,
      ' or with none, the result is an empty string.
      If (Not Me.Provider Is Nothing) AndAlso (TypeOf Me.Provider Is GartaNia.Fundamentals.Model.Providers.Database.Provider) Then
        Dim dbProvider As GartaNia.Fundamentals.Model.Providers.Database.Provider = TryCast(Me.Provider, GartaNia.Fundamentals.Model.Providers.Database.Provider)
        If (Not dbProvider Is Nothing) Then
          result = dbProvider.ConnectionString
        End If
      End If

      Return result
    End Get
  End Property

  Public ReadOnly Property DebugGetString As String
    Get
      Dim builder As New StringBuilder

      ' Any exception while building the text is swallowed, and whatever was appended before it is
      ' still returned.
      Try
        builder.AppendLine(String.Format("EnvelopeId: {0}", Me.EnvelopeId.ToString))
        builder.AppendLine(String.Format("InternalEnvelopeId: {0}", Me.InternalEnvelopeId.ToString))
        builder.AppendLine(String.Format("Account: {0}", Me.Account.ToString))
        builder.AppendLine(String.Format("Status: {0}({1})", Me.Status.ToString, CInt(Me.Status)))
        If (Not String.IsNullOrEmpty(Me.StatusText)) Then
          builder.AppendLine(String.Format("StatusText: {0}", Me.StatusText))
        End If

        builder.AppendLine(String.Format("SubStatus: {0}({1})", Me.SubStatus.ToString, CInt(Me.SubStatus)))
        builder.AppendLine(String.Format("CreatedByName: {0}", Me.CreatedByName))
        builder.AppendLine(String.Format("Created: {0}", Me.Created.ToLongDateString & " " & Me.Created.ToLongTimeString))

        builder.AppendLine(String.Format("SigningType: {0}({1})", Me.SigningType.ToString, CInt(Me.SigningType)))

        builder.AppendLine(String.Format("MainDocumentDocumentId: {0}", Me.MainDocumentDocumentId.ToString))
        builder.AppendLine(String.Format("MainDocumentParentFileFileId: {0}", Me.MainDocumentParentFileFileId.ToString))


        ' Reads the backing fields so that debugging output never triggers a provider load. "Is
        ' Nothing" therefore means "not loaded", not "empty".
        If Me._EnvelopeDocuments Is Nothing Then
          builder.AppendLine("_EnvelopeDocuments Is Nothing")
        Else
          builder.AppendLine(String.Format("_EnvelopeDocuments.Count: {0}", Me._EnvelopeDocuments.Count.ToString))
        End If

        If Me._Signers Is Nothing Then
          builder.AppendLine("_Signers Is Nothing")
        Else
          builder.AppendLine(String.Format("_Signers.Count: {0}", Me._Signers.Count.ToString))

          Dim i As Integer = 0
          ' Numbers signers from 0 and indents each signer's own debug text by four spaces under
          ' its header.
          For Each currentSigner As Signer In Me._Signers
            builder.AppendLine(String.Format("    .....Signer {0}", i.ToString))
            builder.Append(currentSigner.DebugGetString("    "))

            i += 1
          Next

          builder.AppendLine

        End If


      Catch ex As Exception

      End Try


      Return builder.ToString

    End Get
  End Property


#End Region

End Class

End Namespace
