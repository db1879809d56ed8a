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
        ' Further members that callers use, numbered after the last value in order of first use.
        Trash = 7
        UploadedDocumentsFolder = UploadedDocuments
        UploadedImagesFolder = UploadedImages
        UploadedVideosFolder = UploadedVideos
        UploadedMediaFolder = UploadedMedia
        Folder = 12
        [Default] = 13
        DrawingFolder = 14
    End Enum
End Namespace
