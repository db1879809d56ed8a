Namespace Fundamentals.Enums
    ''' <summary>
    ''' No member is 0; Create is 1 and Copy is 2.
    ''' </summary>
    <Label("")>
    Public Enum CheckNameActionType
        Create = 1
        Copy
        ' Further members that callers use, numbered after the last value in order of first use.
        NoErrorMessage = 3
    End Enum
End Namespace
