Namespace Fundamentals.Enums
    ''' <summary>
    ''' No member is 0. DocumentAsPdf takes 4 and, unlike the others, has no Label.
    ''' </summary>
    Public Enum AttachmentType
        <Label("@General_Document")> Document = 1
        <Label("@General_DNOLink")> DnoLink = 2
        <Label("@General_URLToDocument")> DocumentUrl = 3
        DocumentAsPdf
        ' Further members that callers use, numbered after the last value in order of first use.
        <Label("@General_DNOLink")> Link = DnoLink
        <Label("@General_URLToDocument")> Url = DocumentUrl
        clip = 7
        <Label("@General_URLToDocument")> UrlToDocument = DocumentUrl
        ItemVersion = 9
        Pdf = DocumentAsPdf
    End Enum
End Namespace
