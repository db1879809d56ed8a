' Holds one stored version of a document: its major and minor numbers, the path of its file and of
' derived PDF, PDF/A, preview and video files, extraction dates and errors, the creator, and the
' action that produced it. Instance members are mostly plain properties; a few default Nothing to
' an empty string, and DocumentStore and VersionImageSize are filled on first read. The shared
' methods check their arguments and then hand the real work (loading, publishing, draft
' conversion, rollback, deletion, saving) to provider.DocumentVersion. SetAttributesToElement and
' ParseXmlElement are the two halves of an XML round trip, and the user-friendly XML methods wrap
' that round trip with an extra uploadFile child element. A separate group of private methods
' writes compressed data files for version rows and then reports the ids written back to the
' provider.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model.Basic.Interface
Imports GartaNia.Fundamentals.Base.Root
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.StringHelperFunctions.String
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Integration.CPR
Imports SigningEnums


Namespace Model

''' <summary>
''' Each instance carries the provider handed to the base constructor, and the instance members
''' DocumentStore and Save use that provider; the shared methods take a provider as an argument
''' instead.
''' </summary>
<GartaNia.Fundamentals.Model.Basic.Attribute.Analized>
Public Class DocumentVersion
   Inherits GartaNiaObject 

    ' The template the version was made from; Nothing where the version carries none.
    Public Property Template As Document
#Region " Declarations "
#Region " Properties "

   ' Minor-version
  Private _MinorVersion As Integer
   Public Property MinorVersion() As Integer
      Get
         Return _MinorVersion
      End Get
      Set(ByVal value As Integer)
         _MinorVersion = value
      End Set
   End Property
   ' Major-version
  Private _MajorVersion As Integer
   Public Property MajorVersion() As Integer
      Get
         Return _MajorVersion
      End Get
      Set(ByVal value As Integer)
         _MajorVersion = value
      End Set
   End Property

   ''' <summary>
   ''' Joins the two numbers with a dot, so major 2 and minor 3 give "2.3". Unlike ToString, a
   ''' version with no numbers gives "0.0" rather than a label.
   ''' </summary>
   Public ReadOnly Property Version() As String
      Get
         Return MajorVersion.ToString() + "." + MinorVersion.ToString()
      End Get
   End Property

   ''' <summary>True when both the major and the minor version are greater than 0</summary>
   Public ReadOnly Property IsPublishedDraft() As Boolean
      Get
         ' Math.Min is above 0 only when neither number is 0: 1.2 gives True, 1.0 gives False, and
         ' 0.3 gives False.
         Return Math.Min(MinorVersion, MajorVersion) > 0
      End Get
   End Property

   '//--ActionId
  Private _ActionId As DocumentVersionLogAction
   ''' <summary>
   ''' Records which action produced this version; ActionName turns it into display text, and the
   ''' XML round trip carries it in the "actionId" attribute.
   ''' </summary>
   Public Property ActionId() As DocumentVersionLogAction
      Get
         Return _ActionId
      End Get
      Set(ByVal value As DocumentVersionLogAction)
         _ActionId = value
      End Set
   End Property
 Public ReadOnly Property ActionName() As String
        Get
            ' Each listed action maps to a fixed label key that is resolved through
            ' Label.GetLabel, so the text follows the current language. Unknown gives an empty
            ' string. A new DocumentVersionLogAction member needs its own Case here, or it falls
            ' to Case Else and shows as empty.
            Select Case ActionId
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.Unknown
                    Return String.Empty
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_DataFromClient
                    Return GartaNia.Fundamentals.Label.GetLabel("@DocumentVersion_UploadedDocument")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_ImportedFromOutlook
                    Return GartaNia.Fundamentals.Label.GetLabel("@DocumentVersion_ImportedFromOutlook")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_CreatedFromTemplate
                    Return GartaNia.Fundamentals.Label.GetLabel("@DocumentVersion_CreatedFromTemplate")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_DataFromEditing
                    Return GartaNia.Fundamentals.Label.GetLabel("@DocumentVersion_CheckedInAfterEditing")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_UploadNewVersion
                    Return GartaNia.Fundamentals.Label.GetLabel("@LogActionPast_UploadNewVersion")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_PublishedAsPDF
                    Return GartaNia.Fundamentals.Label.GetLabel("@DocVersion_PublishedAsPDF")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_PublishedByProcess
                    Return GartaNia.Fundamentals.Label.GetLabel("@DocumentVersion_PublishedByWF")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_SynchronizedFromOffline
                    Return GartaNia.Fundamentals.Label.GetLabel("@DocumentVersion_SynchronizedFromOffline")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_RolledBack
                    Return GartaNia.Fundamentals.Label.GetLabel("@DocumentVersion_RolledBack")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_ConvertedToDraft
                    Return GartaNia.Fundamentals.Label.GetLabel("@DocumentVersion_ConvertedToDraft")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_Published
                    Return GartaNia.Fundamentals.Label.GetLabel("@DocumentVersion_Published")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_CreatedByMove
                    Return GartaNia.Fundamentals.Label.GetLabel("@DocumentVersion_CreatedByMove")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_CreatedByCopy
                    Return GartaNia.Fundamentals.Label.GetLabel("@DocumentVersion_CreatedByCopy")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_CreatedByExternalDocumentLink
                    Return GartaNia.Fundamentals.Label.GetLabel("@DocumentVersion_CreatedByExternalDocumentLink")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_CreatedByConvToOffice2007
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_ConvertedToOffice2007")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_OverwrittenFromCheckInDialog
                    Return GartaNia.Fundamentals.Label.GetLabel("@DocumentVersion_OverwrittenFromCheckInDialog")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_CreatedUsingAPI
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_CreatedUsingAPI")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_CreatedUsingImportService
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_ImportedUsingDocumentImportService")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_CreatedUsingConvertService
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_ImportedUsingDocumentConversionService")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_CreatedUsingPortman
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_ImportedUsingPortman")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_CreatedAfterDeletingHistory
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_CreatedAfterDeletingVersionHistory")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_CreatedUsingSBSYS
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_ImportedUsingSBSYS")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_CreatedFromLetterMergeTemplate
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_CreatedFromLetterMergeTemplate")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_UpdatedLetterMergeSource
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_UpdatedLetterMergeSource")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_ImplementedMSOPProperties
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_ImplementedMSOPProperties")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_UploadedLetterMergeSource
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_UploadedLetterMergeSource")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_ReMergedUsingWorkflow
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_RemergedUsingWorkflow")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_CreatedOfflineSynchronized
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_CreatedOfflineAndSynchronized")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_CreatedUsingDocumentNote
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_CreatedInGartaniaWebClient")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_CreatedUsingImportServiceV2
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_ImportedUsingDocumentImportV2")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_PublishedByAgenda
                    Return GartaNia.Fundamentals.Label.GetLabel("@Agenda_PublishedByAgenda")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_UnpublishedByAgenda
                    Return GartaNia.Fundamentals.Label.GetLabel("@Agenda_UnpublishedByAgenda")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_PublishedByFlowStart
                    Return GartaNia.Fundamentals.Label.GetLabel("@DocFlow_PublishedByFlowStart")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_PublishedByFlowCompletion
                    Return GartaNia.Fundamentals.Label.GetLabel("@DocFlow_PublishedByFlowCompletion")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_RolledBackByFlowStartFailure
                    Return GartaNia.Fundamentals.Label.GetLabel("@DocFlow_RolledBackByFlowStartFailure")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_RolledBackByFlowCompletionFailure
                    Return GartaNia.Fundamentals.Label.GetLabel("@DocFlow_RolledBackByFlowCompletionFailure")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_CreatedByDocumentDistribution
                    Return GartaNia.Fundamentals.Label.GetLabel("@CreatedByDocumentDistribution")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_CreatedSignDoc
                    Return GartaNia.Fundamentals.Label.GetLabel("@CreatedSignDoc")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_CreatedUsingWebApi
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_CreatedUsingWebApi")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_PublishedUsingWebApi
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_PublishedUsingWebApi")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_ConvertedToDraftUsingWebApi
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_ConvertedToDraftUsingWebApi")
                Case GartaNia.Fundamentals.Enums.DocumentVersionLogAction.DocVersion_RolledBackUsingWebApi
                    Return GartaNia.Fundamentals.Label.GetLabel("@General_RolledBackUsingWebApi")
                ' ParseXmlElement casts any integer to the enum without checking it, so values
                ' that no Case above names also end up here.
                Case Else
                Return ""
            End Select
        End Get        
    End Property
    '//--BaseId
  Public Const BaseIdMaxLength As Integer = 255

  Private _BaseId As String
   ''' <summary>
   ''' ParseXmlElement sets this to an empty string when the "baseId" attribute is absent, and the
   ''' attribute is written only when the value is non-empty. BaseIdMaxLength is not checked by this
   ''' setter.
   ''' </summary>
   Public Property BaseId() As String
      Get
         Return _BaseId
      End Get
      Set(ByVal value As String)
         _BaseId = value
      End Set
   End Property
    '//--MissingVersion
  Private _MissingVersion As Boolean
   ''' <summary>
   ''' Written to XML only when True. Parsing sets False when the attribute is absent, so the value
   ''' still survives a round trip.
   ''' </summary>
   Public Property MissingVersion() As Boolean
      Get
         Return _MissingVersion
      End Get
      Set(ByVal value As Boolean)
         _MissingVersion = value
      End Set
   End Property

   '//--CreatedBy
  Private _createdBy As GartaNia.Fundamentals.Model.Users.UserInformation
   ''' <summary>
   ''' Filled only by ParseXmlElement, from a child element named createdBy through
   ''' UserInformation.FromXml. SetAttributesToElement writes no such element; it writes only
   ''' CreatedById, as the "createdBy" attribute.
   ''' </summary>
   Public Property CreatedBy() As GartaNia.Fundamentals.Model.Users.UserInformation
      Get
         Return _createdBy
      End Get
      Set(ByVal value As GartaNia.Fundamentals.Model.Users.UserInformation)
         _createdBy = value
      End Set
   End Property

   '//--Id
  Private _Id As Integer
   ''' <summary>
   ''' Save refuses any instance whose Id is 0 or below, so a version built by Create must get its
   ''' Id from the provider before Save can be called.
   ''' </summary>
   Public Property Id() As Integer
      Get
         Return _Id
      End Get
      Set(ByVal value As Integer)
         _Id = value
      End Set
   End Property
    '//--DocumentId
  Private _DocumentId As Integer
   Public Property DocumentId() As Integer
      Get
         Return _DocumentId
      End Get
      Set(ByVal value As Integer)
         _DocumentId = value
      End Set
   End Property
    '//--active
  Private _Active As Boolean
   ''' <summary>
   ''' Active and ActiveDraft are always written to XML and always read back, with no presence
   ''' check.
   ''' </summary>
   Public Property Active() As Boolean
      Get
         Return _Active
      End Get
      Set(ByVal value As Boolean)
         _Active = value
      End Set
   End Property
   '//--ActiveDraft
  Private _ActiveDraft As Boolean
   Public Property ActiveDraft() As Boolean
      Get
         Return _ActiveDraft
      End Get
      Set(ByVal value As Boolean)
         _ActiveDraft = value
      End Set
   End Property
    '//--path        
    '  path [Unicode] (255)
  Public Const PathMaxLength As Integer = 255

   '//--path
   Private _Path As String
   ''' <summary>
   ''' The first read replaces Nothing with an empty string and stores it. Because of this,
   ''' Extension, IsWord and IsNative never see Nothing, and assigning Nothing is undone by the next
   ''' read.
   ''' </summary>
   Public Property Path() As String
        Get
            If _Path Is Nothing Then
                _Path = String.Empty
            End If
            Return _Path
        End Get
        Set(ByVal value As String)
            _Path = value
        End Set
    End Property
    '//--PathToPdf
  Private _PathToPdf As String
   ''' <summary>
   ''' PathToPdf, PathToPdfA, PathToPdfPreview and PathToH264Video are plain stored strings; nothing
   ''' in this class derives them from Path.
   ''' </summary>
   Public Property PathToPdf() As String
      Get
         Return _PathToPdf
      End Get
      Set(ByVal value As String)
         _PathToPdf = value
      End Set
   End Property
    '//--pathToPdfA
  Private _PathToPdfA As String
   Public Property PathToPdfA() As String
      Get
         Return _PathToPdfA
      End Get
      Set(ByVal value As String)
         _PathToPdfA = value
      End Set
   End Property

    '//--ImageSize
    '  ImageSize [Unicode] (50)
  Public Const ImageSizeMaxLength As Integer = 50

   '//--ImageSize
  Private _ImageSize As String
   ''' <summary>
   ''' Returns an empty string for Nothing without storing it. VersionImageSize parses this value as
   ''' width and height separated by an X or x.
   ''' </summary>
   Public Property ImageSize() As String
      Get
          Return If(_ImageSize Is Nothing, String.Empty, _ImageSize)
      End Get
      Set(ByVal value As String)
         _ImageSize = value
      End Set
   End Property
    '//--IndexLastError
    '  IndexLastError [DateTime]
  Private _IndexLastError As Date
   ''' <summary>
   ''' IndexLastError, ImageLastError, TextExtractionDate and ImageExtractionDate are always written
   ''' to XML, even when unset (the Date default), but ParseXmlElement sets each one only when its
   ''' attribute is present.
   ''' </summary>
   Public Property IndexLastError() As Date
      Get
         Return _IndexLastError
      End Get
      Set(ByVal value As Date)
         _IndexLastError = value
      End Set
   End Property
    '//--IndexErrorMessage
    '  IndexErrorMessage [varchar] (-1)
  Private _IndexErrorMessage As String
   Public Property IndexErrorMessage() As String
      Get
         Return _IndexErrorMessage
      End Get
      Set(ByVal value As String)
         _IndexErrorMessage = value
      End Set
   End Property
    '//--ImageLastError
    '  ImageLastError [DateTime]
  Private _ImageLastError As Date
   Public Property ImageLastError() As Date
      Get
         Return _ImageLastError
      End Get
      Set(ByVal value As Date)
         _ImageLastError = value
      End Set
   End Property
    '//--ImageErrorMessage
    '  ImageErrorMessage [varchar] (-1)
  Private _ImageErrorMessage As String
   Public Property ImageErrorMessage() As String
      Get
         Return _ImageErrorMessage
      End Get
      Set(ByVal value As String)
         _ImageErrorMessage = value
      End Set
   End Property
    '//--guid    
  Private _Guid As String
   Public Property Guid() As String
      Get
         Return _Guid
      End Get
      Set(ByVal value As String)
         _Guid = value
      End Set
   End Property

   '//--Description
  Private _Description As String
 
   ''' <summary>
   ''' Like Path, the getter stores an empty string in place of Nothing, so DescriptionWithoutBreaks
   ''' can call Replace without a null check.
   ''' </summary>
   Public Property Description() As String
      Get
         If _Description Is Nothing Then
            _Description = String.Empty
         End If
         Return _Description
      End Get
      Set(ByVal value As String)
         _Description = value
      End Set
   End Property

   Public ReadOnly Property DescriptionWithoutBreaks() As String
      Get
         ' CRLF pairs are replaced before lone LFs, so "a" CRLF "b" becomes "a b" with one space
         ' rather than two. A lone CR is left unchanged.
         Return Description.Replace(vbCrLf, " ").Replace(vbLf, " ")
      End Get
   End Property

   '//--DocumentStoreId
  Private _DocumentStoreId As Integer
   Public Property DocumentStoreId() As Integer
      Get
         Return _DocumentStoreId
      End Get
      Set(ByVal value As Integer)
         _DocumentStoreId = value
      End Set
   End Property

   '//--DocumentStore
  Private _DocumentStore As DocumentStore
   ''' <summary>
   ''' Loaded from DocumentStoreId through the instance's provider on the first read and then
   ''' cached. A later change to DocumentStoreId does not reload it; assigning Nothing makes the
   ''' next read load again.
   ''' </summary>
   Public Property DocumentStore() As DocumentStore
      Get
         If _DocumentStore Is Nothing Then
                _DocumentStore = Provider.DocumentStore.LoadById(DocumentStoreId)
            End If
         Return _DocumentStore
      End Get
      Set(ByVal value As DocumentStore)
         _DocumentStore = value
      End Set
   End Property

    '//--created
    '  created [DateTime]
  Private _created As Date
   ''' <summary>
   ''' Created_LocalTime treats this stored value as UTC.
   ''' </summary>
   Public Property Created() As Date
      Get
         Return _created
      End Get
      Set(ByVal value As Date)
         _created = value
      End Set
   End Property
   ''' <summary>
   ''' Reading converts Created with ToLocalTime; writing converts the given value with
   ''' ToUniversalTime before storing it. Under standard DateTime rules, a value of Unspecified kind
   ''' counts as UTC when read and as local when written.
   ''' </summary>
   Public Property Created_LocalTime() As Date
      Get
         Return Created.ToLocalTime()
      End Get
      Set(ByVal value As Date)
         Created = value.ToUniversalTime()
      End Set
   End Property
    '//--CreatedById
    '  CreatedById [int]
  Private _createdById As Integer
   Public Property CreatedById() As Integer
      Get
         Return _createdById
      End Get
      Set(ByVal value As Integer)
         _createdById = value
      End Set
   End Property
    '//--CreatedByName
    '  CreatedByName [Unicode] (255)
  Private _createdByName As String
   Public Property CreatedByName() As String
      Get
         Return _createdByName
      End Get
      Set(ByVal value As String)
         _createdByName = value
      End Set
   End Property
    '//--CreatedBy_DisplayName
    '  CreatedBy_DisplayName [Unicode] (255)
  Private _createdBy_DisplayName As String
   Public Property CreatedBy_DisplayName() As String
      Get
         Return _createdBy_DisplayName
      End Get
      Set(ByVal value As String)
         _createdBy_DisplayName = value
      End Set
   End Property

   '//--FileSize
  Private _FileSize As Long
   ''' <summary>
   ''' Written to XML only when greater than 0, and FileSizeString formats this value.
   ''' </summary>
   Public Property FileSize() As Long
      Get
         Return _FileSize
      End Get
      Set(ByVal value As Long)
         _FileSize = value
      End Set
   End Property

   ''' <summary>
   ''' The getter formats the current FileSize through FileSizeToString on every read, so it always
   ''' reflects FileSize.
   ''' </summary>
   Public Property FileSizeString() As String
      Get
         Return GartaNia.Fundamentals.Functions.String.FileSizeToString(_FileSize)
      End Get
      Set(ByVal value As String)
         _FileSizeToString = value
      End Set
   End Property
   Private _FileSizeToString As String

   '//--UploadFile
  Private _UploadFile As String
   ''' <summary>
   ''' Not part of the attribute round trip; only the user-friendly XML methods carry it, as a child
   ''' element named uploadFile.
   ''' </summary>
   Public Property UploadFile() As String
      Get
         Return _UploadFile
      End Get
      Set(ByVal value As String)
         _UploadFile = value
      End Set
   End Property

   '//--VersionImageSize
  Private _VersionImageSize As System.Drawing.Size = System.Drawing.Size.Empty
   ''' <summary>
   ''' Parsed from ImageSize on the first read that finds it empty, by splitting on 'X' or 'x':
   ''' "800x600" gives Size(800, 600). The result is cached, so a later change to ImageSize is not
   ''' seen. "0x0" parses to an empty size and is parsed again on each read. A value with no
   ''' separator throws IndexOutOfRangeException, and non-numeric parts make Convert.ToInt32 throw
   ''' FormatException.
   ''' </summary>
   Public Property VersionImageSize() As System.Drawing.Size
      Get
         If _VersionImageSize.IsEmpty AndAlso Not String.IsNullOrEmpty(ImageSize) Then
            Dim hh() As String = ImageSize.Split("Xx".ToCharArray)
            _VersionImageSize = New System.Drawing.Size(System.Convert.ToInt32(hh(0)), System.Convert.ToInt32(hh(1)))
         End If
         Return _VersionImageSize
      End Get
      Set(ByVal value As System.Drawing.Size)
         _VersionImageSize = value
      End Set
   End Property

    '//--TextExtractionDate
    '  TextExtractionDate [DateTime]
  Private _TextExtractionDate As Date
   Public Property TextExtractionDate() As Date
      Get
         Return _TextExtractionDate
      End Get
      Set(ByVal value As Date)
         _TextExtractionDate = value
      End Set
   End Property
    '//--ImageExtractionDate
    '  ImageExtractionDate [DateTime]
  Private _ImageExtractionDate As Date
   Public Property ImageExtractionDate() As Date
      Get
         Return _ImageExtractionDate
      End Get
      Set(ByVal value As Date)
         _ImageExtractionDate = value
      End Set
   End Property
    '//--ArchivePeriodName
    '  ArchivePeriodName [Unicode] (255)
  Private _ArchivePeriodName As String
   Public Property ArchivePeriodName() As String
      Get
         Return _ArchivePeriodName
      End Get
      Set(ByVal value As String)
         _ArchivePeriodName = value
      End Set
   End Property
    '//--ArchivePeriodId               
    '  ArchivePeriodId [int]

   '//--ArchivePeriodId
  Private _ArchivePeriodId As Integer
   Public Property ArchivePeriodId() As Integer
      Get
         Return _ArchivePeriodId
      End Get
      Set(ByVal value As Integer)
         _ArchivePeriodId = value
      End Set
   End Property

   '//--PathToH264Video
  Private _PathToH264Video As String
   ''' <summary>
   ''' PathToH264Video, Length and IsSourceH264Video are written to XML only when set (non-empty or
   ''' True) and read back only when their attribute is present.
   ''' </summary>
   Public Property PathToH264Video() As String
      Get
         Return _PathToH264Video
      End Get
      Set(ByVal value As String)
         _PathToH264Video = value
      End Set
   End Property

    '//--Length        
    '  length [Unicode] (50)
  Public Const LengthMaxLength As Integer = 50

   '//--Length
  Private _Length As String
   Public Property Length() As String
      Get
          Return If(_Length Is Nothing, String.Empty, _Length)
      End Get
      Set(ByVal value As String)
         _Length = value
      End Set
   End Property
   '//--IsSourceH264Video
  Private _IsSourceH264Video As Boolean
   Public Property IsSourceH264Video() As Boolean
      Get
         Return _IsSourceH264Video
      End Get
      Set(ByVal value As Boolean)
         _IsSourceH264Video = value
      End Set
   End Property


   '//--PathToPdfPreview
  Private _PathToPdfPreview As String
   Public Property PathToPdfPreview() As String
      Get
         Return _PathToPdfPreview
      End Get
      Set(ByVal value As String)
         _PathToPdfPreview = value
      End Set
   End Property

   '//--Approved
  Private _Approved As Boolean
   ''' <summary>
   ''' Written only when True, so a False value is expressed by the attribute being absent.
   ''' </summary>
   Public Property Approved() As Boolean
      Get
         Return _Approved
      End Get
      Set(ByVal value As Boolean)
         _Approved = value
      End Set
   End Property

   '//--MD5Hash
  Private _MD5Hash As String
   ''' <summary>
   ''' Stored and carried through XML as given; nothing in this class computes or checks it.
   ''' </summary>
   Public Property MD5Hash() As String
      Get
         Return _MD5Hash
      End Get
      Set(ByVal value As String)
         _MD5Hash = value
      End Set
   End Property

   '//--CertifiedBySigning
  Private _CertifiedBySigning As SigningEnums.SigningType = SigningEnums.SigningType.None
   ''' <summary>
   ''' Starts as SigningType.None and is written to XML only when it differs from None; parsing
   ''' casts the integer attribute back to the enum.
   ''' </summary>
   Public Property CertifiedBySigning() As SigningEnums.SigningType
      Get
         Return _CertifiedBySigning
      End Get
      Set(ByVal value As SigningEnums.SigningType)
         _CertifiedBySigning = value
      End Set
   End Property

   ''' <summary>
   ''' Includes the leading dot, as in ".docx", and is an empty string when Path has no extension
   ''' (Path is never Nothing).
   ''' </summary>
   Public ReadOnly Property Extension() As String
      Get
         Return System.IO.Path.GetExtension(Path)
      End Get
   End Property

   Public ReadOnly Property IsWord() As Boolean
      Get
         ' The extension is lowercased before the lookup, so entries in Document.WordExtensions
         ' must be lowercase to match.
         Return Document.WordExtensions.Contains(Extension.ToLower())
      End Get
   End Property

   Public ReadOnly Property IsNative() As Boolean
      Get
         ' Unlike IsWord this comparison is case-sensitive, so a path ending in ".GartaNia" gives
         ' False.
         Return Extension = ".gartania"
      End Get
   End Property

   ''' <summary>
   ''' Written to XML only when above 0. The three-argument Delete passes such a value to the
   ''' provider; the two-argument Delete passes 0.
   ''' </summary>
   Public Property QueueEntryId As Integer = 0

#End Region '/ Properties

#Region " Methods "

   ''' <summary>
   ''' A 0.0 version gives a localized label; any other version gives "major.minor", e.g. 1.4 gives
   ''' "1.4".
   ''' </summary>
   Public Overrides Function ToString() As String
      If MajorVersion = 0 And MinorVersion = 0 Then
            Return Label.GetLabel("@MailRoom_NoVersion")
      End If
      Return String.Format("{0}.{1}", MajorVersion, MinorVersion)
   End Function

#End Region '/ Methods
#End Region '/ Declarations

#Region "  Conversion Methods "

   ''' <summary>
   ''' Only Pdf or PdfA come out of this method; PdfPreview is never returned here.
   ''' </summary>
   Public Shared Function ConvertBooleanToPdfMode(ByVal isPdfA As Boolean) As PdfMode
      If isPdfA Then
         Return PdfMode.PdfA
      Else
         Return PdfMode.Pdf
      End If
   End Function

