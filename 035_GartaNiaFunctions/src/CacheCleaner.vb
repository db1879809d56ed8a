' Provides one entry point that empties every in-memory cache of the functions layer and of the
' fundamentals layer it calls into. These range from agenda, contact, file and user caches to
' permission, template, language and currency caches. Each cache is cleared through its own
' method, so each one decides whether it is emptied in place or discarded and rebuilt on next use.
Imports GartaNia.Functions.CopyCutPasteMoveOperations
Imports GartaNia.Functions.Permission

Public Class CacheCleaner
    ''' <summary>
    ''' Clears in the listed order, with the agenda committee and document caches last, after the
    ''' permission and value caches.
    ''' </summary>
    Public Shared Sub ClearAllCaches()

        AgendaCommitteeUserCache.ClearCache()
        AgendaCommitteeMemberCache.ClearCache()
        CanAttachFormCache.ClearCache()
        ContactCache.ClearCache()
        ContactTypeCache.Clear()
        CopyCutPasteCache.Clear()
        CustomSendToCache.ClearCache()
        FileCache.ClearCache()
        FileFolderCache.ClearCache()
        GetPathCache.ClearCache()
        MailListCache.ClearCasheDocumentTypeListWithMailList()
        MetaFormCache.ClearCache()
        Organization_LoadDocumentsByParent_Cache.ClearCache()
        OrganizationalUnit_CheckDocumentName_Cache.ClearCache()
        ParentPartsCache.ParentPartsCache_Clear()
        PreferencesCache.ClearCache()
        ' The same shared user cache that AgendaMeetingUserCache clears when it expires.
        Gartania.CacheHelperFunctions.UserCache.Clear()
        UserDefinedMenuCache.Clear()
        UserGroupCache.ClearCache()
        DocumentFlowTypeCache.ClearCacheDocumentFlowTypeList()
        DocumentFlowResponseTypeCache.ClearCacheDocumentFlowResponseTypeList()

        'Permission
        Fundamentals.Model.Permission.Permission.ClearCache()
        AgendaPemissionCache.Clear()
        AgendaViewCache.ClearCache()
        P.Clear()
        ReportPermissionCache.Clear()

        'AgendaTemplates
        Agenda.AgendaTemplateInUseCache.Clear()


        'ValueObjects
        Fundamentals.Cache.UsersLanguagesCache.Clear()
        Fundamentals.Model.Currency.CurrenciesRatesCache.Clear()


        'Viktiga
        AgendaCommitteeCache.ClearCache()
        DocumentCache.ClearCache()

    End Sub

End Class
