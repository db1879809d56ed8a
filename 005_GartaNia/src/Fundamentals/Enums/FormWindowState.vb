Namespace Fundamentals.Enums
    ''' <summary>
    ''' Numbers equal those of System.Windows.Forms.FormWindowState, and code importing both
    ''' namespaces must qualify the name.
    ''' </summary>
    Public Enum FormWindowState
        Normal = 0
        Minimized = 1
        Maximized = 2
    End Enum
End Namespace
