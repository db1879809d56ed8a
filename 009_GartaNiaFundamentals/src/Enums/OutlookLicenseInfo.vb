Namespace Enums
    ''' <summary>
    ''' Licence state of the Outlook add-in as cached for offline use. Only the unset value is named
    ''' by a caller.
    ''' </summary>
    Public Enum OutlookLicenseInfo
        Unknown = 0
    End Enum
End Namespace
