' Defines named Integer codes for document-version log actions. None through RolledBackFromWebApi
' take the values 0 to 42 by position. The later members reuse those values under other names,
' except two that set 45 and 46 explicitly. Because an alias equals its target, both names
' compare, convert and switch as the same number.
Namespace Fundamentals.Enums
    ''' <summary>
    ''' Only None has an explicit value, and every other member takes its position, e.g. RolledBack
    ''' = 8 and RolledBackFromWebApi = 42. Inserting or removing a member renumbers all that follow
    ''' it, so new actions go at the end.
    ''' </summary>
    Public Enum DocumentVersionLogAction
        ''' <summary>
        ''' This is the default of any unassigned variable of this type, and Undefined and Unknown
        ''' share it, so the three names cannot be told apart at run time.
        ''' </summary>
        None = 0
        UploadedDocument
        ImportedFromOutlook
        CreatedFromTemplate
        CheckedInAfterEditing
        UploadedNewVersion
        PublishedByWF
        SynchronizedFromOffline
        RolledBack
        ConvertedToDraftVersionsForm
        PublishedFromVersionsForm
        CreatedByMove
        CreatedByCopy
        CreatedByExternalDocumentLink
        ConvertedToOffice2007
        OverwriteCurrentVersion
        CreatedFromAPI
        ImportedDocumentImport
        ImportedDocConversion
        ImportedPortmanDocumentImportService
        CreatedAfterDeletingAllVersions
        CreatedForLeterMergeFromTemplate
        ImportedFromSBSys
        UpdatedLetterMergeSource
        ImplementedMSOPproperties
        UploadedLetterMergeSource
        RemergedByWF
        CreatedAfterCreationInOffline
        CreatedInDnwe
        ImportedDocumentImportV2
        PublishedByAgenda
        UnpublishedByAgenda
        PublishedOnDocumentFlowStart
        PublishedOnDocumentFlowComplete
        RolledBackOnDocumentFlowStartFail
        RolledBackOnDocumentFlowCompleteFail
        CreatedByDocumentDistribution
        CreateDocumentByGartaNiaSigning
        ''' <summary>
        ''' This is 38, and DocVersion_PublishedAsPDF and PublishPdf both resolve to it.
        ''' </summary>
        PublishAsPDF 'Mobile
        MakePublishFromWebApi
        MakeDraftFromWebApi
        UploadNewVersionFromWebApi
        ''' <summary>
        ''' This is 42. A member inserted right after it with no value would become 43. Values 43
        ''' and 44 have no name, so converting them to text gives just the number.
        ''' </summary>
        RolledBackFromWebApi
        ' Further members that callers use, numbered after the last value in order of first use.
        NewVersion = UploadedNewVersion
        Undefined = None
        ''' <summary>
        ''' These values are fixed, so positional renumbering does not move them. Appending three
        ''' positional members after RolledBackFromWebApi would give 43, 44 and 45, and the last
        ''' would collide with this one.
        ''' </summary>
        Document_RollBack_Version_Down = 45
        Template_Change = 46
        Unknown = None
        DocVersion_DataFromClient = UploadedDocument
        DocVersion_ImportedFromOutlook = ImportedFromOutlook
        DocVersion_CreatedFromTemplate = CreatedFromTemplate
        DocVersion_DataFromEditing = CheckedInAfterEditing
        DocVersion_UploadNewVersion = UploadedNewVersion
        DocVersion_PublishedAsPDF = PublishAsPDF
        DocVersion_PublishedByProcess = PublishedByWF
        DocVersion_SynchronizedFromOffline = SynchronizedFromOffline
        DocVersion_RolledBack = RolledBack
        DocVersion_ConvertedToDraft = ConvertedToDraftVersionsForm
        DocVersion_Published = PublishedFromVersionsForm
        DocVersion_CreatedByMove = CreatedByMove
        DocVersion_CreatedByCopy = CreatedByCopy
        DocVersion_CreatedByExternalDocumentLink = CreatedByExternalDocumentLink
        DocVersion_CreatedByConvToOffice2007 = ConvertedToOffice2007
        DocVersion_OverwrittenFromCheckInDialog = OverwriteCurrentVersion
        DocVersion_CreatedUsingAPI = CreatedFromAPI
        DocVersion_CreatedUsingImportService = ImportedDocumentImport
        DocVersion_CreatedUsingConvertService = ImportedDocConversion
        DocVersion_CreatedUsingPortman = ImportedPortmanDocumentImportService
        DocVersion_CreatedAfterDeletingHistory = CreatedAfterDeletingAllVersions
        DocVersion_CreatedUsingSBSYS = ImportedFromSBSys
        DocVersion_CreatedFromLetterMergeTemplate = CreatedForLeterMergeFromTemplate
        DocVersion_UpdatedLetterMergeSource = UpdatedLetterMergeSource
        DocVersion_ImplementedMSOPProperties = ImplementedMSOPproperties
        DocVersion_UploadedLetterMergeSource = UploadedLetterMergeSource
        DocVersion_ReMergedUsingWorkflow = RemergedByWF
        DocVersion_CreatedOfflineSynchronized = CreatedAfterCreationInOffline
        DocVersion_CreatedUsingDocumentNote = CreatedInDnwe
        DocVersion_CreatedUsingImportServiceV2 = ImportedDocumentImportV2
        DocVersion_PublishedByAgenda = PublishedByAgenda
        DocVersion_UnpublishedByAgenda = UnpublishedByAgenda
        DocVersion_PublishedByFlowStart = PublishedOnDocumentFlowStart
        DocVersion_PublishedByFlowCompletion = PublishedOnDocumentFlowComplete
        DocVersion_RolledBackByFlowStartFailure = RolledBackOnDocumentFlowStartFail
        DocVersion_RolledBackByFlowCompletionFailure = RolledBackOnDocumentFlowCompleteFail
        DocVersion_CreatedByDocumentDistribution = CreatedByDocumentDistribution
        DocVersion_CreatedSignDoc = CreateDocumentByGartaNiaSigning
        ''' <summary>
        ''' This maps to 41, while the three aliases after it map to 39, 40 and 42, so alias order
        ''' does not follow value order.
        ''' </summary>
        DocVersion_CreatedUsingWebApi = UploadNewVersionFromWebApi
        DocVersion_PublishedUsingWebApi = MakePublishFromWebApi
        DocVersion_ConvertedToDraftUsingWebApi = MakeDraftFromWebApi
        DocVersion_RolledBackUsingWebApi = RolledBackFromWebApi
        PublishPdf = PublishAsPDF
        ''' <summary>
        ''' CreateVersion is 4. A member added after it without an explicit value would become 5 and
        ''' collide with UploadedNewVersion, so any member placed here needs its value written out.
        ''' </summary>
        CreateVersion = CheckedInAfterEditing
    End Enum
End Namespace
