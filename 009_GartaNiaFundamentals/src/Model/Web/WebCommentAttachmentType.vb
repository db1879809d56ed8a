' Numbers comment attachment kinds 0 to 5; referencing Attachment fails to compile, while
' ImageFromFileExplorer only warns.
Namespace Model.Web
    Public Enum WebCommentAttachmentType As Integer
        <Obsolete("", False)>
        ImageFromFileExplorer = 0

        EmbeddedImage = 1

        <Obsolete("", True)>
        Attachment = 2

        GartaniaObject = 3

        UploadedFileDraft = 4

        ChunkUploadedFileDraft = 5
    End Enum
End Namespace
