' Keeps one shared list of wildcard file-name masks, which the inline comments group into
' archives, images, video, music, help files, DWF drawings and newer Office formats. The class
' holds no instance state, and its constructor does nothing.
Namespace Model.GeneralZIP
Public Class ZipData
    ''' <summary>
    ''' This is a public shared array, so it exists once per application domain, and any caller's
    ''' change to an element is seen by all.
    ''' </summary>
    Public Shared ZipNoCompressionMasks() As String = {
        "*.zip", ' Compressed files
        "*.gz",
        "*.tgz",
        "*.rar",
        "*.7z",
        "*.bz2",
        "*.cab",
        "*.jar",
        "*.jpg", ' Images
        "*.jpeg",
        "*.png",
        "*.gif",
        "*.mp4", ' Video
        "*.mov",
        "*.avi",
        "*.mpeg",
        "*.mkv",
        "*.mpg",
        "*.3gp",
        "*.wmv",
        "*.mp3", ' Music
        "*.m4a",
        "*.ogg",
        "*.wma",
        "*.chm", ' Known Microsoft compressed sources
        "*.dwf", ' Autodesk DWF:s
        "*.dwfx",
        "*.docx", ' Newer MS Office formates
        "*.docm",
        "*.dotx",
        "*.dotm",
        "*.xlsx",
        "*.xslx",
        "*.xlsm",
        "*.xltx",
        "*.xltm",
        "*.xlsb",
        "*.xlam",
        "*.pptx",
        "*.pptm",
        "*.potx",
        "*.potm",
        "*.ppam",
        "*.ppsx",
        "*.ppsm"
    }

    Public Sub New()

    End Sub

End Class

End Namespace
