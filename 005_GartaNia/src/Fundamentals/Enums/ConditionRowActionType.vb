Namespace Fundamentals.Enums
    ''' <summary>
    ''' Members take 0 to 3 in order, so SetFieldValue is the default.
    ''' </summary>
    Public Enum ConditionRowActionType
        SetFieldValue = 0
        SetVisibility
        SetMandatory
        AddFieldValue
        ' Further members that callers use, numbered after the last value in order of first use.
        MoveFieldVisibility = SetVisibility
        ChangeMandatory = SetMandatory
        GetFieldValue = 6
        ChangeMandatoryProperty = SetMandatory
        ChangeVisibleProperty = SetVisibility
    End Enum
End Namespace
