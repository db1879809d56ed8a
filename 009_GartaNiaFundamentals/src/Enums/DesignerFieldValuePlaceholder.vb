Namespace Enums

    ''' <summary>
    ''' The ids that stand in a picker field's default values for a value found when the form is
    ''' filled. They are the ids of XamlControl.PickerDefaultValue.ValueType: no value, the current
    ''' user and the current user's manager; LoginAtBrginningOfFillingPlaceholder (the user who logs
    ''' in when filling starts) follows them.
    ''' </summary>
    Public Enum DesignerFieldValuePlaceholder
        NoValuePlaceholder = Model.Designer.XamlControl.PickerDefaultValue.ValueType.NotSet
        CurrentUserPlaceholder = Model.Designer.XamlControl.PickerDefaultValue.ValueType.CurrentUser
        ManagerOfCurrentUserPlaceholder = Model.Designer.XamlControl.PickerDefaultValue.ValueType.CurrentUsersManager
        LoginAtBrginningOfFillingPlaceholder = -105
    End Enum

End Namespace
