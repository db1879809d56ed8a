' Declares the integer codes for each kind of role, aliases that share a code with another member,
' and the permission kinds a log entry records. Every member is given its number explicitly, so a
' member's value depends only on its own assignment and not on where it sits in the list.
Namespace Enums
    Public Enum RoleType
        ''' <summary>
        ''' No member has the value 0, so an uninitialised RoleType variable holds a number that has
        ''' no name here.
        ''' </summary>
        Import = 1
        Export = 2
        Translation = 3
        GeoFind = 4
        Administrative = 5
        ''' <summary>
        ''' This member sits out of numeric order, and the values 8, 12, 14 to 17, 21 and 22 are
        ''' unused.
        ''' </summary>
        RestrictAdministrative = 18
        Template = 6
        AccessBased = 7
        RightC = 9
        AlertConsumer = 10
        BandExplorer = 11
        ImportPdfFromDevice = 13
        Account = 19
        RelateCase = 20
        CopyCase = 23
        ' Further members that callers use, numbered after the last value in order of first use;
        ' a member named with "Role" after it is the same role type as the one without.
        Organizational = 24
        ''' <summary>
        ''' An alias shares its target's number, so Enum.ToString or Enum.GetName on 24 may return
        ''' either name, while comparisons by value treat the two as equal.
        ''' </summary>
        OrganizationalRole = Organizational
        AB = 25
        AddressBookRole = AB
        Agenda = 26
        AgendaRole = Agenda
        MetaformField = 27
        MetaformFieldRole = MetaformField
        CustomSendTo = 28
        CustomSendToRole = CustomSendTo
        ProjectType = 29
        ProjectTypeRole = ProjectType
        SavedSearch = 30
        SavedSearchRole = SavedSearch
        SearchResultView = 31
        SearchResultViewRole = SearchResultView
        ExternalPublishSite = 32
        ExternalPublishSiteRole = ExternalPublishSite
        Workflow = 33
        WorkflowRole = Workflow
        FavouriteTab = 34
        FavouriteTabRole = FavouriteTab
        AutomaticFileCreation = 35
        AutomaticFileCreationRole = AutomaticFileCreation
        ExtendedOverwrite = 36
        ExtendedOverwriteRole = ExtendedOverwrite
        NoteProfile = 37
        NoteProfileRole = NoteProfile
        DocumentType = 38
        DocumentTypeRole = DocumentType
        DocumentFlowType = 39
        DocumentFlowTypeRole = DocumentFlowType
        ExplorerView = 40
        ExplorerViewRole = ExplorerView
        SharedLML = 41
        SharedLMLRole = SharedLML
        Favourite = 42
        FavouriteRole = Favourite
        Subject = 43
        SubjectRole = Subject
        ''' <summary>
        ''' Despite its name this member has its own value, 44, and is not an alias of
        ''' OrganizationalRole (24).
        ''' </summary>
        OrganizationalRoleRole = 44
        FavouriteTabView = 45
        FavouriteTabViewRole = FavouriteTabView
        Report = 46
        ReportRole = Report
        ''' <summary>
        ''' There is no member without the Role suffix for this one; 47 is reached only through this
        ''' name.
        ''' </summary>
        WebNavigationRole = 47
        DocumentBoxSender = 48
        ''' <summary>
        ''' These three aliases end in SystemRole rather than Role, but they still equal their
        ''' targets, 48 to 50.
        ''' </summary>
        DocumentBoxSenderSystemRole = DocumentBoxSender
        DigitalPostSender = 49
        DigitalPostSenderSystemRole = DigitalPostSender
        DigitalPostReceiver = 50
        DigitalPostReceiverSystemRole = DigitalPostReceiver
        MailingList = 51
        MailingListRole = MailingList
        MailListNotificationAtArrival = 52
        MailListNotificationAtArrivalRole = MailListNotificationAtArrival
        MailingListDistribute = 53
        MailingListDistributeRole = MailingListDistribute
        ''' <summary>
        ''' This is a separate value from CustomSendTo (28), not an alias of it.
        ''' </summary>
        CustomSendToAccess = 54
        ''' <summary>
        ''' These alias members declared near the top, so Administrative and AdministrativeRole both
        ''' equal 5, TemplateRole equals 6 and AccountRole equals 19.
        ''' </summary>
        AdministrativeRole = Administrative
        TemplateRole = Template
        AccountRole = Account
        ' The permission kinds a permission log entry records (PermissionLogEntry.IsRealRoleType),
        ' numbered on after the last value.
        NoSecurity = 55
        ''' <summary>
        ''' Values 55 to 60 continue the same numbering, so a permission kind never shares a value
        ''' with a role type.
        ''' </summary>
        Deny = 56
        Inherited = 57
        Mixed = 58
        Custom = 59
        Owner = 60
    End Enum
End Namespace
