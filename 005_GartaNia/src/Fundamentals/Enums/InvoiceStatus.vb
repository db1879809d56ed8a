' Invoice statuses with fixed numeric values, from Undefined through Posted.
Namespace Fundamentals.Enums
    Public Enum InvoiceStatus
        ''' <summary>
        ''' Zero is the default value, so an unset status reads as Undefined.
        ''' </summary>
        Undefined = 0
        Imported = 1
        Prepared = 2
        UnderApproval = 3
        Approved = 4
        Rejected = 5
        Ready = 6
        Exported = 7
        Posted = 8
    End Enum
End Namespace
