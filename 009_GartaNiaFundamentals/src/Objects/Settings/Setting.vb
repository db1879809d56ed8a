' Abstract setting base with no members, and a binding list holding settings.
Namespace Objects.Settings


Public MustInherit Class Setting

End Class

Public Class SettingList
    Inherits BindingListBase(Of Setting)

End Class

End Namespace
