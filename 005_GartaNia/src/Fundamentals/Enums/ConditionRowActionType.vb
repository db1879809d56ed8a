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
        MoveFieldVisibility = 4
        ChangeMandatory = 5
        GetFieldValue = 6
        ChangeMandatoryProperty = 7
        ChangeVisibleProperty = 8
    End Enum
End Namespace
