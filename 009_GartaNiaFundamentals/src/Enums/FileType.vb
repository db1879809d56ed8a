' File type codes: Unknown is 0 and the known kinds run from 1 to 28 without gaps, so each kind's
' number is its position in the list.
Namespace Enums
Public Enum FileType
    Unknown = 0
    Word = 1
    Excel = 2
    PowerPoint = 3
    Msg = 4
    Visio = 5
    Project = 6
    PDF = 7
    Xml = 8
    Txt = 9
    Html = 10
    DocX = 11
    XlsX = 12
    PptX = 13
    Image = 14
    Archive = 15
    MindManager = 16
    AdobeInDesignDocument = 17
    Photoshop = 18
    AutoCad = 19
    VCard = 20
    Video = 21
    WordPerfect = 22
    Native = 23
    NVSupportParticipantFile = 24
    OneNote = 25
    Sound = 26
    TelericReporting = 27
    MindMaple = 28
End Enum
End Namespace
