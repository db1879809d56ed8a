Namespace Fundamentals.Enums
    ''' <summary>
    ''' Numbers equal those of System.Windows.Forms.FormWindowState, and code importing both
    ''' namespaces must qualify the name.
    ''' </summary>
    Public Enum FormWindowState
        Normal = 0
        Minimized = 1
        Maximized = 2
        ' Further members that callers use, numbered after the last value in order of first use.
        Undefined = 3
        _nothing = 4
    End Enum
End Namespace
