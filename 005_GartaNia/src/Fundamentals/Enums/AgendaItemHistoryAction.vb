Namespace Fundamentals.Enums
    ''' <summary>
    ''' Numbers are explicit, and NotDefined = 0 is what an unset value holds. Changing an existing
    ''' number changes what that number means everywhere, so new actions go after CopiedAndEdited =
    ''' 19.
    ''' </summary>
    Public Enum AgendaItemHistoryAction
        NotDefined = 0
        Created = 1 'В папка Чернови
        CreatedByCopying = 2 'В папка Чернови
        CreatedFromFixedItem = 3 'В папка Чернови
        TransferredFromFile = 4 'От папка Преписка в папка Чернови
        ReturnedToFile = 5 'От папка Чернови в папка Преписка
        MovedToAnotherCommiteeDraft = 6 'В папка Чернови - за друг комитет
        MovedToAnotherCommiteeQueue = 7 'В папка Чакащи - за друг комитет
        CopiedToAnotherCommiteeQueue = 8 'В папка Чакащи - за друг комитет чрез копиране
        MovedToDraft = 9 'Към папка Чернови от Чакащи, Насрочени и т.н.
        MovedToQueue = 10 'Към папка Чакащи
        MovedToMeeting = 11 'Към папка Насрочени
        CopiedToOutbox = 12 'В папка Решения
        MeetingStatusIsChanged = 13 'Състояние на заседание на точката в папка Визуализация
        TransferredToMeeting = 14 'Към папка Насрочени
        DecisionCreated = 15 'Създадено решение към папка Визуализация
        DecisionEdited = 16 'Редактирано решение към папка Визуализация
        DecisionDeleted = 17 'Изтрито решение към папка Визуализация
        DecisionJournalised = 18 'Вписано решение към папка Визуализация
        CopiedAndEdited = 19
        ' Further members that callers use, numbered after the last value in order of first use.
        None = NotDefined
        TransferredFromCase = TransferredFromFile
        ReturnedToCase = ReturnedToFile
        MovedToCommitteeDraft = MovedToAnotherCommiteeDraft
        MovedToCommittee = MovedToAnotherCommiteeQueue
        CopiedToCommitteeQueue = CopiedToAnotherCommiteeQueue
        MeetingStatusChanged = MeetingStatusIsChanged
        DeleteDecision = DecisionDeleted
        JournalizeDocument = DecisionJournalised
        ItemCopiedAndEdited = CopiedAndEdited
        AddAgendaItem = 30
        MoveToMeeting = MovedToMeeting
        Copy = 32
        PageBreakChanged = 33
    End Enum
End Namespace
