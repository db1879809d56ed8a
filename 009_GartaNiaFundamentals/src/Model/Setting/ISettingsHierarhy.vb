' Declares what a settings-hierarchy node offers: a total setting count, a count filtered by
' license and setting action, pruning of empty subitems, and a list of child setting enums.
Imports GartaNia.Fundamentals.Model.License
Imports GartaNia.Fundamentals.Model.License.SettingLicenseDependence

Namespace Model.Setting
    Public Interface ISettingsHierarhy
        Function CountOfSettings(
        ) As Int32
        Function CountOfSettingsByActionOfSetting(
            ByVal license As License.License,
            ByVal actionOfSetting As ActionOfSetting
        ) As Int32

        Sub RemoveEmptySubitems(
        )

        Function GetListChildSettingEnums() As List (Of SettingEnum)
    End Interface
End Namespace
