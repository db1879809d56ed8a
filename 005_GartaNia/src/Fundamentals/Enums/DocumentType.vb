Namespace Fundamentals.Enums
    ''' <summary>
    ''' Unknown = -1 lies below the default, so an unset value is DocumentFromTemplate = 0. Numbers
    ''' are explicit, so new types go after 17.
    ''' </summary>
    Public Enum DocumentType
        Unknown = -1
        DocumentFromTemplate = 0
        UploadedDocument = 1
        Template = 2
        Report = 3
        LinkedDocument = 4
        LetterMergeDocument = 5
        UploadedLetterMergeSource = 6
        NativeDocument = 7
        DocumentFromFileTypeTemplate = 8
        DocumentCreatedFromTemplateReferenceOffline = 9 'crefeence offline from templare
        DocumentRegistration = 10
        AgendaDecision = 11
        AgendaAttachment = 12
        AgendaGeneratedDocument = 13
        AgendaAnnotatedDocument = 14
        TemporaryDocumentOnClient = 15
        SigningFormAttachment = 16
        ImportedFromOneDrive = 17
    End Enum
End Namespace
