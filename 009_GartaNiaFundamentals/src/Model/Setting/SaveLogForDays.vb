' Gives log retention choices as day counts; Always is 36500, a hundred 365-day years.
Namespace Model.Setting
    Public Enum SaveLogForDays As Integer
        OneMonth = 30
        ThreeMonths = 91
        SixMonths = 182
        OneYear = 365
        TwoYears = 730
        ThreeYears = 1096
        FourYears = 1461
        FiveYears = 1826
        Always = 36500
    End Enum
End Namespace
