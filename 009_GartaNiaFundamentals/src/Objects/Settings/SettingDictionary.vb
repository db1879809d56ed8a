' Dictionary mapping each Enums.Settings.SettingType key to one Setting object.
Namespace Objects.Settings


Public Class SettingDictionary
    Inherits DictionaryBase(Of Enums.Settings.SettingType, Setting)

End Class

End Namespace
