' Builds the administrative permissions as a sealed subclass of [Function] and answers whether a
' user holds one of them. LoadAllFunctions builds a new in-memory list of AdministrativeFunction
' objects, one for each function id written in its body, grouped under section comments. A block
' of address-book ids joins that list only when Contact.ArePermissionsAllowed is False.
' HasPermission and Create each throw on a Nothing provider. HasPermission then passes the
' question to provider.Function.HasPermission with the Administrative table id, and Create returns
' a new instance for the id it is given. Every instance made in this code comes from the Friend
' constructor, through either LoadAllFunctions or Create.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission
    ''' <summary>
    ''' Represents a function of the GartaNia system. You generally get an instance of this class from the collection returned by the LoadAllFunctions method.
    ''' This instance of the object works like that pr. default is an enabled rolle function
    ''' </summary>
    Public NotInheritable Class AdministrativeFunction
        Inherits [Function]

#Region "Constructors"
        ''' <summary>
        ''' Friend, so code outside the assembly gets instances only through Create or
        ''' LoadAllFunctions.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider, ByVal functionId As fundamentals.Enums.Function)
            ' The constructor does not check provider. Only Create checks it.
            MyBase.New(provider, functionId)
            Select Case functionId
                Case fundamentals.Enums.Function.Template_ManagerAccess,
                     fundamentals.Enums.Function.Template_FolderManagement,
                     fundamentals.Enums.Function.Template_PermissionManagement,
                     fundamentals.Enums.Function.TemplateRecycleBinManager_View,
                     fundamentals.Enums.Function.TemplateRecycleBinManager_Restore,
                     fundamentals.Enums.Function.TemplateRecycleBinManager_DeletePermanently,
                     fundamentals.Enums.Function.General_RolesEdit,
                     fundamentals.Enums.Function.General_DocumentStoreEdit,
                     fundamentals.Enums.Function.General_DocumentTypeEdit,
                     fundamentals.Enums.Function.General_FileTypeEdit,
                     fundamentals.Enums.Function.General_MetaFormsFiles,
                     fundamentals.Enums.Function.General_NumberSeriesEdit,
                     fundamentals.Enums.Function.General_TaskTypeEdit,
                     fundamentals.Enums.Function.General_Permission,
                     fundamentals.Enums.Function.General_ManageDocumentStatuses,
                     fundamentals.Enums.Function.General_ManageProjectStatuses,
                     fundamentals.Enums.Function.General_Extensions,
                     fundamentals.Enums.Function.General_ManageCustomSendTo,
                     fundamentals.Enums.Function.General_NoteTypeEdit,
                     fundamentals.Enums.Function.General_ManageDocumentFlowTypes,
                     fundamentals.Enums.Function.Group_View,
                     fundamentals.Enums.Function.Group_ManageLocal,
                     fundamentals.Enums.Function.Group_EditOwnUser,
                     fundamentals.Enums.Function.Group_EditAllUsers,
                     fundamentals.Enums.Function.Group_DeleteADGroups,
                     fundamentals.Enums.Function.General_AccessToHDManager,
                     fundamentals.Enums.Function.General_ManageADSyncronizationRules,
                     fundamentals.Enums.Function.AddressBook_ManageABSetup,
                     fundamentals.Enums.Function.AddressBook_View,
                     fundamentals.Enums.Function.AddressBook_ContactPositionMaintenance,
                     fundamentals.Enums.Function.AddressBook_ZipCodeCreateOnTheFly,
                     fundamentals.Enums.Function.AddressBook_ZipCodeMaintain,
                     fundamentals.Enums.Function.General_ContactTypeEdit,
                     fundamentals.Enums.Function.AddressBook_Create,
                     fundamentals.Enums.Function.AddressBook_Edit,
                     fundamentals.Enums.Function.AddressBook_Delete,
                     fundamentals.Enums.Function.AddressBook_Merge,
                     fundamentals.Enums.Function.General_OfficeProfileSetup,
                     fundamentals.Enums.Function.General_ManageCustomIcons,
                     fundamentals.Enums.Function.Setting_Edit,
                     fundamentals.Enums.Function.Diagnostics_Services_Show,
                     fundamentals.Enums.Function.Diagnostics_ViewExtendedInformation,
                     fundamentals.Enums.Function.Diagnostics_RunPerformanceTests,
                     fundamentals.Enums.Function.Label_Edit,
                     fundamentals.Enums.Function.CompanyDefinedMenus_Management,
                     fundamentals.Enums.Function.General_ManageNoiseLists,
                     fundamentals.Enums.Function.General_ManageSystemSetupForm,
                     fundamentals.Enums.Function.General_ManageSigningEnvelopes,
                     fundamentals.Enums.Function.General_ManageWorkFlow,
                     fundamentals.Enums.Function.Search_ShareWithOtherUsers,
                     fundamentals.Enums.Function.Search_EditCreatedByOther,
                     fundamentals.Enums.Function.Search_DeleteCreatedByOther,
                     fundamentals.Enums.Function.Search_Manage_Synonyms,
                     fundamentals.Enums.Function.Search_Manage_Custom_Periods,
                     fundamentals.Enums.Function.Search_Manage_Search_Templates,
                     fundamentals.Enums.Function.JournalItem_View,
                     fundamentals.Enums.Function.JournalItem_Edit,
                     fundamentals.Enums.Function.JournalItem_Create,
                     fundamentals.Enums.Function.JournalItem_Delete,
                     fundamentals.Enums.Function.RecycleBinManager_View,
                     fundamentals.Enums.Function.RecycleBinManager_Restore,
                     fundamentals.Enums.Function.RecycleBinManager_DeletePermanently,
                     fundamentals.Enums.Function.RecycleBinManager_ViewAndRestoreOwn,
                     fundamentals.Enums.Function.RecycleBinManager_EmptyOwn,
                     fundamentals.Enums.Function.LogModule_LogModuleAdministrator,
                     fundamentals.Enums.Function.LogModule_AccessToFullLog,
                     fundamentals.Enums.Function.LogModule_AccessLogOnAllGartaNiaUsers,
                     fundamentals.Enums.Function.LogModule_AccessToPermissionChangeLog,
                     fundamentals.Enums.Function.LogModule_ViewReadPermissionsForItem,
                     fundamentals.Enums.Function.LogModule_ViewRolesForItem,
                     fundamentals.Enums.Function.LogModule_AccessToTemplateLog,
                     fundamentals.Enums.Function.LogModule_AccessToTaskLog,
                     fundamentals.Enums.Function.LogModule_AccessToAddressBookLog,
                     fundamentals.Enums.Function.General_SQLViewCredentials,
                     fundamentals.Enums.Function.MailList_ViewInNavigation,
                     fundamentals.Enums.Function.MailList_Administrator,
                     fundamentals.Enums.Function.ExternalPublish_ModuleAdministrator,
                     fundamentals.Enums.Function.ExternalPublish_FullExternalPublishView,
                     fundamentals.Enums.Function.ExternalPublish_FullExternalPublishExtecution,
                     fundamentals.Enums.Function.Tab_ManagePersonal,
                     fundamentals.Enums.Function.Tab_ManageShared,
                     fundamentals.Enums.Function.Integration_ManageAutomaticFileCreation,
                     fundamentals.Enums.Function.Alert_Subscribe,
                     fundamentals.Enums.Function.Alert_SubscribeonBehalf,
                     fundamentals.Enums.Function.Explorer_ManageCustomColumnViews,
                     fundamentals.Enums.Function.Explorer_ChangeColumnsManually,
                     fundamentals.Enums.Function.Explorer_ModifyColumnViewsOfOthers,
                     fundamentals.Enums.Function.Explorer_ChangeViewForObjects,
                     fundamentals.Enums.Function.LML_Share,
                     fundamentals.Enums.Function.LML_EditSharedByOtherUser,
                     fundamentals.Enums.Function.LML_DeleteSharedByOtherUser,
                     fundamentals.Enums.Function.General_ManagePropertyChangesRules,
                     fundamentals.Enums.Function.Web_AdministrationPage,
                     fundamentals.Enums.Function.Web_AllowCheckInDialog,
                     fundamentals.Enums.Function.Web_PageEditing,
                     fundamentals.Enums.Function.StateArchive_AccessModule,
                     fundamentals.Enums.Function.StateArchive_ManagePeriods,
                     fundamentals.Enums.Function.AutomaticDiscarding_ManageDiscardingCodes,
                     fundamentals.Enums.Function.AutomaticDiscarding_AccessDiscardingRecycleBin,
                     fundamentals.Enums.Function.AutomaticDiscarding_RestoreFromDiscardingRecycleBin,
                     fundamentals.Enums.Function.Report_AccessReportCenter,
                     fundamentals.Enums.Function.Agenda_AgendaAdministrator,
                     fundamentals.Enums.Function.MapIntegration_ManageMapOverlay,
                     fundamentals.Enums.Function.PublicAccess_Administrator,
                     fundamentals.Enums.Function.Currency_Module,
                     fundamentals.Enums.Function.General_ViewRolesAssignedToUser,
                     fundamentals.Enums.Function.General_ManageTreeFonts,
                     fundamentals.Enums.Function.General_ViewActiveUsers,
                     fundamentals.Enums.Function.General_Allow_Edit_Other_Users_Photos,
                     fundamentals.Enums.Function.General_AccessActionCenter,
                     fundamentals.Enums.Function.General_ManageExtendedNotesPermissionProfiles,
                     fundamentals.Enums.Function.General_EditConversations,
                     fundamentals.Enums.Function.General_ManageCustomContextMenu,
                     fundamentals.Enums.Function.General_ManageSigningEmailTemplates
                    'OK
                Case Else
                    'do nothing
            End Select
        End Sub

#End Region

#Region "Static Public Methods and Functions"

        ''' <summary>
        ''' Loads the complete list of all administrator permissions in the system. This is a special list only used from the administrator UI.
        ''' </summary>
        ''' <remarks>The method does not do any database access. It simply creates the members in memory.</remarks>
        Public Shared Shadows Function LoadAllFunctions(ByVal provider As Provider) As GartaNiaObjectList(Of [Function])
            'HUSK AT TILFØJE I HR METODEN HasPermission

            Dim allAdministratorFunctions As New GartaNiaObjectList(Of [Function])

            'Template
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Template_ManagerAccess))
            ' Every call builds new instances in memory, so two calls never share objects. Compare
            ' entries by function id, not by reference. No function is added twice. provider is
            ' not checked in this method, so Nothing is handed straight to each constructor.
            ' Shadows means a call made through the [Function] type gets the base LoadAll instead
            ' of this list.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Template_FolderManagement))
            ' The rest of the Template section. The TemplateRecycleBinManager ids below are
            ' different values from the RecycleBinManager ids in the Recycle bin section, so both
            ' sets appear in the list. Removing one set leaves the other in place.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Template_PermissionManagement))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.TemplateRecycleBinManager_View))
            ' Restore and DeletePermanently for templates follow View. The Recycle bin section
            ' repeats this View, Restore, DeletePermanently order further down.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.TemplateRecycleBinManager_Restore))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.TemplateRecycleBinManager_DeletePermanently))

            'Meta function
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_MetaFormsFiles))

            'General
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_DocumentTypeEdit))
            ' General section. Entries reach the list in the order the Add calls are written.
            ' Moving a line here changes only the order of the returned list, not which functions
            ' it holds.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_FileTypeEdit))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_ChangeFileNumber))
            ' General_DocumentStoreEdit comes after General_ChangeFileNumber here. The order of
            ' this list differs from the order of ids in the constructor's Select Case, and
            ' nothing in the code ties the two orders together.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_DocumentStoreEdit))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_NumberSeriesEdit))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_TaskTypeEdit))
            ' Document statuses and project statuses are separate ids, and each gets its own
            ' entry. The list holds one object per id written.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_ManageDocumentStatuses))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_ManageProjectStatuses))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_Extensions))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_ManageCustomSendTo))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_NoteTypeEdit))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_ManageDocumentFlowTypes))
            ' General_RolesEdit and General_Permission close the General section, after the
            ' document-flow entry rather than beside the other edit ids. This affects only their
            ' position in the returned list.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_RolesEdit))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_Permission))

            'Group
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Group_View))
            ' Group section. Every id here is added on each call, whatever value the address-book
            ' flag has.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Group_ManageLocal))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Group_EditOwnUser))
            ' Group_EditOwnUser and Group_EditAllUsers have different ids and are separate
            ' entries. Nothing in this method links one to the other.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Group_EditAllUsers))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Group_DeleteADGroups))
            ' General_AccessToHDManager has the General_ prefix but closes the Group section. In
            ' this method a section is set by where the line stands, not by the prefix of the id.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_AccessToHDManager))

            ' These six follow the Group block with no heading of their own, so adding a heading
            ' above them changes only the grouping the code suggests.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_ManageADSyncronizationRules))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_ViewRolesAssignedToUser))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_ViewActiveUsers))
            ' The list only names this function. Whether a given user holds it is asked
            ' separately, through HasPermission with the same id.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_Allow_Edit_Other_Users_Photos))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_AccessActionCenter))
            ' General_ManageCustomContextMenu ends the run without a heading, and the Address Book
            ' section starts right after it.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_ManageCustomContextMenu))

            'Address Book
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.AddressBook_ManageABSetup))

            ' These entries, up to General_ContactTypeEdit, are added whatever
            ' Contact.ArePermissionsAllowed returns. The create, edit, delete and merge entries
            ' further down depend on that flag.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.AddressBook_View))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.AddressBook_ContactPositionMaintenance))
            ' ZipCodeCreateOnTheFly and ZipCodeMaintain are both added on every call, and neither
            ' depends on the address-book flag.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.AddressBook_ZipCodeCreateOnTheFly))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.AddressBook_ZipCodeMaintain))
            ' General_ContactTypeEdit has the General_ prefix but sits in the Address Book
            ' section, and it is added on every call.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_ContactTypeEdit))


            'add these permissions if they are not added as CRUD permissions
            If GartaNia.Fundamentals.Model.AddressBook.Contact.ArePermissionsAllowed = False Then
                ' These seven are offered only while Contact.ArePermissionsAllowed is False. When
                ' it is True, none of them is in the returned list. The flag is read on every
                ' call, so the list follows its value at call time.
                allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.AddressBook_Create))
                allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.AddressBook_Edit))
                allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.AddressBook_Delete))
                ' Moving any of these Add lines out of the If would put that entry in the list for
                ' both values of the flag, not only when the flag is False.
                allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.AddressBook_Merge))
                ' The three AB_ entries appear only inside this branch, so with the flag True this
                ' list never offers them.
                allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.AB_DisableContacts))
                ' Disable and enable sit in the same branch, so the list holds either both of them
                ' or neither.
                allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.AB_EnableContacts))
                allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.AB_ViewDisabledContacts))
            End If
            'Setting module
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_OfficeProfileSetup))
            ' Setting module section. It also holds the Diagnostics_, Label_Edit and
            ' CompanyDefinedMenus_Management entries, because the heading, not the prefix, decides
            ' where they appear in the list.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_ManageCustomIcons))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Setting_Edit))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Diagnostics_Services_Show))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Diagnostics_ViewExtendedInformation))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Diagnostics_RunPerformanceTests))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Label_Edit))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.CompanyDefinedMenus_Management))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_ManageNoiseLists))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_ManageSystemSetupForm))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_ManageSigningEnvelopes))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_ManageWorkFlow))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_ManageTreeFonts))
            ' This is the last entry under the Setting module heading. The Search section starts
            ' next, and nothing in between depends on the address-book flag.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_ManageExtendedNotesPermissionProfiles))

            'Search
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Search_ShareWithOtherUsers))
            ' Search section. The share, edit-created-by-other and delete-created-by-other entries
            ' come ahead of the three Search_Manage_ entries. All six are added on every call.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Search_EditCreatedByOther))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Search_DeleteCreatedByOther))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Search_Manage_Synonyms))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Search_Manage_Custom_Periods))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Search_Manage_Search_Templates))


            'Journal
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.JournalItem_View))
            ' The Journal section adds JournalItem View, Edit, Create and Delete in that order,
            ' which is not alphabetical. A new journal id placed elsewhere changes only the order
            ' of the returned list.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.JournalItem_Edit))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.JournalItem_Create))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.JournalItem_Delete))

            'Recycle bin
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.RecycleBinManager_View))
            ' Recycle bin section. These RecycleBinManager ids are separate from the
            ' TemplateRecycleBinManager ids and from the AutomaticDiscarding recycle-bin ids, so
            ' each kind appears as its own entry.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.RecycleBinManager_Restore))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.RecycleBinManager_DeletePermanently))
            ' ViewAndRestoreOwn and EmptyOwn have their own ids, apart from View, Restore and
            ' DeletePermanently. The list sets no link between the own-item entries and the full
            ' ones.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.RecycleBinManager_ViewAndRestoreOwn))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.RecycleBinManager_EmptyOwn))


            'Log Module
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.LogModule_LogModuleAdministrator))
            ' Log Module section. Each log area has its own id and its own entry, and the whole
            ' section is added on every call.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.LogModule_AccessToFullLog))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.LogModule_AccessLogOnAllGartaNiaUsers))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.LogModule_AccessToPermissionChangeLog))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.LogModule_ViewReadPermissionsForItem))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.LogModule_ViewRolesForItem))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.LogModule_AccessToTemplateLog))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.LogModule_AccessToTaskLog))
            ' LogModule_AccessToAddressBookLog is always added, even on calls where the
            ' address-book create, edit, delete and merge entries are left out.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.LogModule_AccessToAddressBookLog))

            'Sql View
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_SQLViewCredentials))

            'Mailing List
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.MailList_ViewInNavigation))
            ' The Mailing List section holds two entries, MailList_ViewInNavigation and this one.
            ' Neither depends on any condition.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.MailList_Administrator))

            'External Publish
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.ExternalPublish_ModuleAdministrator))
            ' External Publish section. The module administrator, full view and full execution
            ' entries each have their own id, and all three are added on every call.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.ExternalPublish_FullExternalPublishView))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.ExternalPublish_FullExternalPublishExtecution))
            'Navigationbar

            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Tab_ManagePersonal))
            ' Navigationbar section. The personal and shared tab entries have separate ids, one
            ' object each.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Tab_ManageShared))

            'integration
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Integration_ManageAutomaticFileCreation))

            'Alert
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Alert_Subscribe))
            ' Alert_SubscribeonBehalf is its own entry beside Alert_Subscribe. The list is flat,
            ' with no nesting of one function under another.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Alert_SubscribeonBehalf))

            'Explorer Preferences
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Explorer_ManageCustomColumnViews))
            ' Explorer Preferences continues here. All four Explorer_ ids are added on each call,
            ' in the order written.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Explorer_ChangeColumnsManually))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Explorer_ModifyColumnViewsOfOthers))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Explorer_ChangeViewForObjects))

            'Linked Material List
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.LML_Share))
            ' Linked Material List section. LML_Share comes before these two, and all three are
            ' added on every call.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.LML_EditSharedByOtherUser))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.LML_DeleteSharedByOtherUser))

            'Property changes
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_ManagePropertyChangesRules))

            'Web
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Web_AdministrationPage))
            ' Web section. Web_AdministrationPage comes before these two entries, and every Web_
            ' id is added on every call.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Web_AllowCheckInDialog))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Web_PageEditing))

            'State Archive:
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.StateArchive_AccessModule))
            ' State Archive section of two entries, both added on every call.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.StateArchive_ManagePeriods))

            'AutomaticDiscarding
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.AutomaticDiscarding_ManageDiscardingCodes))
            ' These AutomaticDiscarding recycle-bin ids are separate from the RecycleBinManager
            ' ids above, so access to the discarding bin and restore from it appear as their own
            ' entries.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.AutomaticDiscarding_AccessDiscardingRecycleBin))
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.AutomaticDiscarding_RestoreFromDiscardingRecycleBin))

            'Report Center
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Report_AccessReportCenter))

            'Agenda
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Agenda_AgendaAdministrator))

            'Map
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.MapIntegration_ManageMapOverlay))

            'Public Access
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.PublicAccess_Administrator))

            'Currency
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.Currency_Module))

            ' These two come after every headed section and belong to none of them.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_EditConversations))
            ' Last Add before the return. A new administrative function needs its own Add line
            ' somewhere above. Nothing in this method caches the list, so the new entry appears
            ' from the next call on.
            allAdministratorFunctions.Add(New AdministrativeFunction(provider, fundamentals.Enums.Function.General_ManageSigningEmailTemplates))
            ' The list holds 111 functions, or 118 when ArePermissionsAllowed is False and the
            ' seven address-book entries are added.
            Return allAdministratorFunctions
        End Function

        ''' <summary>
        ''' Checks whether a given user has a specific permission.
        ''' NOTE: Remember to add the TableId of the function in the SP SPFunction_HasPermission
        ''' </summary>
        Public Shared Shadows Function HasPermission(ByVal provider As Provider, ByVal userId As Integer, ByVal functionId As fundamentals.Enums.Function) As Boolean
            'Enable function can not have permission - it is only the generel system that can stop the function be available if first setup is not done.
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Always asks with the Administrative table id and Allowed. The answer comes from the
            ' provider alone: membership in LoadAllFunctions's list is not consulted. userId is
            ' passed on unchecked, so 0 or a negative id reaches the provider as it is. Shadows
            ' means a call made through the [Function] type reaches the base HasPermission
            ' instead.
            Return provider.Function.HasPermission(userId, functionId, CInt(TableIdList.Administrative), Enums.PermissionValue.Allowed)
        End Function

#End Region

#Region "Static Constructor"
        ''' <summary>
        ''' Any Function value is accepted, including ones that LoadAllFunctions never lists.
        ''' </summary>
        Public Shared Shadows Function Create(ByVal provider As Provider, ByVal functionId As fundamentals.Enums.Function) As AdministrativeFunction
            ' The check runs before construction, so Create never builds an instance with a
            ' Nothing provider. Create(Nothing, Template_ManagerAccess) throws
            ' ArgumentNullException for provider, and Create(p, Template_ManagerAccess) goes on to
            ' the next line.
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Create looks nothing up in LoadAllFunctions's list. It returns a new object that is
            ' not one of that list's entries, even for the same id.
            Return New AdministrativeFunction(provider, functionId)
        End Function

#End Region

    End Class
End Namespace
