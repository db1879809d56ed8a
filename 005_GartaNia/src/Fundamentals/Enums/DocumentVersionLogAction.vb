Namespace Fundamentals.Enums
    ''' <summary>
    ''' Only None has an explicit value, and every other member takes its position, e.g. RolledBack
    ''' = 8 and RolledBackFromWebApi = 42. Inserting or removing a member renumbers all that follow
    ''' it, so new actions go at the end.
    ''' </summary>
    Public Enum DocumentVersionLogAction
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
        PublishAsPDF 'Mobile
        MakePublishFromWebApi
        MakeDraftFromWebApi
        UploadNewVersionFromWebApi
        RolledBackFromWebApi
        ' Further members that callers use, numbered after the last value in order of first use.
        NewVersion = 43
        Undefined = 44
        Document_RollBack_Version_Down = 45
        Template_Change = 46
        Unknown = 47
        DocVersion_DataFromClient = 48
        DocVersion_ImportedFromOutlook = 49
        DocVersion_CreatedFromTemplate = 50
        DocVersion_DataFromEditing = 51
        DocVersion_UploadNewVersion = 52
        DocVersion_PublishedAsPDF = 53
        DocVersion_PublishedByProcess = 54
        DocVersion_SynchronizedFromOffline = 55
        DocVersion_RolledBack = 56
        DocVersion_ConvertedToDraft = 57
        DocVersion_Published = 58
        DocVersion_CreatedByMove = 59
        DocVersion_CreatedByCopy = 60
        DocVersion_CreatedByExternalDocumentLink = 61
        DocVersion_CreatedByConvToOffice2007 = 62
        DocVersion_OverwrittenFromCheckInDialog = 63
        DocVersion_CreatedUsingAPI = 64
        DocVersion_CreatedUsingImportService = 65
        DocVersion_CreatedUsingConvertService = 66
        DocVersion_CreatedUsingPortman = 67
        DocVersion_CreatedAfterDeletingHistory = 68
        DocVersion_CreatedUsingSBSYS = 69
        DocVersion_CreatedFromLetterMergeTemplate = 70
        DocVersion_UpdatedLetterMergeSource = 71
        DocVersion_ImplementedMSOPProperties = 72
        DocVersion_UploadedLetterMergeSource = 73
        DocVersion_ReMergedUsingWorkflow = 74
        DocVersion_CreatedOfflineSynchronized = 75
        DocVersion_CreatedUsingDocumentNote = 76
        DocVersion_CreatedUsingImportServiceV2 = 77
        DocVersion_PublishedByAgenda = 78
        DocVersion_UnpublishedByAgenda = 79
        DocVersion_PublishedByFlowStart = 80
        DocVersion_PublishedByFlowCompletion = 81
        DocVersion_RolledBackByFlowStartFailure = 82
        DocVersion_RolledBackByFlowCompletionFailure = 83
        DocVersion_CreatedByDocumentDistribution = 84
        DocVersion_CreatedSignDoc = 85
        DocVersion_CreatedUsingWebApi = 86
        DocVersion_PublishedUsingWebApi = 87
        DocVersion_ConvertedToDraftUsingWebApi = 88
        DocVersion_RolledBackUsingWebApi = 89
        PublishPdf = 90
        CreateVersion = 91
    End Enum
End Namespace
