' Decides whether a search text can bypass fuzzy matching. Text that parses as an integer, or that
' is recognized as a phone number, skips it in every case. Otherwise the admin-level setting for
' the calling context decides.
Imports GartaNia.Fundamentals.Model

Public Class Search

    Public Enum CalledFrom
        Addin = 0
        ABQuickSearch
    End Enum

    ''' <summary>
    ''' Determines whether fuzzy search can be skiped
    ''' </summary>
    ''' <param name="searchText">text to be searched</param>
    ''' <returns>true, if fuzzy search can be skiped</returns>
    Public Shared Function SkipFuzzinessSearch(searchText As String, calledFromValue As Search.CalledFrom) As Boolean

        Dim numVal As Integer

        If Integer.TryParse(searchText, numVal) Then Return True
        If Gartania.StringHelperFunctions.PhoneNumber.IsPhoneNumber(searchText) Then Return True

        ' Each caller reads its own admin setting and returns True only when that setting equals
        ' 10018. Any other value, or an unlisted caller, falls through to False.
        Select Case calledFromValue
            Case CalledFrom.Addin
                If CInt(GartaNia.Fundamentals.Model.Settings.AllSettings(Setting.SettingEnum.AddInUseFuzzySearchNew).Value.Value(Fundamentals.Model.Setting.TypeSetting.AdminSetting)) = 10018 Then Return True

            Case CalledFrom.ABQuickSearch
                If CInt(GartaNia.Fundamentals.Model.Settings.AllSettings(Setting.SettingEnum.ABQuickSearchuseFuzzySearchNew).Value.Value(Fundamentals.Model.Setting.TypeSetting.AdminSetting)) = 10018 Then Return True
        End Select

        Return False

    End Function

End Class
