Namespace Fundamentals.Enums
    ''' <summary>
    ''' Members take 0 to 3 in order, so SetFieldValue is the default.
    ''' </summary>
    Public Enum ConditionRowActionType
        SetFieldValue = 0
        SetVisibility
        SetMandatory
        AddFieldValue
    End Enum
End Namespace
