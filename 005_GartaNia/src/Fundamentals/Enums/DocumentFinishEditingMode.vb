Namespace Fundamentals.Enums
    ''' <summary>
    ''' Members after ShowCheckinDialog take 1 to 8 by position, so inserting one renumbers every
    ''' member after it.
    ''' </summary>
    Public Enum DocumentFinishEditingMode
        ShowCheckinDialog = 0
        SaveAsPublished
        SaveAsDraft
        UndoEdit
        PublishAndSign
        PublishAsPDF
        PublishAndSignNemID
        PublishAndSignBankID
        SaveAsDraftAndContinueEditing 'SaveAsDraft And ReOpenForEdit
        ' Further members that callers use, numbered after the last value in order of first use.
        Publish = SaveAsPublished
        SaveAndContinueEditing = SaveAsDraftAndContinueEditing
        Undefined = 11
        PublishAndContinueEditing = 12
        Save = SaveAsDraft
        PublishAndSignWithNemId = PublishAndSignNemID
        PublishAndSignWithBankId = PublishAndSignBankID
        UndoCheckOut = UndoEdit
        ContinueCheckOut = SaveAsDraftAndContinueEditing
    End Enum
End Namespace
