Namespace Fundamentals.Enums
    ''' <summary>
    ''' No member is 0. DocumentAsPdf takes 4 and, unlike the others, has no Label.
    ''' </summary>
    Public Enum AttachmentType
        <Label("@General_Document")> Document = 1
        <Label("@General_DNOLink")> DnoLink = 2
        <Label("@General_URLToDocument")> DocumentUrl = 3
        DocumentAsPdf
    End Enum
End Namespace
