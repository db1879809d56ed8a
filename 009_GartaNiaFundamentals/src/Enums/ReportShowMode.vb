Namespace Enums
    ''' <summary>
    ''' When a report is shown; written from the members its callers name.
    ''' </summary>
    Public Enum ReportShowMode
        ShowDependsOnParameterizing = 0
    End Enum
End Namespace
