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
        ' Further members that callers use, numbered after the last value in order of first use.
        File = 18
        Internal = 19
        General = 20
        Standard = 21
        ReportToPrint = Report
        OfficeTemplate = Template
        GartaNiaDocument = 24
        Local = 25
        PublicEmbedded = 26
        ConversationEmbedded = 27
        Agenda_DecisionDocument = AgendaDecision
        AnnotatedDocument = AgendaAnnotatedDocument
        Excelworksheet = 30
        Document = 31
        Attachment = 32
        Letter = 33
        LetterMergeSourceComplex = 34
        InternDocument = 35
        TemplateDocument = Template
        MergeSourceDocx = 37
        MergeSourceTemplate = 38
        LetterMergeTemplate = 39
        AdditionalAppointmentDocument = 40
        blankWord = 41
        Extern = 42
        Handwritten = 43
        None = 44
        Draft = 45
        Office = 46
        DocumentTemplate = 47
        Word = 48
        Html = 49
        Merge = LetterMergeDocument
        InAndOutgoingDocument = 50
        OtherDocument = 51
        WorkingDocument = 52
        MailComposeDocument = 53
        CsvTemplateDocument = 54
        Native = NativeDocument
        MergeTemplate = LetterMergeTemplate
        Annotated = AgendaAnnotatedDocument
        AgendaItem = 55
        ' The Office add-in names a template (.dotx) being edited so; the same type as Template.
        DotxDocument = Template
        ' Further members that callers use, numbered after the last value in order of first use.
        TextMergeTemplate = 57
        Spreadsheet = 58
        OneNote = 59
        AGENDA_DECISION = AgendaDecision
        ExternalDocumentMirroring = 61
    End Enum
End Namespace
