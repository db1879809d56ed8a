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
    End Enum
End Namespace
