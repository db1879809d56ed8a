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
    End Enum
End Namespace
