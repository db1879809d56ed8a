' Names the actions and answers that a message-box form's result can stand for, as plain integers
' counting up from -1.
Namespace UserInterface.Forms
Public Class MsgBoxForm
    Public Enum Jobs

        ''' <summary>
        ''' The only negative member, so no other member shares its value.
        ''' </summary>
        NothingToDo = -1
        ''' <summary>
        ''' Zero is the default value of a Jobs variable that was never assigned, so such a variable
        ''' reads as Edit.
        ''' </summary>
        Edit = 0
        Read = 1
        ''' <summary>
        ''' Switch form this block to other
        ''' </summary>
        Cancel = 2

        DeleteAllLabel = 3
        DeleteCustomLabelItem = 4

        OpenEncryptContractXMLFile = 5
        CreateEncryptContractXMLFile = 6
        InputContractKeyToDialog = 7

        Retry = 8
        OK = 9

        SkipAll = 10
        SkipCurrent = 11

        Rename = 12
        MakeCopy = 13
        MakeCopyForAll = 14
        Overwrite = 15
        Discard = 16
        NewDraft = 17
        NewPublished = 18
        Save = 19
        SaveAndRestart = 20

        ReloadAllLabels = 21

        
        SyncWithoutTemplates = 22
        SyncWithTemplates = 23
        No = 24

        CheckCurrentNodeSilently = 25

        ReadDraft = 26

        DontSaveAndClose = 27

        CloseCurrentTab = 28
        CloseAllTabs = 29

        ' Further members that callers use, numbered after the last value in order of first use.
        OpenPublishedVersionAsReadOnly = 30
        OpenDraftVersionAsReadOnly = 31
        CheckOutForEditing = 32
        ''' <summary>
        ''' NothingToDo (-1), NoAction (33), NONE (36) and DoNothing (43) have similar names but
        ''' distinct values, so code must compare against the exact member it expects.
        ''' </summary>
        NoAction = 33
        CompanyMerge = 34
        ContactAttachBasePerson = 35
        NONE = 36
        Unknown = 37
        ChooseLocation = 38
        ContinueWithoutDocumentsTest = 39
        DeleteLabel = 40
        DeleteCustoms = 41
        ShowDocument = 42
        DoNothing = 43
        RestartGartaNia = 44
    End Enum

End Class
End Namespace
