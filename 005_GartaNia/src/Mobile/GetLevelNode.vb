Namespace Mobile
''' <summary>
''' Node Types.
''' </summary>
Public Enum GetLevelNode
    ''' <summary>
    ''' Type is Person Type, Group Type.
    ''' </summary>
    ContactADGroupRoot = -13
    ''' <summary>
    ''' Type is Contact Person, Contact Group.
    ''' </summary>
    ContactLocalGroupRoot = -12
    ''' <summary>
    ''' Type is Cover Note, Govning Body, Format, Agenda Point, Items, Annexes.
    ''' </summary>
    AgendaHeader = -11
    ''' <summary>
    ''' Type is Committees, Document Stores.
    ''' </summary>
    AgendaYear = -10
    ''' <summary>
    ''' Type is Agenda root.
    ''' </summary>
    AgendaRoot = -9
    ''' <summary>
    ''' Type is Search Result.
    ''' </summary>
    SearchResult = -8
    ''' <summary>
    ''' Type is Administration Contacts, Personal Groups, Shares.
    ''' </summary>
    ContactGroupRoot = -7
    ''' <summary>
    ''' Type is A-Z.
    ''' </summary>
    AddressBookFirstLetter = -6
    ''' <summary>
    ''' Type is Local Contacts, Active Directory Contacts, Shares.
    ''' </summary>
    AddressBookRoot = -5
    ''' <summary>
    ''' Type is Recent Documents.
    ''' </summary>
    MRUDocuments = -2
    ''' <summary>
    ''' Type is Branch, Recent Records.
    ''' </summary>
    MRUFiles = -1
    ''' <summary>
    ''' Type is Organizational Unit.
    ''' </summary>
    OU = 1
    ''' <summary>
    ''' Type is Organizational Unit Folder.
    ''' </summary>
    OUFolder = 2
    ''' <summary>
    ''' Type is Primary Files and Secondary Files.
    ''' </summary>
    File = 3
    ''' <summary>
    ''' Type is Primary Files Folder.
    ''' </summary>
    FileFolder = 4
    ''' <summary>
    ''' Type is Primary Files Document.
    ''' </summary>
    Document = 5
    ''' <summary>
    ''' Type is Short Cut. 
    ''' </summary>
    DocumentShortCut = 24
    ''' <summary>
    ''' Type is Emails, Links.
    ''' </summary>
    Favourite = 135
    ''' <summary>
    ''' Type is Search.
    ''' </summary>
    SavedSearch = 136
    ''' <summary>
    ''' Type is Picture.
    ''' </summary>
    <Obsolete("Use MediaFolder instead. Used for backward compatibility only", False)>
    PictureFolder = 147
    ''' <summary>
    ''' Type is Personal.
    ''' </summary>
    ContactTypeItem = 101
    ''' <summary>
    ''' Type is Contact Company.
    ''' </summary>
    Company = 17
    ''' <summary>
    ''' Type is Contact Person.
    ''' </summary>
    Person = 19
    ''' <summary>
    ''' Type is Contact Group.
    ''' </summary>
    Group = 90
    ''' <summary>
    ''' Type is User.
    ''' </summary>
    User = 158
    ''' <summary>
    ''' Type is Email Details.
    ''' </summary>
    EmailType = 20
    ''' <summary>
    ''' Type is Contact Details.
    ''' </summary>
    PhoneType = 21
    ''' <summary>
    ''' Type is Contact Details.
    ''' </summary>
    AddressType = 22
    ''' <summary>
    ''' Type is Video.
    ''' </summary>
    <Obsolete("Use MediaFolder instead. Used for backward compatibility only", False)>
    VideoFolder = 221
    ''' <summary>
    ''' Type is Email.
    ''' </summary>
    EmailFolder = 241
    ''' <summary>
    ''' Type is Committees.
    ''' </summary>
    AgendaCommittee = 237
    ''' <summary>
    ''' Type is Meetings.
    ''' </summary>
    AgendaMeeting = 245
    ''' <summary>
    ''' Type is Agenda Point, Items.
    ''' </summary>
    AgendaItemGroup = 253
    ''' <summary>
    ''' Type is Items Attachments, Annexes Attachments.
    ''' </summary>
    AgendaAttachment = 254
    ''' <summary>
    ''' Type is Annexes.
    ''' </summary>
    AgendaMeetingAppendix = 260
    ''' <summary>
    ''' Type is Annotation Notes.
    ''' </summary>
    AgendaNote = 272
    ''' <summary>
    ''' Type is Notes.
    ''' </summary>
    GeneralNote = 258
    ''' <summary>
    ''' Type is Agenda.
    ''' </summary>
    AgendaFolder = 236
    ''' <summary>
    ''' Type is Media.
    ''' </summary>
    MediaFolder = 305
End Enum
End Namespace
