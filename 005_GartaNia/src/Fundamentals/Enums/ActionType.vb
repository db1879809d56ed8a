' Codes for what to do with a document version, offline copy, email or agenda attachment, plus
' further action names. NotDefined (-2) and Unknown (-1) sit below every real action.
Namespace Fundamentals.Enums
    Public Enum ActionType
        NotDefined = -2
        Unknown = -1
        NewMinorVersion = 0
        NewMajorVersion = 1
        OverwriteMinorVersion = 2
        OverwriteMajorVersion = 3
        SkipSynchronizeDocument = 4
        DropOfflineDocument = 5
        UpdateOfflineDocument = 6
        NewEmail = 7
        PdfVersion = 8
        PdfAVersion = 9
        NewCustomVersion = 10
        PreviousMinorVersion = 11
        OverwriteLatestVersion = 12
        KeepCurrentVersion = 13
        ResetVersion = 14
        PdfPreviewVersion = 15
        NewAgendaAttachment = 16
        ' Further members that callers use, numbered after the last value in order of first use.
        Publish = 17
        Edit = 18
        ''' <summary>
        ''' NewVersion shares 0 with NewMinorVersion, so the two compare equal and ToString on 0 may
        ''' return either name. No member holds 19.
        ''' </summary>
        NewVersion = NewMinorVersion
        CheckInMajorVersion = 20
        NewMajorVersionOrNewVersion = 21
        ''' <summary>
        ''' Custom equals NewCustomVersion (10); no member holds 22.
        ''' </summary>
        Custom = NewCustomVersion
        CreateNewDocumentVersion = 23
        CreateNewDocument = 24
        ''' <summary>
        ''' These reuse 8 and 9 from PdfVersion and PdfAVersion, so a Select Case naming both
        ''' members of one pair has a duplicate case. 25 and 26 are unused.
        ''' </summary>
        CreateNewDocumentAsPDF = PdfVersion
        CreateNewDocumentAsPDFA = PdfAVersion
        rollbackVersion = 27
        Mail = 28
        InsertOnly = 29
        None = 30
        Everybody = 31
        UpdateDocumentMinorVersion = 32
        UpdateDocumentMajorVersion = 33
        Draft = 34
        MinorCheckOut = 35
        MajorCheckOut = 36
    End Enum
End Namespace
