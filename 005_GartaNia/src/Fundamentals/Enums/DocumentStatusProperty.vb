' Behaviour options for a document status, starting at 2, with 0, 1 and 10 unused. ReadOnly is
' bracketed because it is a Visual Basic keyword.
Namespace Fundamentals.Enums
    Public Enum DocumentStatusProperty
        [ReadOnly] = 2
        SetWhenPublishedCreated = 3
        SetWhenDraftCreated = 4
        SetStatusOnlyOnPublished = 5
        SetStatusOnlyOnDraft = 6
        StatusNotSetByUser = 7
        ''' <summary>
        ''' Obsolete members still exist at 8 and 11, so a stored 8 or 11 still converts to a named
        ''' member.
        ''' </summary>
        <Obsolete("This item is no longer used")> StatusNotChangeableByUser = 8
        HideDocumentInSearch = 9
        <Obsolete("This item is no longer used")> ShowIconInGreyTone = 11
        SetWhenSentToDocumentBox = 12
        ShowDocumentAsConfidential = 13
        ' Further members that callers use, numbered after the last value in order of first use.
        StatusOnlyOnDraft = SetStatusOnlyOnDraft
        StatusOnlyOnPublished = SetStatusOnlyOnPublished
        DocumentReadonly = [ReadOnly]
        Default_FOR_DRAFT = SetWhenDraftCreated
        Default_FOR_PUBLISH = SetWhenPublishedCreated
    End Enum
End Namespace