#End Region

#Region " Factory Methods "

   ''' <summary>
   ''' The new instance has Id 0 and has not been stored, so Save throws for it until an Id is
   ''' assigned.
   ''' </summary>
   Public Shared Function Create(ByVal provider As Provider) As DocumentVersion
      If provider Is Nothing Then
         Throw New ArgumentNullException("provider")
      End If
      Return New DocumentVersion(provider)
   End Function

   Public Shared Function LoadById(ByVal provider As Provider, ByVal id As Integer) As DocumentVersion
      ' Checking for 0 first makes id 0 return Nothing even when provider is Nothing. A negative
      ' id passes this check and throws ArgumentOutOfRangeException below.
      If id = 0 Then
         Return Nothing
      End If
      If provider Is Nothing Then
         Throw New ArgumentNullException("provider")
      End If
      If id <= 0 Then
         Throw New ArgumentOutOfRangeException("documentId", id, "The parameter has the value of 0 or below")
      End If
      Return provider.DocumentVersion.LoadById(id)
   End Function

   ''' <summary>
   ''' Takes the same guards as LoadById, with one difference: a web-service provider is cloned, and
   ''' the load runs on the clone.
   ''' </summary>
   Public Shared Function LoadActive(ByVal provider As Provider, ByVal id As Integer) As DocumentVersion
      If id = 0 Then
         Return Nothing
      End If
      If provider Is Nothing Then
         Throw New ArgumentNullException("provider")
      End If
      If id <= 0 Then
         Throw New ArgumentOutOfRangeException("documentId", id, "The paraneter has the value of 0 or below")
      End If

      Dim internalProvider As Provider = Nothing
      ' The clone, not the caller's provider, does the call. Any other provider type is used as
      ' is.
      If TypeOf provider Is Providers.WebService.Provider Then
         internalProvider = DirectCast(provider, Providers.WebService.Provider).Clone
      Else
         internalProvider = provider
      End If

      Dim loadedVersion As DocumentVersion = Nothing
      Try
         ' If Clone returned Nothing, no load runs and the method returns Nothing.
         If (internalProvider IsNot Nothing) Then
            loadedVersion = internalProvider.DocumentVersion.LoadActive(id)
         End If
      Finally
         ' Only a clone is disposed; the identity check keeps the caller's own provider alive, and
         ' the Finally block disposes the clone even when the load throws.
         If (internalProvider IsNot Nothing) AndAlso internalProvider IsNot provider Then
            internalProvider.Dispose()
         End If
      End Try
      internalProvider = Nothing
      Return loadedVersion

   End Function

   ''' <summary>
   ''' Same guard order as LoadById: 0 returns Nothing, a negative id throws, and any other id goes
   ''' to the provider's LoadDraft.
   ''' </summary>
   Public Shared Function LoadDraft(ByVal provider As Provider, ByVal id As Integer) As DocumentVersion
      If id = 0 Then
         Return Nothing
      End If
      If provider Is Nothing Then
         Throw New ArgumentNullException("provider")
      End If
      If id <= 0 Then
         Throw New ArgumentOutOfRangeException("documentId", id, "The paraneter has the value of 0 or below")
      End If
      Return provider.DocumentVersion.LoadDraft(id)
   End Function

   ''' <summary>
   ''' Same guard order as LoadById, handing the id to the provider's LoadLatest.
   ''' </summary>
   Public Shared Function LoadLatest(ByVal provider As Provider, ByVal id As Integer) As DocumentVersion
      If id = 0 Then
         Return Nothing
      End If
      If provider Is Nothing Then
         Throw New ArgumentNullException("provider")
      End If
      If id <= 0 Then
         Throw New ArgumentOutOfRangeException("documentId", id, "The paraneter has the value of 0 or below")
      End If
      Return provider.DocumentVersion.LoadLatest(id)
   End Function

   ''' <summary>
   ''' Same guard order as LoadById; the provider finds the version from its publish log entries.
   ''' </summary>
   Public Shared Function LoadLatestPublishFromLog(ByVal provider As Provider, ByVal documentId As Integer) As DocumentVersion
      If documentId = 0 Then
         Return Nothing
      End If
      If provider Is Nothing Then
         Throw New ArgumentNullException("provider")
      End If
      If documentId <= 0 Then
         Throw New ArgumentOutOfRangeException("documentId", documentId, "The paraneter has the value of 0 or below")
      End If
      Return provider.DocumentVersion.LoadLatestPublishFromLog(documentId)
   End Function

   ''' <summary>
   ''' Unlike the single-version loaders there is no early return for 0, so documentId 0 throws
   ''' ArgumentOutOfRangeException.
   ''' </summary>
   Public Shared Function LoadAll(ByVal provider As Provider, ByVal documentId As Integer) As GartaNiaObjectList(Of DocumentVersion)
      If provider Is Nothing Then
         Throw New ArgumentNullException("provider")
      End If
      If documentId <= 0 Then
         Throw New ArgumentOutOfRangeException("documentId", documentId, "The parameter has the value of 0 or below")
      End If
      Return provider.DocumentVersion.LoadAll(documentId)
   End Function

