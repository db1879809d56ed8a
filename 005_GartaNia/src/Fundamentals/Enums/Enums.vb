Namespace Fundamentals.Enums

  ''' <summary>
  ''' A new member needs a value not used here. Values 23, 77, 78 and 107 are unassigned. The
  ''' default of an unassigned variable is OURoot (0), not None.
  ''' </summary>
  Public Enum VirtualNodeType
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
    NotificationFolderRoot = 99
    GarretraSubTariffRoot = 100
    GarretraTariffCategoryServiceBookingClassRoot = 101
    DocumentFlowFolderRoot = 102
    ContactLocalGroupRoot = 103
    ContactADGroupRoot = 104
    AllUsersRoot = 105
    DNWEFilesRoot = 106
    AllUsersGroup = 108
    DnoObjectWithoutParentRoot = 109
    OneDriveCloudRoot = 110
    OneDriveSharedDocumentsRoot = 111
    ContactEntraIdGroupRoot = 112
    AgendaPublishedRoot = 113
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
    DocX = 1
    Ppt = 2
    PptX = 3
    Xls = 4
    XlsX = 5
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
    Failed = 1
    TimeOut = 2
    NoSourceFile = 3
  End Enum

End Namespace


Namespace Fundamentals.Enums.Designer
  Public Enum ControlOpenMode
    Unknown = 0
    Design = 1
    Normal = 2
  End Enum

  ''' <summary>
  ''' The default of an unassigned BaseFieldType is Integer (0), not Unknown (-1).
  ''' </summary>
  Public Enum BaseFieldType
    Unknown = -1
    ''' <summary>
    ''' The brackets escape Visual Basic keywords; the member names are Integer, Double, Date and
    ''' Boolean.
    ''' </summary>
    [Integer] = 0
    [Double] = 1
    CheckBox = 2
    RadioButton = 3
    [Date] = 4
    ComboBox = 5
    UserPicker = 6
    OU = 7
    Text = 8
    MultiLineText = 9
    ComplexCustomField = 10
    NoMatter = 11
    BuiltIn = 12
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
    [Boolean] = 28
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
    BuiltInField = BuiltIn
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
    Bool = [Boolean]
    DropDown = 62
    Numeric = 63
    Currency = 64
    CreatableDate = 65
    TextBox = Text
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
    DATETIME = [Date]
    DECIMALNUMBER = [Double]
    LIST = 81
    Part = 82
    StateArchiveLookup = 83
    Tags = 84
    MultilineTextBox = 85
    BuildInField = 86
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
    [Decimal] = [Double]
    [String] = Text
    [Select] = 100
    PdfStrip = 101
    HtmlStrip = 102
    LinkButton = 103
    RadioButtonList = 104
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
    RadioButtons = 161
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
    DateAndTime = 206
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
    WholeNumber = [Integer]
    DocumentBarcode = 235
    IconSet = 236
    LongText = MultiLineText
    Universal = 237
    AutoAssign = 238
    ResourceBox = 239
    OCR = 240
    MicroData = 241
    PictureChooser = 242
    TextArea = 243
    Float = 244
    InternalUserPicker = 245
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
    NO_FIELD_TYPE = 256
  End Enum

  Public Enum PropertyType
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

    RelatedComboBox = 32
    RelatedComboBoxItemsList = 33

    <Obsolete("Not in use. Use object property instead", True)>
    HandleContactsWithoutPrimaryEmailType = 34

  End Enum

  Namespace SuperGrid
    Public Enum Mode
      ''' <summary>
      ''' Both is 0, so it is what an unassigned Mode holds.
      ''' </summary>
      Both = 0
      Grid = 1 'Grid
      Sheet = 2 'Worksheet
    End Enum
  End Namespace

  Namespace DateTimePicker
    Public Enum ButtonPosition
      UnderLine = 0
      AboveLine = 1
      InLine = 2
      None = 3
    End Enum
  End Namespace

  Namespace ExternalLookup
    Public Enum ExternalLookupRelationType
      None = 0
      Companies = 1
      Persons = 2
      Users = 3
    End Enum
  End Namespace

  Namespace Picker
    Public Enum SearchMethod
      Search = 0
      List = 1
    End Enum
  End Namespace

  Public Enum FieldTextType
    NameBeforeAlias = 0
    AliasBeforeName = 1
    NoAliasInText = 2
  End Enum

  Public Enum FormUsage
    General = 0
    Agenda = 1
  End Enum

  Public Enum FormType
    ''' <summary>
    ''' The default of an unassigned FormType is File (0), not Unknown (-1).
    ''' </summary>
    Unknown = -1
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
  End Enum

  ''' <summary>
  ''' The value ranges only roughly follow the prefixes. For example, Contact_Position = 6018 lies
  ''' among the User values, and Document_CheckOutDate = 7014 lies among the SearchResultView
  ''' values. Code should not infer the object kind from a range.
  ''' </summary>
  Public Enum BuiltInField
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
    SearchResultView_AutomaticDiscardingCode = 8019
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

  End Enum

  Public Enum ColumnViewDedicatedField
    ''' <summary>
    ''' No member is 0, so an unassigned ColumnViewDedicatedField holds a value with no name.
    ''' </summary>
    outlookSenderName = 1
  End Enum


  Public Enum ContentType
    Custom = 0
    File = 1
    Documents = 2
    FileNotes = 3
    MetaTags = 4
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
  End Enum

  Public Enum FormKind
    General = 0
    Mobile = 1
    Tablet = 2
    Dnwe = 3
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
  End Enum
End Namespace

Namespace Fundamentals.Model.MicrosoftOfficeProperty
  Public Enum GartaNiaFieldType
    BuiltIn = 0
    Custom = 1
  End Enum
End Namespace


Namespace Fundamentals.Model.ExternalPublish
  ''' <summary>
  ''' No member is 0, so an unassigned ExternalPublishSiteType matches none of these sites.
  ''' </summary>
  Public Enum ExternalPublishSiteType
    TelleRaPortalServer = 1
    SharePoint = 2
    Ftp = 3
    SharePointOnline = 4
  End Enum
