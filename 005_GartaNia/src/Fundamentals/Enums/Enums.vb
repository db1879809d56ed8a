' Defines the shared numeric code sets of the program: tree node kinds, conversion formats and
' results, form designer field, property and form kinds, built-in field identifiers, configuration
' component kinds, external publish sites, workflow states and recipient sources, and text kinds.
' Each member is a fixed integer, so a value kept as a number only keeps its meaning while no
' member is renumbered. Many enums carry alias members that repeat an earlier value. An alias
' compares equal to the original, and turning such a value back into a name may give any of the
' names that share it. A member with no explicit value takes the previous member's value plus one,
' so giving a new member an explicit, unused number avoids shifting the members after it.
Namespace Fundamentals.Enums

  ''' <summary>
  ''' A new member needs a value not used here. Values 23, 77, 78 and 107 are unassigned. The
  ''' default of an unassigned variable is OURoot (0), not None.
  ''' </summary>
  Public Enum VirtualNodeType
    ''' <summary>
    ''' Enum.GetValues orders members by the unsigned bit pattern of their values, so None (-1, all
    ''' bits set) comes after OU (328) in that list rather than first.
    ''' </summary>
    None = -1
    OURoot = 0
    OUMail = 1
    OUActivity = 2
    TemplateRoot = 3
    TemplatePersonal = 4
    TemplateFileType = 5
    TemplateGlobal = 6
    TemplateOU = 7
    MetaRoot = 8
    GroupRoot = 9
    DesignerFieldRoot = 10
    DesignerFormRoot = 11
    FileTypeRoot = 12
    DocumentTypeRoot = 13
    DocumentStoreRoot = 14
    EmailTypeRoot = 15
    PhoneTypeRoot = 16
    AddressTypeRoot = 17
    ''' <summary>
    ''' AddressBookAdminstrationRoot (18) and AddressBookAdministration (138) are separate values,
    ''' as are AddressBookRoot (34) and AddressBook (165). A Root member and its later counterpart
    ''' with a similar name are never equal.
    ''' </summary>
    AddressBookAdminstrationRoot = 18
    AdministrationRoot = 19
    AddressBookMoveRoot = 20
    ProfileFileTypeRoot = 21
    ProfileDocumentTypeRoot = 22
    ProfileRoot = 24
    TaskTypeRoot = 25
    GeneralNotificationTypeRoot = 26
    NumberSeriesRoot = 27
    DocumentNumberSeriesRoot = 28
    FileNumberSeriesRoot = 29
    TemplateNumberSeriesRoot = 30
    OfflineNodeRoot = 31
    ''' <summary>
    ''' RecycleBinRoot (32), TemplateRecycleBinRoot (35) and AutomaticDiscardingRecycleBinRoot (76)
    ''' are distinct from RecycleBin (130), TemplateRecycleBin (299) and
    ''' AutomaticDiscardingRecycleBin (295), so a test for recycle-bin nodes must name each value it
    ''' means.
    ''' </summary>
    RecycleBinRoot = 32
    ContactTypeRoot = 33
    AddressBookRoot = 34
    TemplateRecycleBinRoot = 35
    AddressFormatRoot = 36
    DocumentMenuRoot = 37
    FileMenuRoot = 38
    ContactMenuRoot = 39
    UserDefinedMenuRoot = 40
    TaskListRoot = 41
    MailListTypeRoot = 42
    IconFolderRoot = 43
    SearchRoot = 44
    MRURoot = 45
    FavoriteTemplateRoot = 46
    FavouriteRoot = 47
    ''' <summary>
    ''' Clipboard (48), ClipBoardText (252) and ClipboardCaseEmail (275) are distinct values. Visual
    ''' Basic compares member names without regard to case, so a new member that differs from an
    ''' existing one only in case is a duplicate declaration and will not compile.
    ''' </summary>
    Clipboard = 48
    OutlookRoot = 49
    TaskMoveRoot = 50
    IconAssignRoot = 51
    ContactGroupRoot = 52
    AddressBookMergeRoot = 53
    IconMoveRoot = 54
    IconRootsHolder = 55
    TemplateRootHolder = 56
    OURootHolder = 57
    AddressBookRootHolder = 58
    TaskRootHolder = 59
    DisabledUsersRoot = 60
    HiddenUsersRoot = 61
    MRUMoveRoot = 62
    FavoriteFoldersMoveRoot = 63
    MixedObjectsMoveSearchResults = 64
    MixedObjectsMoveSearchResult = 65
    KeywordAttachFileRoot = 66
    KeywordAttachDocumentRoot = 67
    MRUFilesRoot = 68
    MRUDocumentsRoot = 69
    LetterMailingListsRoot = 70
    AlertRoot = 71
    SearchCriteriaRoot = 72
    GlobalMenuRoot = 73
    AddressBookCreateContactRoot = 74
    WebUsersRoot = 75
    AutomaticDiscardingRecycleBinRoot = 76
    MarkedAsWebUsersRoot = 79
    CountriesRoot = 80
    DesignerMobileFormRoot = 81
    DesignerTabletFormRoot = 82
    DesignerDnweFormRoot = 83
    DailyMailRoot = 84
    MyOpenFiles = 85
    MyOrganizationalUnitsOpenFiles = 86
    ''' <summary>
    ''' AgendaRoot (87), AgendaPublishedRoot (113), AgendaPublished (123), DorterexCommonAgendaRoot
    ''' (127) and Agenda (141) each hold their own number, so matching one of them says nothing
    ''' about the others.
    ''' </summary>
    AgendaRoot = 87
    EmailFolderGroup = 88
    ClientUsersRoot = 89
    MobileUsersRoot = 90
    InternalUsersRoot = 91
    ExternalUsersRoot = 92
    NoteTypeRoot = 93
    LevelUpNode = 94
    CurrencyRoot = 95

    'Obsolete
    <Obsolete>
    GarretraZoneRoot = 96

    'Obsolete
    <Obsolete>
    GarretraCaseAgreementPriceRoot = 97
    ''' <summary>
    ''' The Obsolete members still hold values 96 and 97. Reusing those numbers would give one value
    ''' two names.
    ''' </summary>
    DocumentFlowTypeRoot = 98
    ''' <summary>
    ''' NotificationFolderRoot (99) and NotificationFolder (135) are separate values, in the same
    ''' way as DocumentFlowFolderRoot (102) and DocumentFlowFolders (157).
    ''' </summary>
    NotificationFolderRoot = 99
    GarretraSubTariffRoot = 100
    GarretraTariffCategoryServiceBookingClassRoot = 101
    DocumentFlowFolderRoot = 102
    ContactLocalGroupRoot = 103
    ContactADGroupRoot = 104
    ''' <summary>
    ''' AllUsersRoot (105), AllUsersGroup (108) and AllUsers (314) are three separate node kinds.
    ''' DisabledUsersRoot (60) and DisabledUsers (316) also differ, as do HiddenUsersRoot (61) and
    ''' HiddenUsers (317).
    ''' </summary>
    AllUsersRoot = 105
    DNWEFilesRoot = 106
    AllUsersGroup = 108
    DnoObjectWithoutParentRoot = 109
    OneDriveCloudRoot = 110
    OneDriveSharedDocumentsRoot = 111
    ContactEntraIdGroupRoot = 112
    AgendaPublishedRoot = 113
    ' Further members that callers use, numbered after the last value in order of first use.
    PDFFolder = 114
    ''' <summary>
    ''' NOT_STARTED (115) and COMPLETED (116) are node kinds here. WorkflowInstanceState uses
    ''' NotStarted = 0 and Completed = 2, so converting a number from one enum to the other does not
    ''' carry the meaning across.
    ''' </summary>
    NOT_STARTED = 115
    COMPLETED = 116
    SearchResultsRoot = 117
    SearchResultType = 118
    RootRecentlyUsedMoveLocations = 119
    RootFavouriteFolders = 120
    Projects = 121
    Favourites = 122
    AgendaPublished = 123
    AbRelatedContactItems = 124
    MySignatures = 125
    AddressBookSavedSearch = 126
    DorterexCommonAgendaRoot = 127
    HiddenAgendaArea = 128
    AllAssignedToMeVirtualNode = 129
    RecycleBin = 130
    ''' <summary>
    ''' DailyMail is an alias that takes DailyMailRoot's value 84 instead of the next number, so 131
    ''' has no member and Enum.IsDefined returns False for it. DailyMail, DailyMailRoot and
    ''' DailyMailNode all compare equal, and turning 84 back into a name may give any of the three.
    ''' </summary>
    DailyMail = DailyMailRoot
    AttachmentsExplorerFolderNode = 132
    EmailGroupNode = 133
    FavoritesPersonal = 134
    NotificationFolder = 135
    TotpAccounts = 136
    EntraID = 137
    AddressBookAdministration = 138
    AddressFormatAdministration = 139
    AddressType = 140
    Agenda = 141
    ContactMenu = 142
    UserDefinedMenu = 143
    ContactTypeTargetItem = 144
    ContactTypeMergeTree = 145
    ContactTypeCreateTarget = 146
    ContactTypes = 147
    ContactForCreate = 148
    ContactTypeAdministration = 149
    Country = 150
    Currency = 151
    DesignerField = 152
    DesignerForm = 153
    MetaFormMobileFormList = 154
    MetaFormTabletFormList = 155
    MetaFormDnweFormList = 156
    DocumentFlowFolders = 157
    DocumentFlow = 158
    DocumentFlowTypeFolder = 159
    VirtualNodeAggregator = 160
    DocumentMenu = 161
    DocumentStores = 162
    DocumentTypes = 163
    EmailTypesFolder = 164
    AddressBook = 165
    FileTypeFolder = 166
    FileMenu = 167
    GeneralNotificationTypeRootNode = 168
    GlobalMenu = 169
    GroupRootNode = 170
    GroupLocalGroupsNode = 171
    GroupADGroupsNode = 172
    GroupEntryIdGroup = 173
    JournalGroupsNode = 174
    IconFolderRootNode = 175
    IconMoveIconFoldersNode = 176
    IconAssignRootNode = 177
    LetterMailingListRootNode = 178
    MailListCategoryRootNolde = 179
    AllContactsInAddressBook = 180
    ''' <summary>
    ''' DailyMailNode is a third name for 84, so 181 is left without a member in the same way as
    ''' 131.
    ''' </summary>
    DailyMailNode = DailyMailRoot
    DnoObjectWithoutParentRootNode = 182
    WebClientManagementFolder = 183
    WebClientAgreementFolder = 184
    WebClientWorkCasesFolder = 185
    WebClientPageSettings = 186
    Tasks = 187
    TaskRoot = 188
    FileTree = 189
    PhoneTypes = 190
    ProfileBase = 191
    ProfileDocumentType = 192
    ProfileFileType = 193
    SearchCriteria = 194
    SearchResult = 195
    TaskList = 196
    TaskListMove = 197
    TaskType = 198
    Templates = 199
    ''' <summary>
    ''' Root (200) is its own value and does not equal OURoot (0) or any other member ending in
    ''' Root.
    ''' </summary>
    Root = 200
    AgendaTemplatesFolder = 201
    Administration = 202
    Directory = 203
    DirectoryOffice = 204
    DirectoryOfficeLink = 205
    DirectoryLink = 206
    DirectoryNode = 207
    CommonFiles = 208
    File = 209
    Tools = 210
    Inbox = 211
    Outbox = 212
    OutboxMessage = 213
    InboxMessage = 214
    InboxMessageAttachment = 215
    Folder = 216
    FilteredNode = 217
    FilteredCategory = 218
    FilteredSubject = 219
    SubFolder = 220
    SearchFolder = 221
    AdvancedSearchResult = 222
    ContactGroup = 223
    AdministrativeUtility = 224
    Contact = 225
    CommandNode = 226
    Document = 227
    NonTransferedDocuments = 228
    Summary = 229
    StatusNode = 230
    ViewDefinition = 231
    Subject = 232
    Category = 233
    Template = 234
    NotificationNode = 235
    WebEnabledCases = 236
    MessageJobTypeNode = 237
    MenuNode = 238
    MenuTreeLevel = 239
    EntityMenu = 240
    ''' <summary>
    ''' The brackets escape the Object keyword; the member's name is Object.
    ''' </summary>
    [Object] = 241
    ArchiveInstanceType = 242
    MessageJobNode = 243
    MessageJob = 244
    MenuActionExecute = 245
    EmailFolder = 246
    EmailSubFolder = 247
    EmailSearchFolder = 248
    MenuAction = 249
    MenuActionDefinedMenu = 250
    MenuActionFile = 251
    ClipBoardText = 252
    MenuSeparator = 253
    ResponsibleAlias = 254
    Reminders = 255
    DocumentSoftLink = 256
    CaseSoftLink = 257
    ResponsibleAliasX500 = 258
    DocumentLinks = 259
    Correspondents = 260
    CaseLinks = 261
    HitListNode = 262
    HitList = 263
    SearchDocumentHitlist = 264
    SearchContactHitlist = 265
    Email = 266
    EmailAttachment = 267
    FolderEmailFolder = 268
    ObjectLink = 269
    ScheduledJobs = 270
    ScheduledJobTasks = 271
    ArchiveInstance = 272
    RecordMessage = 273
    AutoSavedFileNode = 274
    ClipboardCaseEmail = 275
    ContactGroupMemberNode = 276
    ContactPublicationList = 277
    AdvancedSearchActionNode = 278
    PublicationListContact = 279
    BdmPluginFoundDirectRootNode = 280
    BDMPrintJobs = 281
    TrussetRightDirNo = 282
    TrussetRightCaseNo = 283
    UserNode = 284
    DnoObjectWithoutParent = 285
    OneDrive = 286
    MySharedDocuments = 287
    NumberSeriesGroup = 288
    NumberSeriesDocument = 289
    NumberSeriesFile = 290
    NumberSeriesTemplate = 291
    FavouritesFolder = 292
    SubscriptionFolder = 293
    DnwArchive = 294
    AutomaticDiscardingRecycleBin = 295
    DocumentTypeProperty = 296
    FileTypeProperty = 297
    DocumentsFiles = 298
    TemplateRecycleBin = 299
    ContactRibbonMenu = 300
    DocumentRibbonMenu = 301
    FileRibbonMenu = 302
    GlobalRibbonMenu = 303
    NumberSeriesNode = 304
    NumberSeriesObjectsNode = 305
    NumberSeriesExpireNode = 306
    NumberSeriesExpireDoneNode = 307
    DocumentStore = 308
    DocumentType = 309
    FileType = 310
    NoteType = 311
    GeneralNotificationType = 312
    DocumentsAndFilesAdministration = 313
    AllUsers = 314
    Users = 315
    DisabledUsers = 316
    HiddenUsers = 317
    ClientUsers = 318
    WebUsers = 319
    MobileUsers = 320
    InternalUsers = 321
    ExternalUsers = 322
    AddressBookTypes = 323
    EmailTypes = 324
    AgendaCommittees = 325
    Activities = 326
    ErrandsFolder = 327
    ''' <summary>
    ''' OU (328) is the highest value. A member appended after it takes 329 unless it uses one of
    ''' the unassigned values 23, 77, 78, 107, 131 or 181.
    ''' </summary>
    OU = 328
  End Enum

End Namespace

Namespace Fundamentals.Enums.Conversion
  ''' <summary>
  ''' Not saves to the DB
  ''' </summary>
  Public Enum DocumentType
    ''' <summary>
    ''' The numbers are grouped by family: office formats 0-5, text 10-11, images 20-26.
    ''' </summary>
    Doc = 0
    ''' <summary>
    ''' Each Open XML format is the older format's value plus one: Doc 0 and DocX 1, Ppt 2 and PptX
    ''' 3, Xls 4 and XlsX 5.
    ''' </summary>
    DocX = 1
    Ppt = 2
    PptX = 3
    Xls = 4
    XlsX = 5
    ''' <summary>
    ''' Values 6 to 9 and 12 to 19 have no member, so Enum.IsDefined returns False for them. An
    ''' unassigned DocumentType holds Doc (0), and no member stands for an unknown format.
    ''' </summary>
    Pdf = 10
    Txt = 11
    Bmp = 20
    Jpg = 21
    Png = 22
    Tiff = 23
    Gif = 24
    ''' <summary>
    ''' Tif (25) and Tiff (23) are separate values, as are Jpg (21) and Jpeg (26). A test for one
    ''' spelling does not match the other.
    ''' </summary>
    Tif = 25
    ''' <summary>
    ''' Jpeg (26) is the highest value, so a new format appended here without an explicit number
    ''' would take 27.
    ''' </summary>
    Jpeg = 26
  End Enum
  ''' <summary>
  ''' Not saves to the DB
  ''' </summary>
  Public Enum OperationResult
    ''' <summary>
    ''' Succeed is 0. Every other value, including the negative WrongLicense, is a non-success.
    ''' </summary>
    WrongLicense = -1
    Succeed = 0
    ''' <summary>
    ''' A check written as result &gt; Succeed covers Failed, TimeOut and NoSourceFile but not
    ''' WrongLicense. Only result &lt;&gt; Succeed covers all four non-success values.
    ''' </summary>
    Failed = 1
    TimeOut = 2
    NoSourceFile = 3
  End Enum

End Namespace


Namespace Fundamentals.Enums.Designer
  ''' <summary>
  ''' Unknown is 0, so an unassigned ControlOpenMode reads as Unknown rather than Design or Normal.
  ''' </summary>
  Public Enum ControlOpenMode
    Unknown = 0
    Design = 1
    Normal = 2
  End Enum

  ''' <summary>
  ''' The default of an unassigned BaseFieldType is Integer (0), not Unknown (-1).
  ''' </summary>
  Public Enum BaseFieldType
    ''' <summary>
    ''' Because GetValues orders values as unsigned, Unknown (-1) comes last in that list, after
    ''' NO_FIELD_TYPE (256).
    ''' </summary>
    Unknown = -1
    ''' <summary>
    ''' The brackets escape Visual Basic keywords; the member names are Integer, Double, Date and
    ''' Boolean.
    ''' </summary>
    WholeNumber = 0 ' another name of Integer
    ''' <summary>
    ''' A Select Case takes only the first Case that matches. A Case for WholeNumber followed by a
    ''' separate Case for [Integer] tests the same number 0, so the second Case never runs.
    ''' </summary>
    [Integer] = 0
    ''' <summary>
    ''' [Decimal], [Double] and DecimalNumber are all 1, so a field typed as Decimal cannot be told
    ''' apart from one typed as Double. FloatFieldType (122), Float (244) and RealNumberField (144)
    ''' are separate values.
    ''' </summary>
    [Decimal] = 1 ' another name of Double
    [Double] = 1
    DecimalNumber = 1 ' another name of Double
    CheckBox = 2
    RadioButton = 3
    [Date] = 4
    DateTime = 4 ' another name of Date
    ComboBox = 5
    UserPicker = 6
    OU = 7
    ''' <summary>
    ''' [String], TextBox and Text are all 8. Str (136), TextValue (229) and SINGLELINETEXT (71) are
    ''' different values and do not match a test for Text.
    ''' </summary>
    [String] = 8 ' another name of Text
    TextBox = 8 ' another name of Text
    Text = 8
    MultiLineText = 9
    LongText = 9 ' another name of MultiLineText
    ComplexCustomField = 10
    NoMatter = 11
    BuiltIn = 12
    BuiltInField = 12 ' another name of BuiltIn
    PartPicker = 13
    TabItem = 14
    TabControl = 15
    Link = 16
    SimpleGrid = 17
    ContactSelector = 18
    ItemSelector = 19
    Outlook = 20
    Version = 21
    Formula = 22
    FunctionalField = 23
    BasicObjectBuiltIn = 24
    GroupPicker = 25
    WorkflowProperty = 26
    UserPickerSelection = 27
    ''' <summary>
    ''' [Boolean] and Bool share 28. CheckBox (2), YesNo (116), YesNoField (170) and Bit (130) are
    ''' separate values.
    ''' </summary>
    [Boolean] = 28
    Bool = 28 ' another name of Boolean
    ExternalLookup = 29
    ''' <summary>
    ''' Value 30 is not assigned here.
    ''' </summary>
    SuperGrid = 31
    AirOAndD = 32
    Phrase = 33
    Conversation = 34
    ' Further members that callers use, numbered after the last value in order of first use.
    Ja_Nee_veld = 35
    Numeriek_geheel_veld = 36
    Datum_veld = 37
    Tekstregel_veld = 38
    Link_veld = 39
    Decimaal_geheel_veld = 40
    Numeriek_decimaal_veld = 41
    Selecteer_contacten_veld = 42
    Gesprekken_veld = 43
    Eenvoudig_raster_veld = 44
    Koppelingen_veld = 45
    ActionDate = 46
    Email = 47
    HyperLink = 48
    IdGenerator = 49
    Labels = 50
    ListBox = 51
    ListControl = 52
    Table = 53
    Lookup = 54
    MultiSelectCombo = 55
    MultiSelectList = 56
    SelectCombo = 57
    MultiSelectComboAndTextBox = 58
    SelectList = 59
    AutoSearchTextBox = 60
    MultiAutoSearchTextBox = 61
    DropDown = 62
    Numeric = 63
    Currency = 64
    CreatableDate = 65
    RichTextBox = 66
    SystemColumn = 67
    NoneCharacteristic = 68
    MaskedTextBox = 69
    FileChooser = 70
    SINGLELINETEXT = 71
    PASSWORD = 72
    RICHTEXT = 73
    FILEPATH = 74
    IMAGE = 75
    SIGNATURE = 76
    ANALOGCLOCK = 77
    DIGITALCLOCK = 78
    LABEL = 79
    FILENUMBER = 80
    LIST = 81
    Part = 82
    StateArchiveLookup = 83
    Tags = 84
    MultilineTextBox = 85
    ''' <summary>
    ''' Inside the enum body BuiltInField names this enum's own member, so BuildInField is 12.
    ''' Taking 12 instead of the next number leaves 86 without a member.
    ''' </summary>
    BuildInField = BuiltInField
    ContactList = 87
    Grid = 88
    Calculation = 89
    NotSet = 90
    AirTicket = 91
    GroupSelector = 92
    Int64 = 93
    UserGroupPicker = 94
    Span = 95
    RecurringDate = 96
    SingleOption = 97
    MultiOption = 98
    Unique_Identifier_Key = 99
    [Select] = 100
    PdfStrip = 101
    HtmlStrip = 102
    LinkButton = 103
    ''' <summary>
    ''' RadioButtonList repeats RadioButton (3), so 104 has no member.
    ''' </summary>
    RadioButtonList = RadioButton
    Report = 105
    DateTimePicker = 106
    Line = 107
    PasswordChange = 108
    Contact = 109
    Group = 110
    User = 111
    ExternalLookupConsumer = 112
    BuiltInControl = 113
    DoubleText = 114
    DropdownList = 115
    YesNo = 116
    Button = 117
    Axis = 118
    Number = 119
    CheckBoxList = 120
    IntegerFieldType = 121
    FloatFieldType = 122
    SignatureFieldType = 123
    HasFormula = 124
    MultiSelectionPickList = 125
    Countries = 126
    ConversationHistory = 127
    File = 128
    SystemField = 129
    Bit = 130
    Money = 131
    Percentage = 132
    Picker = 133
    FormPicker = 134
    Custom = 135
    Str = 136
    SingleUserPicker = 137
    UserDefined = 138
    SingleSelection = 139
    FileStatus = 140
    IntegerNumber = 141
    AccountCategory = 142
    DateField = 143
    RealNumberField = 144
    IntegerNumberField = 145
    SingleLineTextBoxField = 146
    MultiLineTextBoxField = 147
    CheckList = 148
    SeriesList = 149
    ObjectValues = 150
    VariableFieldText = 151
    ListSingle = 152
    DatePicker = 153
    Serviceidentifier = 154
    QueryResult = 155
    MultipleListIds = 156
    CompanyPicker = 157
    FilePicker = 158
    Enumerationvalue = 159
    GroupManager = 160
    ''' <summary>
    ''' RadioButtons is a third name for 3, and 161 is left without a member.
    ''' </summary>
    RadioButtons = RadioButton
    ContactPicker = 162
    Attachment = 163
    InfoField = 164
    EmailField = 165
    NumberField = 166
    UserSelect = 167
    DropDownField = 168
    CheckboxField = 169
    YesNoField = 170
    PriceField = 171
    OutlookImportField = 172
    LinkField = 173
    WordText = 174
    WordList = 175
    WordTextHeader = 176
    WordChecked_ListBox = 177
    OrganizationOrPerson = 178
    FieldSet = 179
    FieldTKUSet = 180
    PaymentDetail = 181
    BarCode = 182
    ISBN = 183
    Company = 184
    Person = 185
    Project = 186
    Statement = 187
    BuiltInDateOrText = 188
    Category = 189
    Meta = 190
    ExternalMeta = 191
    Percent = 192
    BuiltInFieldValue = 193
    DocumentDate = 194
    Part_Case = 195
    Part_Organization = 196
    Part_Person = 197
    HTMLEditor = 198
    DictionaryRows = 199
    [Set] = 200
    Combo = 201
    Note = 202
    ComboAsString = 203
    CustomValueList = 204
    SystemValue = 205
    ''' <summary>
    ''' DateAndTime repeats DateTime, which is already [Date] (4). All three names give 4, and 206
    ''' has no member.
    ''' </summary>
    DateAndTime = DateTime
    Record = 207
    WorkFlow = 208
    Rule = 209
    PurchaseInvoice = 210
    TwoColumnsLayout = 211
    ThreeColumnsLayout = 212
    FourColumnsLayout = 213
    AdministrationEntry = 214
    FinancialEntryType = 215
    FinancialEntryTypeMaster = 216
    DateNumber = 217
    DOCUMENTVERSION = 218
    IntegerBased = 219
    Euro = 220
    ftDate = 221
    GroupList = 222
    UnicodeText = 223
    Binding = 224
    ShortDateTime = 225
    UserList = 226
    PartList = 227
    CompositeTypesList = 228
    TextValue = 229
    Picture = 230
    ExternalList = 231
    IntWfPropety = 232
    CollectionIntWfPropety = 233
    UserMergeField = 234
    DocumentBarcode = 235
    IconSet = 236
    Universal = 237
    AutoAssign = 238
    ResourceBox = 239
    OCR = 240
    MicroData = 241
    PictureChooser = 242
    TextArea = 243
    Float = 244
    InternalUserPicker = 245
    ''' <summary>
    ''' None (246), NotSet (90), NO_FIELD_TYPE (256), NoneCharacteristic (68) and Unknown (-1) are
    ''' five different values. An unassigned BaseFieldType holds [Integer] (0), which is none of
    ''' them.
    ''' </summary>
    None = 246
    UserPickerValue = 247
    MultiEntryWithValuesForSelect = 248
    MultiEntry = 249
    UsedTemplate = 250
    CountryComboWithValues = 251
    LanguageComboWithValues = 252
    CurrencyComboWithValues = 253
    GartaNiaJournalItem = 254
    UserGroup = 255
    ''' <summary>
    ''' NO_FIELD_TYPE (256) is the highest value. The next member would take 257 unless it is given
    ''' one of the unassigned values 30, 86, 104, 161 or 206.
    ''' </summary>
    NO_FIELD_TYPE = 256
  End Enum

  Public Enum PropertyType
    ''' <summary>
    ''' MaxLength is 0, so an unassigned PropertyType reads as MaxLength.
    ''' </summary>
    MaxLength = 0
    Lines = 1
    MinimumValue = 2
    MaximumValue = 3
    DefaultValue = 4
    MinimumNumberOfUsers = 5
    MaximumNumberOfUsers = 6
    MemberOfGroup = 7
    PropertyButtonBehaviour = 8
    AllowEmptyDate = 9
    ''' <summary>
    ''' Obsolete with True makes any reference a compile error. The value 10 stays defined, so
    ''' stored numbers still convert.
    ''' </summary>
    <Obsolete("Not in use. Use object property instead", True)>
    MemberOfList = 10
    MinimumNumberOfContacts = 11
    MaximumNumberOfContacts = 12
    FilterType = 13
    LinkType = 14
    LinkPath = 15

    ''' <summary>
    ''' Passing True to Obsolete makes any use a compile error. The bare Obsolete on the
    ''' VirtualNodeType members only raises a warning.
    ''' </summary>
    <Obsolete("Not in use. Use object property instead", True)>
    RelatedCompanyPicker = 16

    <Obsolete("Not in use. Use object property instead", True)>
    MaximumNumberOfSelectedContacts = 17
    MaxNumberRows = 18
    Columns = 19
    MaximumNumberOfSelection = 20
    MandatoryNumberOfSelection = 21
    MinimumNumberOfGroups = 22
    MaximumNumberOfGroups = 23
    ExternalLookupConnectionId = 24
    ExternalLookupSQLQuery = 25
    ExternalLookupColumnDescriptions = 26
    SuperColumns = 27
    SuperGridMode = 28
    ''' <summary>
    ''' Value 29 is not assigned here.
    ''' </summary>
    DefaultNumberOfRows = 30
    DefaultNumberOfColumns = 31

    ''' <summary>
    ''' RelatedComboBox (32) and RelatedComboBoxItemsList (33) come right after
    ''' DefaultNumberOfColumns (31); 29 is the only gap in the run up to 40.
    ''' </summary>
    RelatedComboBox = 32
    RelatedComboBoxItemsList = 33

    <Obsolete("Not in use. Use object property instead", True)>
    HandleContactsWithoutPrimaryEmailType = 34

    ' Further members that callers use, numbered after the last value in order of first use.
    Mandatory = 35
    IncludeUsers = 36
    IncludeGroups = 37
    MaxValueAsNumberOfChars = 38
    CodeType = 39
    MaxValueAsDigits = 40
    ''' <summary>
    ''' This alias repeats 33 instead of taking 41, so both names compare equal and 41 has no
    ''' member.
    ''' </summary>
    ComboBoxValueRelatedValueList = RelatedComboBoxItemsList
  End Enum

  Namespace SuperGrid
    Public Enum Mode
      ''' <summary>
      ''' Both is 0, so it is what an unassigned Mode holds.
      ''' </summary>
      Both = 0
      Grid = 1 'Grid
      Sheet = 2 'Worksheet
      ' Further members that callers use, numbered after the last value in order of first use.
      Text = 3
      xshd = 4
      Binding_SingleValue = 5
      Supported = 6
      ''' <summary>
      ''' None is 7, so a test against None does not catch a Mode that was never assigned, which
      ''' holds Both (0).
      ''' </summary>
      None = 7
      DefaultSelection_present = 8
      Cell = 9
    End Enum
  End Namespace

  Namespace DateTimePicker
    Public Enum ButtonPosition
      ''' <summary>
      ''' UnderLine is 0 and is the value of an unassigned ButtonPosition. None (3) has to be set
      ''' explicitly.
      ''' </summary>
      UnderLine = 0
      AboveLine = 1
      InLine = 2
      None = 3
    End Enum
  End Namespace

  Namespace ExternalLookup
    Public Enum ExternalLookupRelationType
      ''' <summary>
      ''' None is 0, so an unassigned relation type reads as None.
      ''' </summary>
      None = 0
      Companies = 1
      Persons = 2
      Users = 3
    End Enum
  End Namespace

  Namespace Picker
    Public Enum SearchMethod
      ''' <summary>
      ''' Search is 0 and is the default. NoSearch (2) has to be set explicitly and is not what an
      ''' unassigned variable holds.
      ''' </summary>
      Search = 0
      List = 1
      ' Further members that callers use, numbered after the last value in order of first use.
      NoSearch = 2
      ContactList = 3
      OptionMembers = 4
      ListMembers = 5
      AdvancedSearch = 6
    End Enum
  End Namespace

  Public Enum FieldTextType
    NameBeforeAlias = 0
    AliasBeforeName = 1
    NoAliasInText = 2
    ' Further members that callers use, numbered after the last value in order of first use.
    NoAlias_Only = NoAliasInText
    AliasTranslation = AliasBeforeName
    TranslationAlias = NameBeforeAlias
    Translation = NoAliasInText
  End Enum

  Public Enum FormUsage
    ''' <summary>
    ''' General is 0 and is the default. NoAction (3) is a separate value.
    ''' </summary>
    General = 0
    Agenda = 1
    ' Further members that callers use, numbered after the last value in order of first use.
    FormView = 2
    NoAction = 3
    Control = 4
  End Enum

  Public Enum FormType
    ''' <summary>
    ''' The default of an unassigned FormType is File (0), not Unknown (-1).
    ''' </summary>
    Unknown = -1
    ''' <summary>
    ''' File, FileForm and Files all hold 0, so converting 0 to a name may give any of the three,
    ''' while Enum.Parse accepts each of them.
    ''' </summary>
    File = 0
    Document = 1
    Template = 2
    Notification = 3
    Company = 4
    Person = 5
    FormData = 6
    User = 7
    LetterMailingList = 8
    DocumentCheckIn = 9
    ' Further members that callers use, numbered after the last value in order of first use.
    Workflow = 10
    ReportForm = 11
    WorkflowFormTrigger = 12
    StructureForm = 13
    ''' <summary>
    ''' DataForm repeats FormData (6) and FileForm repeats File (0), so 14 and 15 have no member.
    ''' Task and LetterMailing repeat earlier values in the same way, leaving 19 and 22 unassigned.
    ''' </summary>
    DataForm = FormData
    FileForm = File
    ActionForm = 16
    ImportExportForm = 17
    NoteForm = 18
    Task = Notification
    Contact = 20
    Form = 21
    LetterMailing = LetterMailingList
    Subform = 23
    ID = 24
    Project = 25
    CaseTitle = 26
    SubEntity = 27
    Classification = 28
    Criteria = 29
    CaseFolder = 30
    None = 31
    ActionPlan = 32
    Share = 33
    Attachments = 34
    Folder = 35
    Location = 36
    WorkflowDefinition = 37
    ClientForm = 38
    Report = 39
    Import = 40
    TaskModule = 41
    OrgChart = 42
    DebitInvoice = 43
    SelfServiceWeb = 44
    WebCase = 45
    Email = 46
    QuoteRequest = 47
    IntegrationBridge = 48
    MetaFormsMobileDesigner = 49
    MetaFormsTabletDesigner = 50
    MetaFormsDnweDesigner = 51
    ''' <summary>
    ''' Letters through Persons repeat earlier values, so 52 to 57 have no member. Users,
    ''' MailingLists and CheckInDoc do the same, leaving 59 to 61 unassigned.
    ''' </summary>
    Letters = Template
    Files = File
    Documents = Document
    Tasks = Notification
    Organization = Company
    Persons = Person
    ''' <summary>
    ''' WorkFlowForms (58) is separate from Workflow (10) and WorkflowFormTrigger (12).
    ''' </summary>
    WorkFlowForms = 58
    Users = User
    MailingLists = LetterMailingList
    CheckInDoc = DocumentCheckIn
    GeneralNotification = 62
    Create = 63
    StartUpForm = 64
  End Enum

  ''' <summary>
  ''' The value ranges only roughly follow the prefixes. For example, Contact_Position = 6018 lies
  ''' among the User values, and Document_CheckOutDate = 7014 lies among the SearchResultView
  ''' values. Code should not infer the object kind from a range.
  ''' </summary>
  Public Enum BuiltInField
    ''' <summary>
    ''' NotBuiltInField is 0 and is the default. None (8161) and Undefined (8501) are separate
    ''' values and do not match it.
    ''' </summary>
    NotBuiltInField = 0
    File_Number = 1
    File_Title = 2
    File_Created = 3
    File_CreatedBy = 4
    File_LastEdited = 5
    File_LastEditedBy = 6
    File_DocumentCount = 7
    Document_Number = 8
    Document_Title = 9
    Document_CheckedOutTo = 10
    Document_DocumentStore = 11
    Document_DocumentType = 12
    Document_UsedTemplate = 13
    Document_Created = 14
    Document_CreatedBy = 15
    Document_LastEdited = 16
    Document_LastEditedBy = 17
    File_JournalPicker = 18
    Document_JournalPicker = 19
    File_Parts = 20
    Document_Parts = 21
    Document_FileSize = 22
    Task_Created = 23
    Task_CreatedBy = 24
    Task_Subject = 25
    Task_Conversation = 26
    Task_Type = 27
    Task_DueDate = 28
    Task_StartDate = 29
    Task_Status = 30
    Task_Priority = 31
    Task_Fulfilled = 32
    Task_AssignedTo = 33
    Task_FinishDate = 34
    Task_TotalWork = 35
    Task_ActualWork = 36
    Task_Companies = 37
    Task_Kilometers = 38
    Task_PaymentInformation = 39
    Task_ReminderList = 40
    Task_ReminderAssigned = 41
    Task_ReminderMe = 42
    ''' <summary>
    ''' Declaration order does not matter here. Task_Parts is 44 and the next member is 43.
    ''' </summary>
    Task_Parts = 44
    Document_EditableDocumentType = 43
    Document_MailList = 45
    FileDocument_Keyword = 46
    File_Id = 47
    ''' <summary>
    ''' This is a separate value from Document_LastEdited (16). The same holds for
    ''' Document_Document_Type (49) against Document_DocumentType (12).
    ''' </summary>
    Document_Last_Edited = 48
    Document_Document_Type = 49
    ''' <summary>
    ''' The numbering jumps from 49 to 2014, so 50 to 2013 have no member, and a cast of any of
    ''' those numbers gives a value Enum.IsDefined rejects.
    ''' </summary>
    Document_Published = 2014
    Document_PublishedBy = 2015
    Document_Status = 2018
    File_Status = 2019
    File_StatusChanged = 2020
    File_StatusChangedBy = 2021
    'APPROVE 103838 BEGIN
    File_Description = 2022
    Document_Description = 2023
    'APPROVE 103838 END
    Document_DefaultNameFormat = 2024
    Document_ExternalPublish = 2025
    Document_DisableMerge = 2026
    Document_ExternalPublishSitePath = 2027
    Document_CreationPath = 2028
    Document_PropertyLastEdited = 2029

    File_EnableArchiving = 2030
    Document_EnableArchiving = 2031
    AutomaticDiscardingCode = 2032
    AutomaticDiscardingDate = 2033
    ''' <summary>
    ''' Obsolete with True blocks every reference at compile time while keeping 2034 defined.
    ''' </summary>
    <Obsolete("obsolete", True)>
    File_LatestDocumentPublishDate = 2034
    Document_DeliveryType = 2035
    Document_Project_Number = 2036
    Document_Project_Title = 2037
    Document_Template_Number = 2038
    Document_Template_VersionUsed = 2039
    'APPROVE 103838 BEGIN
    Document_Version = 2040
    File_JournalDate = 2041
    File_FinishDate = 2042
    'APPROVE 103838 END


    File_FileType = 2043

    Identity = 2044 'UP-140353

    Subject = 2045 'OutlookSubject
    LedgerAccount = 2046

    PrimaryDepartment = 2047
    Localization = 2048
    Currency = 2049

    ActivityList = 2050 'OU
    NearestOUName = 2051 'OU

    'UP-143326 BEGIN
    CheckInComment = 2052
    'UP-143326 END

    'Contact
    Contact_Addresses = 3001
    Contact_EmailAddresses = 3002
    Contact_Phone = 3003
    Contact_Persons = 3004
    Contact_URL = 3005
    Contact_Company = 3006
    Contact_Name = 3007
    Person_FirstName = 3008
    Person_LastName = 3009
    Person_DisplayName = 3010
    Contact_Account = 3011
    Contact_Parts = 3012
    Contact_Created = 3013
    Contact_CreatedBy = 3014
    Contact_LastEdited = 3015
    Contact_LastEditedBy = 3016
    Company_CVR = 3017
    'Contact

    'Form
    Form_Title = 4001
    Form_Created = 4002
    Form_CreatedBy = 4003
    Form_LastEdited = 4004
    Form_LastEditedBy = 4005
    'Form

    'Global
    Global_Delimiter = 5000
    Global_Information = 5001
    Global_MirrorField = 5002
    Global_LinkButton = 5003
    Global_LinkedPicture = 5004
    Global_Report = 5005
    'Global

    'User
    User_FirstName = 6000
    User_LastName = 6001
    User_UserName = 6002
    User_Initials = 6003
    User_Title = 6004
    User_WebPage = 6005
    User_HomeDirectory = 6006
    User_Account = 6007
    User_Domain = 6008
    User_Company = 6009
    User_Department = 6010
    User_Manager = 6011
    User_Description = 6012
    User_Groups = 6013
    User_Phones = 6014
    User_Addresses = 6015
    User_EmailAddresses = 6016
    User_Office = 6017
    Contact_Position = 6018
    User_Password = 6019
    User_Cpr = 6020
    User_DefaultPage = 6021
    'User

    'SearchResultView
    SearchResultView_Icon = 7001
    SearchResultView_Name = 7002
    SearchResultView_Relevance = 7003
    SearchResultView_Number = 7004
    SearchResultView_Title = 7005
    SearchResultView_Created = 7006
    SearchResultView_CreatedBy = 7007
    SearchResultView_LastEdited = 7008
    SearchResultView_LastEditedBy = 7009
    SearchResultView_JournalPicker = 7010
    SearchResultView_Parts = 7011
    SearchResultView_Status = 7012
    'APPROVE 103838 BEGIN
    SearchResultView_Description = 7013
    Document_CheckOutDate = 7014
    ' APPROVE 103838 END
    SearchResultView_FileType = 7015
    SearchResultView_StateIcons = 7016
    SearchResultView_ArchivingAction = 7017

    Document_DateTaken = 7018
    'SearchResultView

    'ExplorerView
    ExplorerView_Icon = 8001
    ExplorerView_Name = 8002
    ExplorerView_Number = 8003
    ExplorerView_Version = 8004
    ExplorerView_Created = 8005
    ExplorerView_CreatedBy = 8006
    ExplorerView_LastEdited = 8007
    ExplorerView_LastEditedBy = 8008
    ExplorerView_Published = 8009
    ExplorerView_PublishedBy = 8010
    ExplorerView_Attachment = 8011
    ExplorerView_Status = 8012
    ExplorerView_Type = 8013
    'APPROVE 103838 BEGIN
    ExplorerView_Description = 8014
    'APPROVE 103838 END
    ExplorerView_StateIcons = 8015
    ExplorerView_NodeType = 8016
    ExplorerView_JournalPicker = 8017
    ExplorerView_Parts = 8018
    ''' <summary>
    ''' SearchResultView_AutomaticDiscardingCode (8019) sits inside the ExplorerView run, and
    ''' Document_InvoiceStatus (8025) does too.
    ''' </summary>
    SearchResultView_AutomaticDiscardingCode = 8019
    ''' <summary>
    ''' Passing True makes any use of these three obsolete members a compile error. Their numbers
    ''' stay taken, so new members may not reuse 8020, 8021, 8023 or 8024.
    ''' </summary>
    <Obsolete("obsolete", True)>
    SearchResultView_AutomaticDiscardingDate = 8020
    <Obsolete("obsolete", True)>
    SearchResultView_LatestDocumentPublishDate = 8021
    ExplorerView_AutomaticDiscardingCode = 8022
    <Obsolete("obsolete", True)>
    ExplorerView_AutomaticDiscardingDate = 8023
    <Obsolete("obsolete", True)>
    ExplorerView_LatestDocumentPublishDate = 8024
    Document_InvoiceStatus = 8025
    'APPROVE 103838 BEGIN
    ExplorerView_Relevance = 8026
    'APPROVE 103838 END

    ExplorerView_ArchivingAction = 8027

    Document_DailyMail = 8028

    ExplorerView_FinishDate = 8029
    SearchResultView_FinishDate = 8030
    ExplorerView_JournalDate = 8031
    SearchResultView_JournalDate = 8032

    ExplorerView_CheckedOutTo = 8033
    'ExplorerView

    Document_Direction = 8056

    PublicAccess = 8057

    Document_AgendaItem = 8058
    Document_AgendaItemHistory = 8059
    Document_AgendaItemAttachments = 8060

    ExplorerView_AB_Account = 8061
    ExplorerView_AB_Address = 8062
    ExplorerView_AB_CVR = 8063
    ExplorerView_AB_CPR = 8064
    ExplorerView_AB_Email = 8065
    ExplorerView_AB_Phone = 8066
    ExplorerView_AB_URL = 8067
    ExplorerView_AB_Company = 8068
    ExplorerView_AB_FirstName = 8069
    ExplorerView_AB_LastName = 8070
    ExplorerView_AB_Position = 8071
    ExplorerView_AB_Status = 8072
    ExplorerView_AB_Person = 8073

    Document_LatestPublishedVesion_Comment = 8074

    ''' <summary>
    ''' Document_Direction (8056), ExplorerView_Document_Direction (8075),
    ''' Document_DocumentDirection (8279), MirrorField_DocumentDirection (8391),
    ''' DocumentDirectionString (8570) and DocumentDirectionField (8587) are six distinct values.
    ''' </summary>
    ExplorerView_Document_Direction = 8075

    Document_HasAttachment = 8076

    Folder_Name = 8077

    Signing_Profile = 8078

    ' Mail List Related Builtin Fields
    Mail_List_Sender = 8079
    Mail_List_Attention = 8080
    Mail_List_Copy_To = 8081
    Mail_List_Business_Unit = 8082
    Mail_List_Responsible = 8083
    Mail_List_Type = 8084

    ExplorerView_HasWebPage = 8085

    ' Further members that callers use, numbered after the last value in order of first use.
    ItemSelectorsOnLine = 8086
    ItemSelectorOnLine = 8087
    SenderSelectorOnLine = 8088
    RecipientSelectorOnLine = 8089
    ContactSelector = 8090
    ContactFromGroupSelector = 8091
    ContactSelectorOnLine = 8092
    ContactFromGroupSelectorOnLine = 8093
    IntegerOnLine = 8094
    DoubleOnLine = 8095
    MonetaryValueOnLine = 8096
    ItemSelector = 8097
    SimpleGrid = 8098
    ImageSelector = 8099
    MultiLineText = 8100
    AgendaCommittee_Relation = 8101
    AgendaMaster_Relation = 8102
    AgendaMeeting_Date = 8103
    AgendaMeeting_Location = 8104
    DescriptionOfService_Reference = 8105
    CVR_Custom_Other = 8106
    CPRNumber_Custom_Other = 8107
    DUNS_Custom_Other = 8108
    Country_Custom_Other = 8109
    City_Custom_Other = 8110
    ZipCode_Custom_Other = 8111
    Country_Custom_Job = 8112
    City_Custom_Job = 8113
    ZipCode_Custom_Job = 8114
    Province_Custom_Job = 8115
    EAN_Custom_Job = 8116
    CPRNumber_Custom_Person = 8117
    ''' <summary>
    ''' DocumentTitle (8118) and Document_Title (9) are separate values, as are DocumentStatus
    ''' (8131) and Document_Status (2018).
    ''' </summary>
    DocumentTitle = 8118
    DocumentNo = 8119
    DocumentCheckOut = 8120
    DocumentCreated = 8121
    DocumentCreatedBy = 8122
    DocumentStore = 8123
    DocumentFormat = 8124
    DocumentFileSize = 8125
    DocumentEdited = 8126
    DocumentEditedBy = 8127
    DocumentActiveVersionNo = 8128
    DocumentPublished = 8129
    DocumentPublishedBy = 8130
    DocumentStatus = 8131
    DocumentDescription = 8132
    FileNo = 8133
    FileCreated = 8134
    FileCreatedBy = 8135
    FileDescription = 8136
    FileSubFileCount = 8137
    FileEdited = 8138
    FileEditedBy = 8139
    FileFinishDate = 8140
    FileId = 8141
    FileStatus = 8142
    FileTitle = 8143
    ContactDisplayName = 8144
    ContactAccount = 8145
    Account = 8146
    Activities = 8147
    ActivityStreamContent = 8148
    ActivityStreamEntry = 8149
    ActivityStreamTitle = 8150
    InfoConrol = 8151
    InfoControlEmpty = 8152
    Parties = 8153
    CompanyCVR = 8154
    SubDependingContent = 8155
    PartiesPart = 8156
    CurrencyPart = 8157
    ModelHistory = 8158
    IdentityControl = 8159
    Signature = 8160
    ''' <summary>
    ''' None (8161) is not the default. An unassigned BuiltInField holds NotBuiltInField (0).
    ''' </summary>
    None = 8161
    CaseWorkerInternal = 8162
    Contact = 8163
    ContactCompanyPerson = 8164
    CaseWorker = 8165
    CaseResponsible = 8166
    ContactSelectorProjectSubscribers = 8167
    PartOfTheDay = 8168
    MeetingTime = 8169
    Municipality = 8170
    Folder = 8171
    AddressBook = 8172
    MirrorExistingfield = 8173
    CloseButton = 8174
    Report = 8175
    Activity = 8176
    NearestOu = 8177
    AccessToPublicMetaform = 8178
    Project = 8179
    Agenda = 8180
    Document = 8181
    SharingToExternalOrg = 8182
    MinutesOfMeeting = 8183
    Conference = 8184
    ConferenceUrl = 8185
    DocumentLocation = 8186
    ConferenceRecordingUrl = 8187
    ExternalConference = 8188
    ExternalConferenceAccess = 8189
    ConferenceComputer = 8190
    SmsId = 8191
    PlaceOfMeeting = 8192
    Kvh = 8193
    SignerCpr = 8194
    JournalizingSubject = 8195
    JournalizingNumber = 8196
    ExternalSigner = 8197
    VideoConferencingEndpoint = 8198
    DateTimeControl = 8199
    ConferenceView = 8200
    CaseAccess = 8201
    Form = 8202
    KleConspect = 8203
    DocumentAmount = 8204
    MailData = 8205
    ContentType_Contact = 8206
    Contact_categories = 8207
    Name = 8208
    Lastupdate = 8209
    ''' <summary>
    ''' NumericDate3 is 8211 and NumericDate2 is 8212, so the digit in these names does not give the
    ''' order of their values.
    ''' </summary>
    NumericDate1 = 8210
    NumericDate3 = 8211
    NumericDate2 = 8212
    NumericDate4 = 8213
    NumericDate5 = 8214
    PX_NumericDate1 = 8215
    PX_NumericDate2 = 8216
    PX_NumericDate3 = 8217
    PX_NumericDate4 = 8218
    PX_NumericDate5 = 8219
    PX_NumericDate6 = 8220
    PX_NumericDate7 = 8221
    NameSetId = 8222
    AccessRuleSetId = 8223
    Entrydate = 8224
    DocumentLink = 8225
    ''' <summary>
    ''' Filenumber (8226), File_Number (1) and FileNo (8133) are three values. Because names compare
    ''' without regard to case, a new member named FileNumber would clash with Filenumber.
    ''' </summary>
    Filenumber = 8226
    Version = 8227
    Fingerprint = 8228
    Attachments = 8229
    Category = 8230
    FileSize = 8231
    Type = 8232
    State = 8233
    WFStatus = 8234
    AllParts = 8235
    ProjectCreatedDate = 8236
    FinishDate = 8237
    ProjectLastEditedDate = 8238
    DocumentCreatedDate = 8239
    DocumentCheckOutDate = 8240
    DocumentDateTaken = 8241
    DocumentLastEditedDate = 8242
    DocumentPublishedDate = 8243
    DocumentPropertiesModificationDate = 8244
    ContactCreatedDate = 8245
    ContactLastEditedDate = 8246
    TaskCreatedDate = 8247
    TaskStartingDate = 8248
    TaskDueDate = 8249
    TaskFinishDate = 8250
    FormCreatedDate = 8251
    FormLastEditedDate = 8252
    Responsible = 8253
    Description = 8254
    AutomaticDiscarding = 8255
    Codeofarchiving = 8256
    Vkoriginal = 8257
    Title = 8258
    SubjectInstitution = 8259
    BuildingLocalization = 8260
    Address = 8261
    Picture = 8262
    Lead = 8263
    Expirationdate = 8264
    Priority = 8265
    DocumentExpirationdate = 8266
    TotalNetWorthMax = 8267
    TotalNetWorthMin = 8268
    GartaniaCurrency = 8269
    GDPR_Status = 8270
    Documentation = 8271
    Responsible_Employee = 8272
    File_Contract_Key = 8273
    Personal_Representative = 8274
    Document_Name = 8275
    Document_DocumentCount = 8276
    Document_ProjectNumber = 8277
    Document_ProjectName = 8278
    Document_DocumentDirection = 8279
    Propose_DocumentTemplateName = 8280
    Propose_TemplateNumber = 8281
    Propose_TemplateVersion = 8282
    Attachment_Created = 8283
    Attachment_Checkout = 8284
    Attachment_PictureDateTaken = 8285
    Attachment_CreatedBy = 8286
    Attachment_LastEdited = 8287
    Attachment_LastEditedBy = 8288
    Searching_File_Number = 8289
    Searching_File_Name = 8290
    Searching_Journal_Journal_Type = 8291
    Searching_Journal_Journal_Number = 8292
    Searching_Software_License_Part_Type = 8293
    Searching_Software_License_Part_Number = 8294
    Searching_Attachment_FileSize = 8295
    Searching_Attachment_Created = 8296
    Searching_Attachment_CreatedBy = 8297
    Searching_Task_Details_Subject = 8298
    Searching_Task_Details_TaskType = 8299
    Searching_Task_Details_TaskTypeText = 8300
    Searching_Task_Details_DueDate = 8301
    Searching_Task_Details_StartDate = 8302
    Searching_Task_Details_Status = 8303
    Searching_Task_Details_Priority = 8304
    Searching_Task_Details_Fulfilled = 8305
    Searching_Task_Details_AssignedTo = 8306
    Searching_Task_Details_FinishDate = 8307
    Searching_Task_Details_TotalWork = 8308
    Searching_Task_Details_ActualWork = 8309
    Searching_Task_Details_Companies = 8310
    Searching_Task_Details_Kilometers = 8311
    Searching_Task_Details_PaymentInformation = 8312
    Searching_Task_Details_ListOfReminders = 8313
    Searching_Task_Details_SendReminderToAssignedTo = 8314
    Searching_Task_Details_SendReminderToSelf = 8315
    Searching_Task_Details_DocumentType = 8316
    DNWE_FILLDOCUMENTTITLE = 8317
    DNWE_DISABLEMERGE = 8318
    OpenDocumentForPublishing = 8319
    OpenDocumentForPublishingBy = 8320
    General_StatusChanged = 8321
    General_StatusChangedBy = 8322
    Addressbook_Addresses = 8323
    Addressbook_Company = 8324
    Addressbook_EMail = 8325
    Addressbook_FullName = 8326
    Addressbook_Persons = 8327
    Addressbook_Phone = 8328
    Addressbook_URL = 8329
    Addressbook_FirstName = 8330
    Addressbook_LastName = 8331
    Addressbook_AddressBookType = 8332
    Company_Name = 8333
    Company_Created = 8334
    Company_CreatedBy = 8335
    Company_LastEdited = 8336
    Company_LastEditedBy = 8337
    Company_Account = 8338
    Company_CVRNumber = 8339
    Company_ExpirationDate = 8340
    Delimiter = 8341
    Information = 8342
    LinkButton = 8343
    MirrorField = 8344
    Outlook_Report = 8345
    Registration_Created = 8346
    Registration_CreatedBy = 8347
    Registration_LastEdited = 8348
    Registration_LastEditedBy = 8349
    MailList = 8350
    DailyMail = 8351
    General_CaseDescription = 8352
    General_DocumentDescription = 8353
    ExternalPublish = 8354
    ExternalPublishSitePath = 8355
    LoginName = 8356
    UserSync_Address = 8357
    UserSync_Company = 8358
    UserSync_Department = 8359
    UserSync_Description = 8360
    UserSync_Office = 8361
    UserSync_Domain = 8362
    UserSync_Email = 8363
    UserSync_FirstName = 8364
    UserSync_Groups = 8365
    UserSync_HomeDirectory = 8366
    UserSync_Initials = 8367
    UserSync_LastName = 8368
    UserSync_Manager = 8369
    UserSync_Phone = 8370
    UserSync_Profile = 8371
    UserSync_UserName = 8372
    UserSync_WebPage = 8373
    General_CaseKey = 8374
    UserSync_Position = 8375
    MirrorField_Information = 8376
    MirrorField_Attachment_Icons = 8377
    MirrorField_Name = 8378
    MirrorField_Number2 = 8379
    MirrorField_Title = 8380
    MirrorField_Created = 8381
    MirrorField_CreatedBy = 8382
    MirrorField_LastEdited = 8383
    MirrorField_LastEditedBy = 8384
    General_Items = 8385
    MirrorField_Journal_Type = 8386
    MirrorField_ParentType = 8387
    MirrorField_Part_Type = 8388
    MirrorField_Status = 8389
    MirrorField_Description = 8390
    MirrorField_DocumentDirection = 8391
    MirrorField_StateIcons = 8392
    ConfidentialContactPhone = 8393
    AbsoluteParentPath = 8394
    General_Attachment = 8395
    General_Created = 8396
    General_CreatedBy = 8397
    General_Description = 8398
    General_Icons = 8399
    General_LastEdited = 8400
    General_LastEditedBy = 8401
    General_Name = 8402
    General_Number = 8403
    General_OpenForPublishing = 8404
    General_OpenForPublishingBy = 8405
    General_Status = 8406
    General_Type = 8407
    General_Version = 8408
    General_StateIcons = 8409
    General_HasWebPage = 8410
    General_EnableProjectArchiving = 8411
    General_EnableFileArchiving = 8412
    Document_EnableDocumentArchiving = 8413
    General_PDCode = 8414
    Document_PDCode = 8415
    General_PDCode_FileType = 8416
    infoMail_responsible = 8417
    infoMail_maillisttype = 8418
    infoMail_maillistsender = 8419
    infoMail_attention = 8420
    infoMail_copyTo = 8421
    infoMail_group = 8422
    General_PDDate = 8423
    General_DocumentDeliveryType = 8424
    General_CPR = 8425
    General_DefaultPage = 8426
    General_JournalItem_JournalDate = 8427
    MirrorField_JournalDate = 8428
    Searching_Journal_JournalDate = 8429
    General_Task_FinishDate = 8430
    MirrorField_FinishDate = 8431
    Searching_Task_Details_OverdueDate = 8432
    Custom_Field_None = 8433
    Custom_Field_Subjects = 8434
    MirrorField_ActivityList = 8435
    General_MultpleNearestOU = 8436
    SKI_AccountPicker = 8437
    General_PrimaryDepartment = 8438
    MirrorField_Localization = 8439
    General_ContainerEmailDirection = 8440
    General_PublicAccess = 8441
    General_AgendaItem = 8442
    General_AgendaItemAttachments = 8443
    General_AgendaItemHistory = 8444
    General_Account = 8445
    General_Address = 8446
    General_CPRNumber = 8447
    General_CVRNumber = 8448
    General_EmailAddress = 8449
    General_Phone = 8450
    General_URL = 8451
    General_Company = 8452
    General_Person = 8453
    General_LastName = 8454
    General_FirstName = 8455
    General_Position = 8456
    General_Comment = 8457
    General_SupportedCurrency = 8458
    General_AdditionalComment = 8459
    General_SigningProfileName = 8460
    NoAction = 8461
    OrganizationalUnit = 8462
    Distribution = 8463
    Account_XID = 8464
    Address_AddressXID = 8465
    Contact_CompanyName_XID = 8466
    Company_PrimaryPerson_XID = 8467
    Contact_CPR_XID = 8468
    Company_CVR_XID = 8469
    EmailAddress_EmailAddressXID = 8470
    Contact_FirstName_XID = 8471
    Contact_LastName_XID = 8472
    PhoneNumber_PhoneNumberXID = 8473
    Person_Position_XID = 8474
    Object_Disabled_XID = 8475
    Contact_Url_XID = 8476
    SortingNodeType = 8477
    Creator = 8478
    SortingCreatedBy = 8479
    LastEditor = 8480
    SortingLastEditedBy = 8481
    CurrentStatus = 8482
    SortingStatus = 8483
    DocumentType = 8484
    SortingDocumentType = 8485
    sortingFileType = 8486
    Template = 8487
    CurrentTemplate = 8488
    CheckOutUserId = 8489
    OwnerUserId = 8490
    OwnerEditorId = 8491
    OwnerStatusId = 8492
    PublishedBy = 8493
    PublisherContentItems = 8494
    FileCreator = 8495
    FileLastEditor = 8496
    OwnerFileStatusId = 8497
    ArchivingCodeId = 8498
    SortingArchivingCode = 8499
    FileFolderLastModified = 8500
    ''' <summary>
    ''' Undefined (8501) is a separate value from NotBuiltInField (0) and None (8161).
    ''' </summary>
    Undefined = 8501
    Created = 8502
    CreatedBy = 8503
    LastEdited = 8504
    LastEditedBy = 8505
    FormName = 8506
    FormRevisionMaxDateVigor = 8507
    NodeClass = 8508
    NodeTypeId = 8509
    Number = 8510
    CaseNumber = 8511
    CreatedDateTime = 8512
    CheckOutDate = 8513
    DateTaken = 8514
    CreatedByName = 8515
    LastEditedDateTime = 8516
    LastEditedByName = 8517
    Journal = 8518
    Classification = 8519
    CorrespondentPart = 8520
    RecipientPart = 8521
    Status = 8522
    StatusCode = 8523
    Summary = 8524
    TypeName = 8525
    DocumentVersion = 8526
    CaseTypeName = 8527
    HasAttachment = 8528
    Numeration = 8529
    DocumentTypeName = 8530
    PartTemplateId = 8531
    TemplateVersion = 8532
    Size = 8533
    CommentAndSubject = 8534
    WorkingByUserName = 8535
    WorkingByCreatedDateTime = 8536
    WorkingByCreatedName = 8537
    NearestOrgunitName = 8538
    WorkingByLastEditedDateTime = 8539
    ParentFileNumber = 8540
    DocumentProjectNumber = 8541
    ParentFileTitle = 8542
    DocumentProjectTitle = 8543
    RecordCategoryFunctionText = 8544
    StatusText = 8545
    RecipientText = 8546
    PublishedDate = 8547
    PublishedDateTime = 8548
    PublishedByName = 8549
    CaseTitle = 8550
    ContactNumber = 8551
    CaseCreated = 8552
    CasesCreatedBy = 8553
    CaseModified = 8554
    CaseEditedBy = 8555
    NumberOfDocuments = 8556
    CaseStatus = 8557
    CaseDescription = 8558
    RecordCategoryFunctionTitleText = 8559
    Recipient = 8560
    AutomaticDiscardingCodeId = 8561
    AutomaticDiscardingCodeName = 8562
    ClassificationDate = 8563
    FinishDateTime = 8564
    JournalDateTime = 8565
    ArchivingAction = 8566
    IsPrivate = 8567
    IdentityValue = 8568
    LatestActiveVersionDescription = 8569
    DocumentDirectionString = 8570
    MailListSender = 8571
    MailListAttention = 8572
    MailListCopyTo = 8573
    MailListDepartmentDisplayName = 8574
    MailListResponsibleUserName = 8575
    MailListName = 8576
    HasWebPage = 8577
    ExternalLookup = 8578
    CheckBoxList = 8579
    Keywords = 8580
    RadioButtonList = 8581
    Combobox = 8582
    Remarks = 8583
    SignatureBox = 8584
    Link = 8585
    MailListField = 8586
    DocumentDirectionField = 8587
    IdentityField = 8588
    ''' <summary>
    ''' DescriptionField (8589) is the highest value, so an appended member would take 8590.
    ''' </summary>
    DescriptionField = 8589
  End Enum

  Public Enum ColumnViewDedicatedField
    ''' <summary>
    ''' No member is 0, so an unassigned ColumnViewDedicatedField holds a value with no name.
    ''' </summary>
    outlookSenderName = 1
    ' Further members that callers use, numbered after the last value in order of first use.
    SenderAddress = 2
    ''' <summary>
    ''' SenderName (3) and outlookSenderName (1) are separate values.
    ''' </summary>
    SenderName = 3
    ShortenFrom = 4
  End Enum


  Public Enum ContentType
    ''' <summary>
    ''' Custom is 0, so an unassigned ContentType reads as Custom.
    ''' </summary>
    Custom = 0
    File = 1
    Documents = 2
    FileNotes = 3
    MetaTags = 4
    ''' <summary>
    ''' Document (5) and Documents (2) are separate values, as are File (1) and FileNotes (3).
    ''' </summary>
    Document = 5
    DocumentNotes = 6
    CompanyNotes = 7
    FormDataNotes = 8
    NotificationNotes = 9
    PersonNotes = 10
    Tasks = 11
    Invoice = 12
    DocumentPreview = 13
    UserAccount = 14
    CaseRule = 15
    CaseZone = 16
    CasePrice = 17
    DocumentFlowActions = 18
    ContactAccount = 19
    ''' <summary>
    ''' Value 20 is not assigned here.
    ''' </summary>
    TemplateSigningTab = 21
    ' Further members that callers use, numbered after the last value in order of first use.
    Note = 22
    NoteChild = 23
    NoteGroup = 24
    SystemProperty = 25
    ExternalNote = 26
    ExternalNoteGroup = 27
  End Enum

  Public Enum FormKind
    ''' <summary>
    ''' General is 0 and is the default FormKind.
    ''' </summary>
    General = 0
    Mobile = 1
    Tablet = 2
    Dnwe = 3
    ' Further members that callers use, numbered after the last value in order of first use.
    Normal = 4
    DataStorageForm = 5
    EmbeddedVirtualContactForm = 6
    System = 7
    CaseForm = 8
    ActivitiesForm = 9
    All = 10
    Standard = 11
    NoAction = 12
    Model = 13
    ''' <summary>
    ''' These aliases repeat Mobile (1), Tablet (2) and Dnwe (3). FormType uses the same three names
    ''' for 49, 50 and 51, so a number converted between the two enums does not keep the member.
    ''' </summary>
    MetaFormsMobileDesigner = Mobile
    MetaFormsTabletDesigner = Tablet
    MetaFormsDnweDesigner = Dnwe
  End Enum


End Namespace

' Enums that describe classes are placed in the same file as their associated class.
' e.g., a type of DnoObject has following classes: 
' DnoObjectType.File - class DnoFile and enum AccessLevel
Namespace Fundamentals.Model.Configuration
  ''' <summary>
  ''' NotDefined is 0, so it is the value of an unassigned ConfigurationEnum.
  ''' </summary>
  Public Enum ConfigurationEnum
    ''' <summary>
    ''' NotDefined and Undefinited both hold 0. Unknown (74) and NONE (75) are separate values that
    ''' do not match an unassigned ConfigurationEnum.
    ''' </summary>
    NotDefined = 0
    Client = 1
    WebServer = 2
    DocumentStore = 3
    AdSync = 4
    dtSearch = 5
    ImageTextExtraction = 6
    Notification = 7
    ReplyService = 8
    TextExtraction = 9
    WFEmailService = 10
    WFEventManager = 11
    WFHost = 12
    WFStudio = 13
    ThumbnailPreview = 14
    DocumentImporter = 15
    PermisisonChangeTracker = 16
    TIFFCreation = 17
    Mobile = 18
    PropertyMonitor = 19
    AutomaticDiscarding = 20
    VideoConvertor = 21
    CVRImporter = 22
    MailRoomImportService = 23
    DNWENotification = 24
    MobileAlertsService = 25
    SigningService = 26
    WebHookService = 27
    EmailDispatcherService = 28
    CVRService = 29
    VacationService = 30
    ngDPService = 31
    EntraIdSynchronizationService = 32
    ' Further members that callers use, numbered after the last value in order of first use.
    Server = WebServer
    ADSyncronizationService = AdSync
    DtSearchIndexingService = dtSearch
    ImageTextExtractionService = ImageTextExtraction
    NotificationService = Notification
    TextExtractionService = TextExtraction
    WorkflowEmailService = WFEmailService
    WorkFlowEventManager = WFEventManager
    ThumbnailPreviewCreationService = ThumbnailPreview
    DocumentImportService = DocumentImporter
    PermissionChangeTrackingService = PermisisonChangeTracker
    PropertyMonitorService = PropertyMonitor
    AutomaticDiscardingService = AutomaticDiscarding
    VideoConvertorService = VideoConvertor
    CVRImportingService = CVRImporter
    RageServer = 48
    ''' <summary>
    ''' The aliases from here to MobileService leave 49 to 63 without a member before [Property]
    ''' takes 64.
    ''' </summary>
    DNWENotificationService = DNWENotification
    GartaniaCVRService = CVRService
    GartaNiaVacationService = VacationService
    EntraIdSyncService = EntraIdSynchronizationService
    CVRImport = CVRImporter
    CVRServices = CVRService
    PermissionChangeTracker = PermisisonChangeTracker
    CustomPropertyMonitor = PropertyMonitor
    EmailDispatcher = EmailDispatcherService
    MailRoomImport = MailRoomImportService
    MobileAlerts = MobileAlertsService
    Signing = SigningService
    WebHook = WebHookService
    EntraIdSync = EntraIdSynchronizationService
    MobileService = Mobile
    ''' <summary>
    ''' The brackets escape the Property keyword; the member's name is Property.
    ''' </summary>
    [Property] = 64
    ThumbnailPreviewCreation = ThumbnailPreview
    DocumentImport = DocumentImporter
    EntraIdSyncronization = EntraIdSynchronizationService
    ''' <summary>
    ''' ThumbnailPreviewCreation, DocumentImport and EntraIdSyncronization repeat earlier values, so
    ''' 65 to 67 have no member.
    ''' </summary>
    WFCollectEmailService = 68
    WebHookOptions = 69
    dtSearchIndexing = dtSearch
    ''' <summary>
    ''' dtSearchIndexing repeats dtSearch (5), so 70 has no member.
    ''' </summary>
    IntegrationService = 71
    TIPC_SyncThread = 72
    TIPC_WorkstationNT = 73
    Unknown = 74
    NONE = 75
    WebServerConfiguration = WebServer
    ClientConfiguration = Client
    ''' <summary>
    ''' WebServerConfiguration and ClientConfiguration repeat 2 and 1, leaving 76 and 77 unassigned.
    ''' Notused (78) is the highest value.
    ''' </summary>
    Notused = 78
    Undefinited = NotDefined
    GartaNiaClient = Client
    ''' <summary>
    ''' Client, ClientConfiguration, GartaNiaClient and DesktopClient all hold 1, so converting 1 to
    ''' a name may give any of the four.
    ''' </summary>
    DesktopClient = Client
    VideoConvertSource = VideoConvertor
  End Enum
End Namespace

Namespace Fundamentals.Model.MicrosoftOfficeProperty
  Public Enum GartaNiaFieldType
    BuiltIn = 0
    Custom = 1
    ' Further members that callers use, numbered after the last value in order of first use.
    GartaNiaBuiltInField = BuiltIn
    CustomField = Custom
    Field = 4
  End Enum
End Namespace


Namespace Fundamentals.Model.ExternalPublish
  ''' <summary>
  ''' None is 0, so an unassigned ExternalPublishSiteType matches none of these sites.
  ''' </summary>
  Public Enum ExternalPublishSiteType
    TelleRaPortalServer = 1
    SharePoint = 2
    Ftp = 3
    SharePointOnline = 4
    ' Further members that callers use, numbered after the last value in order of first use.
    FilenetNordanixAcanto = 5
    ''' <summary>
    ''' None is declared after the sites but its explicit 0 makes it the lowest value, and the
    ''' explicit 6 on GartaNia keeps the declaration order from changing any number.
    ''' </summary>
    None = 0
    GartaNia = 6
  End Enum
End Namespace


Namespace Fundamentals.Enums.Workflow
  ''' <summary>
  ''' The underlying type is Short. None (99) sits outside the 0-4 run, and an unassigned variable
  ''' holds NotStarted (0), not None.
  ''' </summary>
  Public Enum WorkflowInstanceState As Short
    ''' <summary>
    ''' Because the underlying type is Short, converting an Integer above 32767 to this enum with
    ''' CType raises an overflow.
    ''' </summary>
    NotStarted = 0
    MarkedToBeAborted = 1
    Completed = 2
    Running = 3
    Terminated = 4

    'UP-18518 BEGIN
    _Default = 99 ' another name of None
    None = 99
    'UP-18518 END

    ' Further members that callers use, numbered after the last value in order of first use.
    Terminating = 100
    Executing = Running
    Suspended = 102
    Aborted = 103
    Initial = 104
    NotRunning = 105
    All = 106
  End Enum


End Namespace


Namespace Fundamentals.Enums

  ''' <summary>
  ''' No values are given, so members are numbered 0-5 in declaration order. Inserting or reordering
  ''' a member renumbers every later one.
  ''' </summary>
  Public Enum WorkflowActionValues
    [Started]
    [Completed]
    [Terminated]
    [Idled]
    [Aborted]
    [EventSent]
    ' Further members that callers use, numbered after the last value in order of first use.
    cs = 6
  End Enum

End Namespace


Namespace Fundamentals.Enums.Workflow
  Public Enum DueDateValue
    ''' <summary>
    ''' Each value is the negative of the number in its name; for example, PlusSeven is -7.
    ''' </summary>
    [PlusOne] = -1
    ''' <summary>
    ''' All values are negative, and GetValues orders them by their unsigned bit patterns:
    ''' PlusThirty (-30), PlusTen (-10), PlusSeven (-7), PlusOne (-1). No member is 0, so an
    ''' unassigned DueDateValue has no name.
    ''' </summary>
    [PlusSeven] = -7
    [PlusTen] = -10
    [PlusThirty] = -30
    ' Further members that callers use, numbered after the last value in order of first use.
    NextWeek = [PlusSeven]
    NextWorkdayBlock = [PlusTen]
    NextMonth = [PlusThirty]
    NextWorkday = [PlusOne]
  End Enum

  ''' <summary>
  ''' Numbering starts at 1, so an unassigned NotificationDateType holds 0, which has no name.
  ''' </summary>
  Public Enum NotificationDateType
    [WhenTaskCreated] = 1
    [XDaysAfterTaskCreated] = 2
    [XDaysBeforeDateMetaField] = 3
    [XDaysAfterDateMetaField] = 4
    [XDaysBeforeDueDate] = 5
    ' Further members that callers use, numbered after the last value in order of first use.
    RightAfterTaskCreated = [WhenTaskCreated]
    XdaysAfterDate = [XDaysAfterDateMetaField]
    XdaysBeforeDate = [XDaysBeforeDateMetaField]
    XDaysAfterTask = [XDaysAfterTaskCreated]
    DateActivated = 10
    AfterDatePickerMetaField = 11
    AfterDateActivatedWithoutDatePickerMetafield = 12
    BeforeDatePickerMetaField = 13
    RelativeToDateWithoutDatePickerMetaField = 14
    DueDate = 15
    DateFieldMinusAmountOfDays = 16
    DateFieldPlusAmountOfDays = 17
    PlannedActivationDateMinusAmountOfDays = 18
    PlannedExpiryDateMinusAmountOfDays = 19
  End Enum
  ''' <summary>
  ''' Values are implicit (Success = 0 through NotImplemented = 3), so reordering changes them.
  ''' </summary>
  <Serializable()> _
  Public Enum OperationResultStatus
    'literal (check the existing WorkflowActionValues.cs)
    [Success]
    ''' <summary>
    ''' Success is the implicit 0, so a variable of this type that was never assigned compares equal
    ''' to Success.
    ''' </summary>
    [Failed]
    [Terminated]
    [NotImplemented]
  End Enum

  ''' <summary>
  ''' Inside this namespace, an unqualified ValueType refers to this enum rather than
  ''' System.ValueType.
  ''' </summary>
  Public Enum ValueType
    ''' <summary>
    ''' NOTDEFINED is -1 and no member is 0, so an unassigned ValueType holds 0, which has no name,
    ''' rather than NOTDEFINED.
    ''' </summary>
    [NOTDEFINED] = -1
    'Читва се `Users` от БД
    [HardcodedUser] = 1
    ''' <summary>
    ''' From 1 to 10 each even value is the Manager variant of the odd value before it, for example
    ''' HardcodedUser 1 and HardcodedUsersManager 2, or WorkflowSystemProperty 9 and
    ''' WorkflowSystemPropertyManager 10.
    ''' </summary>
    [HardcodedUsersManager] = 2
    'Читва се userPicker0 от MF
    [AnotherUPUser] = 3
    [AnotherUPUsersManager] = 4
    'Chete se workflow property, koeito e string ( s negovia ID / po-kasno shte se capne i workflow code)
    [WFProperty] = 5
    [WFPropertyManager] = 6
    '`Third party Service`
    'Workflow Variable qvno mu privajam pak v property, нищо чета от AdapterContext,VariableManager
    [WorkflowStarter] = 7
    [WorkflowStarterManager] = 8
    [WorkflowSystemProperty] = 9
    [WorkflowSystemPropertyManager] = 10
    ' Further members that callers use, numbered after the last value in order of first use.
    CurrentUserEmail = 11
    CurrentUserName = 12
    CurrentUserId = 13
    CurrentUserFullName = 14
    CurrentUserIdFromString = 15
    ''' <summary>
    ''' UserManager (16), UserFieldManager (19) and CurrentUserManager (21) stand alone and do not
    ''' follow the odd and even pairing of 1 to 10.
    ''' </summary>
    UserManager = 16
    User = 17
    UserField = 18
    UserFieldManager = 19
    CurrentUser = 20
    CurrentUserManager = 21
    IntWFP = 22
    Int = 23
    IntArrayWFP = 24
    IntArray = 25
    StringWFP = 26
    StringArrayWFP = 27
    ''' <summary>
    ''' These aliases add names, not values: MetaFormUserPickerManager is 4, [Property] 5 (the
    ''' brackets escape the Property keyword), PropertyManager 6, HardcodeUserFromDB 1,
    ''' MetaFormUserPickerValue 3 and HardCodeUserManager 2.
    ''' </summary>
    MetaFormUserPickerManager = AnotherUPUsersManager
    [Property] = WFProperty
    PropertyManager = WFPropertyManager
    HardcodeUserFromDB = HardcodedUser
    MetaFormUserPickerValue = AnotherUPUser
    HardCodeUserManager = HardcodedUsersManager
  End Enum

  ''' <summary>
  ''' None is implicitly 0 and Full is 1.
  ''' </summary>
  Public Enum TrackingLevel
    [None]
    [Full]
  End Enum

  Public Enum GartaniaEmailAttachmentType As Integer
    ''' <summary>
    ''' None is 0, so an unassigned attachment type reads as None.
    ''' </summary>
    None = 0
    Document = 1
    Shortcut = 2
    DocumentConvertedToPdf = 3
    ShortcutToInstanceObject = 4
    ''' <summary>
    ''' BothShortcuts is its own value, not a combination of the two shortcut values: Shortcut Or
    ''' ShortcutToInstanceObject is 6, not 5.
    ''' </summary>
    BothShortcuts = 5
    ' Further members that callers use, numbered after the last value in order of first use.
    PdfDocument = DocumentConvertedToPdf
    SourcePdf = 7
    LetterPdf = 8
  End Enum

  ''' <summary>
  ''' From 1 to 6, each even value is the Manager variant of the odd value before it. From 7
  ''' onwards, members stand alone.
  ''' </summary>
  Public Enum PublisherType
    ''' <summary>
    ''' None is 0, so an unassigned PublisherType reads as None.
    ''' </summary>
    None = 0
    HardcodedUserFromDB = 1
    HardcodedUserFromDBManager = 2
    ''' <summary>
    ''' Several names here also occur in ValueType with other numbers. WorkflowStarter is 3 here and
    ''' 7 in ValueType, so a number cast between the two enums does not keep the member.
    ''' </summary>
    WorkflowStarter = 3
    WorkflowStarterManager = 4
    MetaformUserpickerValue = 5
    MetaformUserpickerValueManager = 6
    HardcodedUserGroupFromDB = 7
    HardcodedEmail = 8
    ContactPickerValue = 9
    ObjectCreator = 10
    ObjectLastEditor = 11
    UsersOfSpecifiedGroup = 12
    MetaFormUserGroupPickerValue = 13
    NotificationSmtpMailFromSetting = 14
    ' Further members that callers use, numbered after the last value in order of first use.
    LocalGartaNiaUser = 15
    WorkFlowStarterLibraryGroups = 16
    LocalGartaNiaLibraryGroups = 17
    SenderUser = 18
    Unknown = 19
    Task = 20
    User = 21
    Username = 22
    GroupFromSource = 23
    Group = 24
    UserAttribute = 25
    ''' <summary>
    ''' HardcodedUserManager (26) and MataformUserPickerValueManager (27) are separate values from
    ''' HardcodedUserFromDBManager (2) and MetaformUserpickerValueManager (6).
    ''' </summary>
    HardcodedUserManager = 26
    MataformUserPickerValueManager = 27
    UsersUnderUserGroup = 28
    ContactFromContactPicker = 29
    UserGroupMembers = 30
    UserGroupMetafieldValue = 31
    DefaultApprover = 32
    ''' <summary>
    ''' CurrentUser (33), LoggedUserSession (34), CurrentUserSession (38) and LoggedInUser (47) are
    ''' four distinct values.
    ''' </summary>
    CurrentUser = 33
    LoggedUserSession = 34
    MyIm = 35
    All = 36
    MyManager = 37
    CurrentUserSession = 38
    UserManager = 39
    IsUserManager = 40
    Document = 41
    DocumentProperty = 42
    UsersOfUserGroup = 43
    UserGroup = 44
    EmailAddress = 45
    ChainRecipient = 46
    LoggedInUser = 47
    ChainEndUser = 48
    Manager = 49
    FirstManager = 50
    Workflow = 51
    DataBaseUser = 52
    RolePlaceHolder = 53
    DirectoryUser = 54
    DirectoryGroup = 55
    WorkflowList = 56
    WorkflowModel = 57
    WorkflowModelList = 58
    ModelWorkflowRole = 59
    SpecificPerson = 60
    PreviousWorkflowRecieverFromIgnoreInitiators = 61
    PreviousWorkflowReciever = 62
    Initiator = 63
    PreviousWorkflowInitiator = 64
    SupervisorOfPreviousWorkflowInitiator = 65
    Previous = 66
    Empty = 67
    ModelWorkflowRoleGroup = 68
    SpecificGroup = 69
    ModelWorkflowField = 70
    ModelWorkflowEmailAddress = 71
    InitiatorSupervisor = 72
    currentDocumentOwner = 73
    ''' <summary>
    ''' Role (74) is the highest value, so an appended member would take 75.
    ''' </summary>
    Role = 74
  End Enum
End Namespace


Namespace Fundamentals.Enums.Localization
  ''' <summary>
  ''' Numbering starts at 1, so an unassigned TextType holds 0, which has no name.
  ''' </summary>
  Public Enum TextType
    Common = 1
    ''' <summary>
    ''' Contract (2) is the highest value, so a new member without an explicit number would take 3.
    ''' </summary>
    Contract = 2
  End Enum
End Namespace