#End Region '/ Factory Methods

    ''' <summary>
    ''' Returns the DocumentVersionId of each entry whose files were written. CreateDocumentDataFile
    ''' either returns True or throws, so the first failure ends the loop and no partial list comes
    ''' back. The list returned is the input UpdateDocumentVersionList expects.
    ''' </summary>
    Private Shared Function CreateDocumentDataFileList(ByVal documentVersionList As GartaNiaObjectList(Of DocumentVersionForDocumentDataMove)) As GartaNiaObjectList(Of Integer)
        Dim idList As New GartaNiaObjectList(Of Integer)
        For Each versionData As DocumentVersionForDocumentDataMove In documentVersionList
            If CreateDocumentDataFile(versionData) Then
                idList.Add(versionData.DocumentVersionId)
            End If
        Next
        Return idList
    End Function

    ''' <summary>
    ''' Writes the document data file first, then the image data file. Stage 2 returns True or
    ''' throws, so a call that returns always returns True, and the image file is never written when
    ''' the document data file fails.
    ''' </summary>
    Public Shared Function CreateDocumentDataFile(ByVal documentVersionForDocumentDataMove As DocumentVersionForDocumentDataMove) As Boolean
        Dim success As Boolean = True

        success = success AndAlso CreateDocumentDataFileStage2(documentVersionForDocumentDataMove.DocumentDataPath, documentVersionForDocumentDataMove.DocumentData)
        success = success AndAlso CreateDocumentDataFileStage2(documentVersionForDocumentDataMove.ImageDataPath, documentVersionForDocumentDataMove.ImageData)

        Return success
    End Function

    ''' <summary>
    ''' An empty dataPath does nothing and returns True. Otherwise the directory is created if
    ''' needed and any existing file at dataPath is deleted first, so an empty dataString leaves no
    ''' file at dataPath. Any failure is rethrown as an Exception that wraps the original.
    ''' </summary>
    Private Shared Function CreateDocumentDataFileStage2(ByVal dataPath As String, ByVal dataString As String) As Boolean

        Try
            If Not String.IsNullOrEmpty(dataPath) Then
                If Not System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(dataPath)) Then
                    System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(dataPath))
                End If

                If System.IO.File.Exists(dataPath) Then
                    System.IO.File.Delete(dataPath)
                End If

                If Not String.IsNullOrEmpty(dataString) Then
                    ' write string to file
                    Dim tempFileName As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(dataPath), System.Guid.NewGuid.ToString() & ".txt")
                    ' File.WriteAllText encodes as UTF-8 without a byte order mark, so the bytes
                    ' read back are the UTF-8 form of dataString.
                    System.IO.File.WriteAllText(tempFileName, dataString)

                    Dim fs As New System.IO.FileStream(tempFileName, System.IO.FileMode.Open)
                    ' A VB array declared with upper bound Length - 1 holds exactly Length bytes.
                    ' CInt throws OverflowException for a file above Integer.MaxValue bytes, and
                    ' the outer Catch wraps that exception.
                    Dim uncompressedBytes(CInt(fs.Length) - 1) As Byte
                    fs.Read(uncompressedBytes, 0, CInt(fs.Length))
                    fs.Close()
                    Try
                        ' A failed delete of the temporary file is ignored, so it cannot stop the
                        ' compressed file from being written.
                        System.IO.File.Delete(tempFileName)
                    Catch ex As Exception
                    End Try

                    Dim compressedBytes() As Byte = CompressWrapper.CompressBytes(uncompressedBytes, 2)

                    System.IO.File.WriteAllBytes(dataPath, compressedBytes)
                End If
            End If

        Catch ex As Exception
            Throw New System.Exception("Exception on DocumentData creation", ex)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Joins the ids with commas and trims the trailing comma: {12, 40, 7} gives "12,40,7". An
    ''' empty list sends an empty string to the provider.
    ''' </summary>
    Private Shared Sub UpdateDocumentVersionList(ByVal provider As Provider, ByVal createdDocumentDataIdList As GartaNiaObjectList(Of Integer))
        Dim idList As String = String.Empty
        For Each id As Integer In createdDocumentDataIdList
            idList = idList & id.ToString() & ","
        Next
        idList = idList.TrimEnd(",".ToCharArray())
        provider.DocumentVersion.UpdateDocumentData(idList)
    End Sub

    Private Shared Function LoadAllForDocumentDataMove(ByVal provider As Provider) As GartaNiaObjectList(Of DocumentVersionForDocumentDataMove)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return provider.DocumentVersion.LoadAllForDocumentDataMove()
    End Function
#Region " Methods "

   ''' <summary>
   ''' majorVersion and minorVersion are ByRef, so the provider's GetNextVersion fills them in for
   ''' the caller; the checks make sure it never runs with a missing provider or a non-positive
   ''' document id.
   ''' </summary>
   Public Shared Sub GetNextVersion(ByVal provider As Provider, ByVal documentId As Integer, ByRef majorVersion As Integer, ByRef minorVersion As Integer, ByVal actionType As Enums.ActionType)
      If provider Is Nothing Then
         Throw New ArgumentNullException("provider")
      End If
      If documentId <= 0 Then
         Throw New ArgumentOutOfRangeException("documentId", documentId, "The parameter has the value of 0 or below")
      End If
      provider.DocumentVersion.GetNextVersion(documentId, majorVersion, minorVersion, actionType)
   End Sub

   ''' <summary>
   ''' Creates an element with the caller's name in the parent's document and appends it as a child.
   ''' Only the attributes from SetAttributesToElement are added; base ToXml is not called. Because
   ''' the name can differ from the class name, read the element back with the FromXml overload that
   ''' takes a name.
   ''' </summary>
   Public Overloads Sub ToXml(ByVal parentElement As XmlElement, ByVal name As String)
      Dim currentElement As XmlElement = parentElement.OwnerDocument.CreateElement(name)
      SetAttributesToElement(currentElement)
      parentElement.AppendChild(currentElement)
   End Sub

   ''' <summary>
   ''' The element comes from the base ToXml, and this override then adds the version's attributes
   ''' to it.
   ''' </summary>
   Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
      SetAttributesToElement(currentElement)
      Return currentElement
   End Function

   ''' <summary>
   ''' The id, documentStoreId, created, documentId, version numbers, active flags, four date fields
   ''' and actionId are always written. Every other attribute is written only when non-empty,
   ''' positive, True or not None. ParseXmlElement reads the optional ones only when present, so a
   ''' new property needs matching code on both sides to survive a round trip.
   ''' </summary>
   Private Sub SetAttributesToElement(ByRef currentElement As XmlElement)

      SetAttribute(currentElement, "id", Id)
      If Not String.IsNullOrEmpty(Guid) Then SetAttribute(currentElement, "guid", Guid)
      SetAttribute(currentElement, "documentStoreId", DocumentStoreId)
      SetAttribute(currentElement, "created", Created)
      If CreatedById > 0 Then SetAttribute(currentElement, "createdBy", CreatedById)
      If Not String.IsNullOrEmpty(CreatedByName) Then SetAttribute(currentElement, "createdByName", CreatedByName)
      If Not String.IsNullOrEmpty(CreatedBy_DisplayName) Then SetAttribute(currentElement, "createdByDisplayName", CreatedBy_DisplayName)
      SetAttribute(currentElement, "documentId", DocumentId)
      SetAttribute(currentElement, "majorVersion", MajorVersion)
      SetAttribute(currentElement, "minorVersion", MinorVersion)
      SetAttribute(currentElement, "active", Active)
      SetAttribute(currentElement, "activeDraft", ActiveDraft)
      If Not String.IsNullOrEmpty(Path) Then SetAttribute(currentElement, "path", Path)
      If Not String.IsNullOrEmpty(Description) Then SetAttribute(currentElement, "description", Description)
      If FileSize > 0 Then SetAttribute(currentElement, "fileSize", FileSize)
      If Not String.IsNullOrEmpty(ImageSize) Then SetAttribute(currentElement, "imageSize", ImageSize)
      If Not String.IsNullOrEmpty(IndexErrorMessage) Then SetAttribute(currentElement, "indexErrorMessage", IndexErrorMessage)
      SetAttribute(currentElement, "indexLastError", IndexLastError)
      If Not String.IsNullOrEmpty(ImageErrorMessage) Then SetAttribute(currentElement, "imageErrorMessage", ImageErrorMessage)
      If Not String.IsNullOrEmpty(PathToPdfA) Then SetAttribute(currentElement, "pathToPdfA", PathToPdfA)
      SetAttribute(currentElement, "imageLastError", ImageLastError)
      SetAttribute(currentElement, "actionId", ActionId)
      If Not String.IsNullOrEmpty(BaseId) Then SetAttribute(currentElement, "baseId", BaseId)
      If MissingVersion Then SetAttribute(currentElement, "missingVersion", MissingVersion)
      If Not String.IsNullOrEmpty(PathToPdf) Then SetAttribute(currentElement, "pathToPdf", PathToPdf)
      If Not String.IsNullOrEmpty(PathToPdfA) Then SetAttribute(currentElement, "pathToPdfA", PathToPdfA)
      SetAttribute(currentElement, "textExtractionDate", TextExtractionDate)
      SetAttribute(currentElement, "imageExtractionDate", ImageExtractionDate)
      If Not String.IsNullOrEmpty(ArchivePeriodName) Then SetAttribute(currentElement, "archivePeriodName", ArchivePeriodName)
      If ArchivePeriodId > 0 Then SetAttribute(currentElement, "archivePeriodId", ArchivePeriodId)
      If CertifiedBySigning <> SigningEnums.SigningType.None Then SetAttribute(currentElement, "certifiedBySigning", CertifiedBySigning)
      If Not String.IsNullOrEmpty(PathToH264Video) Then SetAttribute(currentElement, "pathToH264Video", PathToH264Video)
      If Not String.IsNullOrEmpty(Length) Then SetAttribute(currentElement, "length", Length)
      If IsSourceH264Video Then SetAttribute(currentElement, "isSourceH264Video", IsSourceH264Video)
      If Approved Then SetAttribute(currentElement, "approved", Approved)
      If Not String.IsNullOrEmpty(MD5Hash) Then SetAttribute(currentElement, "md5Hash", MD5Hash)
      If QueueEntryId > 0 Then SetAttribute(currentElement, "queueEntryId", QueueEntryId)

   End Sub

   Protected Overrides Function ToUserFriendlyXmlVersion1_0(ByVal parentElement As XmlElement) As XmlElement
      ' Uses the overriding ToXml, so the element carries the base content plus all version
      ' attributes before uploadFile is added.
      Dim currentElement As XmlElement = ToXml(parentElement)

      ' The check is only for Nothing, so an empty UploadFile still produces an empty uploadFile
      ' element.
      If Me.UploadFile IsNot Nothing Then
         AddSimpleElement(currentElement, "uploadFile", Me.UploadFile)
      End If

      Return currentElement
   End Function

   ''' <summary>
   ''' The element's tag must equal the class name, otherwise ArgumentException is thrown. Use this
   ''' overload for elements named after the class.
   ''' </summary>
   Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As DocumentVersion
      If currentElement.Name <> GetType(DocumentVersion).Name Then
         Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DocumentVersion).Name, currentElement.Name))
      End If
      Return ParseXmlElement(provider, currentElement)

   End Function

   ''' <summary>
   ''' Only direct children are searched, and the first element whose name matches is parsed. If no
   ''' child matches, the method returns Nothing rather than throwing.
   ''' </summary>
   Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As XmlElement, ByVal name As String) As DocumentVersion
      If parentElement.HasChildNodes Then
         For Each node As XmlNode In parentElement.ChildNodes
            If node.Name = name Then
               Dim currentElement As XmlElement = TryCast(node, XmlElement)
               If currentElement IsNot Nothing Then
                  Return ParseXmlElement(provider, currentElement)
               End If
            End If
         Next
      End If
      Return Nothing
   End Function

   ''' <summary>
   ''' Attributes that SetAttributesToElement always writes are read here without a presence check.
   ''' Every other attribute is read only when present, so a property whose attribute is absent
   ''' keeps its default.
   ''' </summary>
   Private Shared Function ParseXmlElement(ByVal provider As Provider, ByVal currentElement As XmlElement) As DocumentVersion
      Dim instance As New DocumentVersion(provider)

      With instance

         .Id = GetInteger(currentElement, "id")
         If currentElement.Attributes("guid") IsNot Nothing Then
            .Guid = GetString(currentElement, "guid")
         End If
         If currentElement.Attributes("documentStoreId") IsNot Nothing Then
            .DocumentStoreId = GetInteger(currentElement, "documentStoreId")
         End If
         .Created = GetDate(currentElement, "created")
         If currentElement.Attributes("createdBy") IsNot Nothing Then
            .CreatedById = GetInteger(currentElement, "createdBy")
         End If
         If currentElement.Attributes("createdByName") IsNot Nothing Then
            .CreatedByName = GetString(currentElement, "createdByName")
         End If
         ' Reads the creator from a child element named createdBy, separate from the "createdBy"
         ' attribute that holds CreatedById.
         .CreatedBy = Global.GartaNia.Fundamentals.Model.Users.UserInformation.FromXml(provider, currentElement, "createdBy")
         If currentElement.Attributes("createdByDisplayName") IsNot Nothing Then
            .CreatedBy_DisplayName = GetString(currentElement, "createdByDisplayName")
         End If
         .DocumentId = GetInteger(currentElement, "documentId")
         .MajorVersion = GetInteger(currentElement, "majorVersion")
         .MinorVersion = GetInteger(currentElement, "minorVersion")
         .Active = GetBoolean(currentElement, "active")
         .ActiveDraft = GetBoolean(currentElement, "activeDraft")
         If currentElement.Attributes("path") IsNot Nothing Then
            .Path = GetString(currentElement, "path")
         End If
         If currentElement.Attributes("description") IsNot Nothing Then
            .Description = GetString(currentElement, "description")
         End If
         If currentElement.Attributes("fileSize") IsNot Nothing Then
            .FileSize = GetLong(currentElement, "fileSize")
         End If
         ' The integer is cast without checking it against DocumentVersionLogAction, so an unknown
         ' value passes through and ActionName shows it as empty.
         If currentElement.Attributes("actionId") IsNot Nothing Then
            .ActionId = CType(GetInteger(currentElement, "actionId"), DocumentVersionLogAction)
         Else
            .ActionId = DocumentVersionLogAction.Unknown
         End If
         If currentElement.Attributes("baseId") IsNot Nothing Then
            .BaseId = GetString(currentElement, "baseId")
         Else
            .BaseId = String.Empty
         End If
         If currentElement.Attributes("missingVersion") IsNot Nothing Then
            .MissingVersion = GetBoolean(currentElement, "missingVersion")
         Else
            .MissingVersion = False
         End If
         If currentElement.Attributes("imageSize") IsNot Nothing Then
            .ImageSize = GetString(currentElement, "imageSize")
         End If
         If currentElement.Attributes("indexErrorMessage") IsNot Nothing Then
            .IndexErrorMessage = GetString(currentElement, "indexErrorMessage")
         End If
         If currentElement.Attributes("indexLastError") IsNot Nothing Then
            .IndexLastError = GetDate(currentElement, "indexLastError")
         End If
         If currentElement.Attributes("imageErrorMessage") IsNot Nothing Then
            .ImageErrorMessage = GetString(currentElement, "imageErrorMessage")
         End If
         If currentElement.Attributes("imageLastError") IsNot Nothing Then
            .ImageLastError = GetDate(currentElement, "imageLastError")
         End If
         If currentElement.Attributes("pathToPdf") IsNot Nothing Then
            .PathToPdf = GetString(currentElement, "pathToPdf")
         End If
         If currentElement.Attributes("pathToPdfA") IsNot Nothing Then
            .PathToPdfA = GetString(currentElement, "pathToPdfA")
         End If
         If currentElement.Attributes("textExtractionDate") IsNot Nothing Then
            .TextExtractionDate = GetDate(currentElement, "textExtractionDate")
         End If
         If currentElement.Attributes("imageExtractionDate") IsNot Nothing Then
            .ImageExtractionDate = GetDate(currentElement, "imageExtractionDate")
         End If
         If currentElement.Attributes("archivePeriodName") IsNot Nothing Then
            .ArchivePeriodName = GetString(currentElement, "archivePeriodName")
         End If
         If currentElement.Attributes("archivePeriodId") IsNot Nothing Then
            .ArchivePeriodId = GetInteger(currentElement, "archivePeriodId")
         End If
         If currentElement.Attributes("pathToH264Video") IsNot Nothing Then
            .PathToH264Video = GetString(currentElement, "pathToH264Video")
         End If
         If currentElement.Attributes("length") IsNot Nothing Then
            .Length = GetString(currentElement, "length")
         End If
         If currentElement.Attributes("isSourceH264Video") IsNot Nothing Then
            .IsSourceH264Video = GetBoolean(currentElement, "isSourceH264Video")
         End If
         If currentElement.HasAttribute("approved") Then
            .Approved = GetBoolean(currentElement, "approved")
         End If

         If currentElement.HasAttribute("certifiedBySigning") Then
            .CertifiedBySigning = CType(GetInteger(currentElement, "certifiedBySigning"), SigningEnums.SigningType)
         End If
         If currentElement.HasAttribute("md5Hash") Then
            .MD5Hash = GetString(currentElement, "md5Hash")
         End If
         If currentElement.HasAttribute("queueEntryId") Then
            .QueueEntryId = GetInteger(currentElement, "queueEntryId")
         End If
      End With

      Return instance
   End Function
   ''' <summary>
   ''' LoadXml throws XmlException for text that is not well-formed XML.
   ''' </summary>
   Public Shared Function FromUserFriendlyXmlString(ByVal provider As Provider, ByVal xml As String, ByVal version As String) As DocumentVersion
      Dim xmlDoc As XmlDocument = New XmlDocument()
      xmlDoc.LoadXml(xml)
      Return FromUserFriendlyXmlDocument(provider, xmlDoc, version)
   End Function

   Public Shared Function FromUserFriendlyXmlDocument(ByVal provider As Provider, ByVal xmlDocument As XmlDocument, ByVal version As String) As DocumentVersion
      ' Expects a root element named object that wraps the version element; the first element
      ' child of that root is taken.
      Dim currentElement As XmlElement = TryCast(xmlDocument.SelectSingleNode("/object/*"), XmlElement)
      Return FromUserFriendlyXml(provider, currentElement, version)
   End Function

   Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As XmlElement, ByVal version As String) As DocumentVersion
      ' Only "1.0" is supported; any other string, including Nothing, throws
      ' NotImplementedException.
      Select Case version
         Case "1.0"
            Return FromUserFriendlyXmlVersion1_0(provider, currentElement)
         Case Else
            Throw New NotImplementedException("Parsing is not implemented for type """ & GetType(DocumentVersion).Name & """ in  version " & version)
      End Select
   End Function

   Protected Shared Function FromUserFriendlyXmlVersion1_0(ByVal provider As Provider, ByVal currentElement As XmlElement) As DocumentVersion
      ' Goes through the name-checking FromXml, so the wrapped element must be named after the
      ' class.
      Dim instance As DocumentVersion = FromXml(provider, currentElement)

      ' The element indexer returns the first child element named uploadFile, or Nothing, in which
      ' case UploadFile stays Nothing.
      Dim element As XmlElement = currentElement("uploadFile")
      If element IsNot Nothing Then
         instance.UploadFile = GetString(element)
      End If

      Return instance
   End Function

   ''' <summary>
   ''' Only the provider is checked here; the version object, including Nothing, is passed on to the
   ''' provider as given.
   ''' </summary>
   Public Shared Sub MakeDraft(ByVal provider As Provider, ByVal documentVersion As DocumentVersion)
      If provider Is Nothing Then
         Throw New ArgumentNullException("provider")
      End If
      provider.DocumentVersion.MakeDraft(documentVersion)
   End Sub

   ''' <summary>
   ''' The id is not range-checked here, unlike the load methods; the provider receives it as given,
   ''' together with the action to log and the merge flag.
   ''' </summary>
   Public Shared Sub MakeDraft(ByVal provider As Provider, ByVal documentVersionId As Integer, ByVal actionId As DocumentVersionLogAction, ByVal mergeRequired As Boolean)
      If provider Is Nothing Then
         Throw New ArgumentNullException("provider")
      End If
      provider.DocumentVersion.MakeDraft(documentVersionId, actionId, mergeRequired)
   End Sub

   ''' <summary>Set the status of the version as a published version.</summary>
   ''' <param name="provider">Identifies the GartaNia provider to use.</param>
   ''' <param name="documentVersionId">Identifies the id of the version to be published.</param>
   ''' <param name="actionId">Identifies how the publish was performed.</param>
   ''' <param name="mergeRequired">Identifies if the letter needs to be remerged.</param>
   Public Shared Function Publish(ByVal provider As Provider, ByVal documentVersionId As Integer, ByVal actionId As DocumentVersionLogAction, ByVal mergeRequired As Boolean, ByVal changedOnDocumentFlow As Boolean) As Integer
      ' The id is not range-checked; the integer result is whatever the provider's Publish
      ' returns.
      If provider Is Nothing Then
         Throw New ArgumentNullException("provider")
      End If
      Return provider.DocumentVersion.Publish(documentVersionId, actionId, mergeRequired, changedOnDocumentFlow)
   End Function

   ''' <summary>Rolls back the specified DocumentVersion. The DocumentVersion with the same documentVersionId become the most current version.</summary>
   ''' <param name="provider">Identifies the GartaNia provider to use.</param>
   ''' <param name="documentVersionId">Identifies the older version id to be the active version.</param>
   ''' <param name="actionType">Identifies the action type that produced the rollback.</param>
   ''' <param name="description">Identifies the description of the rollback.</param>
   Public Shared Function Rollback(ByVal provider As Provider, ByVal documentVersionId As Integer, ByVal actionType As Enums.ActionType, ByVal description As String) As String
      ' The result string is whatever the provider's Rollback returns; this method only checks
      ' that a provider was given.
      If provider Is Nothing Then
         Throw New ArgumentNullException("provider")
      End If
      Return provider.DocumentVersion.Rollback(documentVersionId, actionType, description)
   End Function

   ''' <summary>
   ''' Only documentId is checked for range; documentId and version are passed to the provider, and
   ''' its boolean result is returned.
   ''' </summary>
   Public Shared Function MakeActiveVersion(ByVal documentId As Integer, ByVal version As Integer, ByVal createdBy As Integer, ByVal provider As Provider) As Boolean
      If provider Is Nothing Then
         Throw New ArgumentNullException("provider")
      End If
      If documentId <= 0 Then
         Throw New ArgumentOutOfRangeException("documentId", documentId, "The parameter has the value of 0 or below")
      End If
      Return provider.DocumentVersion.DocumentVersion_MakeActive(documentId, version)
   End Function

   ''' <summary>
   ''' Equivalent to the three-argument overload with queueEntryId 0.
   ''' </summary>
   Public Shared Sub Delete(ByVal provider As Provider, ByVal documentVersionId As Integer)
      If provider Is Nothing Then
         Throw New ArgumentNullException("provider")
      End If
      provider.DocumentVersion.Delete(documentVersionId, 0)
   End Sub

   Public Shared Sub Delete(ByVal provider As Provider, ByVal documentVersionId As Integer, queueEntryId As Integer)
      If provider Is Nothing Then
         Throw New ArgumentNullException("provider")
      End If
      provider.DocumentVersion.Delete(documentVersionId, queueEntryId)
   End Sub

   ''' <summary>
   ''' Neither documentId nor size is checked; both go straight to the provider.
   ''' </summary>
   Public Shared Sub SaveLatestVersionSize(ByVal provider As Provider, ByVal documentId As Integer, ByVal size As Long)
      If provider Is Nothing Then
         Throw New ArgumentNullException("provider")
      End If
      provider.DocumentVersion.SaveLatestVersionSize(documentId, size)
   End Sub

   ''' <summary>
   ''' Packing factor for version strings: major times this value plus minor, so 3.25 is stored as
   ''' 30025. A round trip only works when minor stays below this value.
   ''' </summary>
   Private Const CONST_VERSIONSTRINGCONVERT As Integer = 10000

    ''' <summary>
    ''' Only updates a version that already exists; Id 0 or below throws, and the save runs through
    ''' the instance's own provider.
    ''' </summary>
    Public Function Save() As Integer
        If Me.Id <= 0 Then
            Throw New Exception("Method Model.DocumentVersion.Save only for change existing objects, but not for create new DocumentVersion!!!")
        End If
        Return Provider.DocumentVersion.Save(Me)
    End Function

   ''' <summary>
   ''' "3.25" gives 3 * 10000 + 25 = 30025, and "3.05" also gives 30005, the same as "3.5". Nothing,
   ''' an empty string, or any text without exactly one dot ("3", "1.2.3") gives 0, and a
   ''' non-numeric part makes CType throw InvalidCastException. A minor of 10000 or more spills into
   ''' the major: "1.10000" gives 20000.
   ''' </summary>
   Public Shared Function ConvertFromStringToInteger(ByVal stringValue As String) As Integer
      If String.IsNullOrEmpty(stringValue) Then Return 0
      Dim s() As String = stringValue.Split("."c)
      If s.Length = 2 Then
         Return (CType(s(0), Integer) * CONST_VERSIONSTRINGCONVERT) + CType(s(1), Integer)
      End If
      Return 0
   End Function

   ''' <summary>
   ''' Integer division and Mod split the value back apart: 30025 gives 3 and 25, so the result is
   ''' "3.25"; 0 gives "0.0".
   ''' </summary>
   Public Shared Function ConvertFromIntegerToString(ByVal integerValue As Integer) As String
      Dim i1 As Integer = integerValue \ CONST_VERSIONSTRINGCONVERT
      Dim i2 As Integer = integerValue Mod CONST_VERSIONSTRINGCONVERT

      Return i1.ToString() + "." + i2.ToString()
   End Function

   Public Shared Sub SaveDescription(ByVal provider As Provider, ByVal documentVersionId As Integer, ByVal description As String, Optional replaceAllDescription As Boolean = False)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        ' A non-positive id is ignored silently, with no call and no exception;
        ' replaceAllDescription is passed on unchanged.
        If documentVersionId > 0 Then
            provider.DocumentVersion.SaveDescription(documentVersionId, description, replaceAllDescription)
        End If
    End Sub

   Public Shared Function VerifyDocumentVersion(ByVal provider As Provider, ByVal documentVersionId As Integer) As Boolean
      If provider Is Nothing Then
         Throw New ArgumentNullException("provider")
      End If

      ' A non-positive id returns False without asking the provider.
      If documentVersionId <= 0 Then
         Return False
      End If
      Return provider.DocumentVersion.VerifyDocumentVersion(documentVersionId)

   End Function

   Public Shared Function SaveCertifiedBySigning(ByVal provider As Provider, ByVal documentVersionId As Integer, ByVal signingType As SigningEnums.SigningType) As Integer
      If provider Is Nothing Then
         Throw New ArgumentNullException("provider")
      End If
      ' A non-positive id returns -1 without a provider call; otherwise the provider's result is
      ' returned.
      If documentVersionId <= 0 Then
         Return -1
      End If
      Return provider.DocumentVersion.SaveCertifiedBySigning(documentVersionId, signingType)
   End Function

   ''' <summary>
   ''' The return value is a path for the preview PDF of this version. For a document that exists
   ''' only on the client, it is just a file name taken from CheckOutPath with a .pdf extension;
   ''' otherwise it is a full path under the offline storage folder.
   ''' </summary>
   Public Function GetClientPreviewPath(offlineStoragePath As String, document As Document) As String
      If document Is Nothing Then Return String.Empty
      If document.IsTemporaryDocumentOnClient Then
            Dim fileName As String = If(document IsNot Nothing, document.CheckOutPath, Nothing)
            ' An empty or Nothing CheckOutPath is returned unchanged; otherwise only the file name
            ' is kept, with no directory, e.g. a path ending "memo.docx" gives "memo.pdf".
            If Not String.IsNullOrEmpty(fileName) Then
                fileName = System.IO.Path.GetFileNameWithoutExtension(fileName) & ".pdf"
            End If
            Return fileName
        End If

        Dim previewDirectory As String = System.IO.Path.Combine(offlineStoragePath, "Previews\" & document.Number)
        If Not System.IO.Directory.Exists(previewDirectory) Then
            System.IO.Directory.CreateDirectory(previewDirectory)
        End If

      ' The title, cleaned by FixFileName, is followed directly by the version with no separator:
      ' title "Report" at version 2.1 gives "Report2.1.pdf".
      Return System.IO.Path.Combine(previewDirectory, document.Title.FixFileName(True) & MajorVersion & "." & MinorVersion & ".pdf")
   End Function

   ''' <summary>
   ''' Pdf and PdfA are what ConvertBooleanToPdfMode returns; PdfPreview is not produced by any
   ''' method in this class.
   ''' </summary>
   Public Enum PdfMode As Integer
      Pdf = 0
      PdfA = 1
      PdfPreview = 2
   End Enum

   ''' <summary>
   ''' Major, Minor, Published and Draft reuse the values of the first two members, so the defined
   ''' values are exactly 1 to 4.
   ''' </summary>
   Public Enum ShowDocumentTypeVersion As Integer
      ShowLastDraft = 1
      ShowLastPublish = 2
       ' Further members that callers use, numbered after the last value in order of first use.
       NotForShortcutOnly = 3
       AllByPermission = 4
       ''' <summary>
       ''' Because these members are aliases, a parsed 2 is the same value as ShowLastPublish, Major
       ''' and Published.
       ''' </summary>
       Major = ShowLastPublish
       Minor = ShowLastDraft
       Published = ShowLastPublish
       Draft = ShowLastDraft
   End Enum

   ''' <summary>
   ''' Accepts only numeric text for a defined value: " 2 " gives the value 2, while "5", "Draft" or
   ''' blank text give False. On False the ByRef argument is left as it was.
   ''' </summary>
   Public Shared Function TryParseToShowDocumentTypeVersion(ByRef showDocumentTypeVersion As DocumentVersion.ShowDocumentTypeVersion, ByVal str As String) As Boolean

      If str Is Nothing OrElse String.IsNullOrEmpty(str.Trim()) Then Return False

      If str <> str.Trim() Then str = str.Trim()
      Dim newInt As Integer = -1
      If Not Integer.TryParse(str, newInt) Then Return False
      ' IsDefined sees each value once, so the aliases do not widen the accepted range beyond 1 to
      ' 4.
      If Not [Enum].IsDefined(GetType(DocumentVersion.ShowDocumentTypeVersion), newInt) Then Return False
      showDocumentTypeVersion = CType(newInt, DocumentVersion.ShowDocumentTypeVersion)
      Return True
   End Function


#End Region '/ Methods

    ''' <summary>
    ''' Friend scope lets only code in the same assembly construct an instance; other callers go
    ''' through Create, which also rejects a Nothing provider.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

End Class '/ DocumentVersion
End Namespace
