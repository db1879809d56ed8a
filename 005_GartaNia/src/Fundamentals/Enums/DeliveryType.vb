Namespace Fundamentals.Enums
    ''' <summary>
    ''' Numbering starts at 1, so an unset value matches no member.
    ''' </summary>
    Public Enum DeliveryType
        PartlyDigital = 1
        Paper = 2
        NotRelevant = 3
        ' Further members that callers use, numbered after the last value in order of first use.
        PartiallyDigital = PartlyDigital
    End Enum
End Namespace
