Namespace Client.UserInterface
Public Enum PictureExplorerDisplayIconType
    ''' <summary>
    ''' None is -1 so that zero, the default, means MediumIcons.
    ''' </summary>
    None = -1
    MediumIcons = 0
    LargeIcons = 1
    Filmstrip = 2
    ' Further members that callers use, numbered after the last value in order of first use.
    Medium = MediumIcons
    Large = LargeIcons
End Enum
End Namespace
