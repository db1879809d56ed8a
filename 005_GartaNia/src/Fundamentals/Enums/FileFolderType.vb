Namespace Fundamentals.Enums
    ''' <summary>
    ''' No member has 2; UploadedDocuments starts at 3.
    ''' </summary>
    Public Enum FileFolderType
        GartaNiaFolder = 0
        StreamFolder = 1
        UploadedDocuments = 3
        UploadedImages = 4
        UploadedVideos = 5
        UploadedMedia = 6
    End Enum
End Namespace
