Namespace Enums

    ''' <summary>
    ''' Which tree nodes a log entry covers. Only Include is named by a caller (the report log
    ''' entry, where it stands in the file id place, so it keeps the value of no file: 0).
    ''' </summary>
    Public Enum TreeNodeCollectionType
        Include = 0
    End Enum

End Namespace
