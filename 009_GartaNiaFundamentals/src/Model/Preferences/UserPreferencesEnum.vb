' Numbers preference groups 0 to 16 between the sentinels FirstItem (-1) and LastItem (99), then
' adds All (101) and three aliases of existing values.
Namespace Model.Preferences
    Public Enum UserPreferencesEnum
        FirstItem = -1
        SearchPreferences = 0
        TaskPreferences = 1
        AddressBookPreferences = 2
        ApplicationPreferences = 3
        ImportPreferences = 4
        EmailDestinationPreferences = 5
        RecognitionProperties = 6
        SearchMailListPreferences = 7
        AddressBookSearchPreferences = 8
        WorkflowStudio = 9
        OfflineApplicationPreferences = 10
        GenericRecognitionPreferences = 11
        LorsaDexRecognitionPreferences = 12
        BJRecognitionPreferences = 13
        HiddenClientPreferences = 14
        SigningEnvelopeSearchPreferences = 15
        DigitalPostSearchPreferences = 16
        LastItem = 99
        ' Further members that callers use, numbered after the last value in order of first use.
        SearchMailList = SearchMailListPreferences
        ''' <summary>
        ''' All lies above LastItem, so a check for values below LastItem leaves it out.
        ''' </summary>
        All = 101
        ''' <summary>
        ''' addressBook and Task share the values 2 and 1 with other members, so ToString on those
        ''' values may return either name.
        ''' </summary>
        addressBook = AddressBookPreferences
        Task = TaskPreferences
    End Enum
End Namespace