End Namespace


Namespace Fundamentals.Enums.Workflow
  ''' <summary>
  ''' The underlying type is Short. None (99) sits outside the 0-4 run, and an unassigned variable
  ''' holds NotStarted (0), not None.
  ''' </summary>
  Public Enum WorkflowInstanceState As Short
    NotStarted = 0
    MarkedToBeAborted = 1
    Completed = 2
    Running = 3
    Terminated = 4

    'UP-18518 BEGIN
    None = 99
    'UP-18518 END

    ' Further members that callers use, numbered after the last value in order of first use.
    Terminating = 100
    Executing = 101
    Suspended = 102
    Aborted = 103
    Initial = 104
    NotRunning = 105
    All = 106
    _Default = None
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
  End Enum

End Namespace


Namespace Fundamentals.Enums.Workflow
  Public Enum DueDateValue
    ''' <summary>
    ''' Each value is the negative of the number in its name; for example, PlusSeven is -7.
    ''' </summary>
    [PlusOne] = -1
    [PlusSeven] = -7
    [PlusTen] = -10
    [PlusThirty] = -30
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
  End Enum
  ''' <summary>
  ''' Values are implicit (Success = 0 through NotImplemented = 3), so reordering changes them.
  ''' </summary>
  <Serializable()> _
  Public Enum OperationResultStatus
    'literal (check the existing WorkflowActionValues.cs)
    [Success]
    [Failed]
    [Terminated]
    [NotImplemented]
  End Enum

  ''' <summary>
  ''' Inside this namespace, an unqualified ValueType refers to this enum rather than
  ''' System.ValueType.
  ''' </summary>
  Public Enum ValueType
    [NOTDEFINED] = -1
    'Читва се `Users` от БД
    [HardcodedUser] = 1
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
  End Enum

  ''' <summary>
  ''' None is implicitly 0 and Full is 1.
  ''' </summary>
  Public Enum TrackingLevel
    [None]
    [Full]
  End Enum

  Public Enum GartaniaEmailAttachmentType As Integer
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
  End Enum

  ''' <summary>
  ''' From 1 to 6, each even value is the Manager variant of the odd value before it. From 7
  ''' onwards, members stand alone.
  ''' </summary>
  Public Enum PublisherType
    None = 0
    HardcodedUserFromDB = 1
    HardcodedUserFromDBManager = 2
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
    HardcodedUserManager = 26
    MataformUserPickerValueManager = 27
    UsersUnderUserGroup = 28
    ContactFromContactPicker = 29
    UserGroupMembers = 30
    UserGroupMetafieldValue = 31
    DefaultApprover = 32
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
  End Enum
End Namespace


Namespace Fundamentals.Enums.Localization
  ''' <summary>
  ''' Numbering starts at 1, so an unassigned TextType holds 0, which has no name.
  ''' </summary>
  Public Enum TextType
    Common = 1
    Contract = 2
  End Enum
End Namespace
