' Names three attachment formats, document, image and video, numbered from zero.
Namespace Model.Web
    Public Enum WebCommentAttachmentFormatType As Integer
        Document = 0
        Image = 1
        Video = 2
    End Enum
End Namespace
