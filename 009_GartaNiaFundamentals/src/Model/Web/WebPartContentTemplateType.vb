' Names five content template kinds, a header and four row types, from one.
Namespace Model.Web
    Public Enum WebPartContentTemplateType As Integer
        Header = 1
        DocumentRow = 2
        FileRow = 3
        UserRow = 4
        WebCommentRow = 5
    End Enum
End Namespace
