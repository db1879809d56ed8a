''' <summary>
''' Where a document stands on OneDrive, as OneDriveItem.OneDriveStatus shows it. A new item
''' starts at Unknown (-1) until a caller has looked the document up.
''' </summary>
Public Enum OneDriveDocumentStatus
    Unknown = -1
End Enum

''' <summary>
''' Whether a document on OneDrive is being edited, as OneDriveItem.OneDriveDocumentEditingStatus
''' shows it. A new item starts at NotEdited (0).
''' </summary>
Public Enum OneDriveDocumentEditingStatus
    NotEdited = 0
End Enum
