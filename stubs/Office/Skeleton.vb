Namespace Microsoft.Office.Interop.Outlook
    Public Class ApplicationClass
    End Class
End Namespace
Namespace Microsoft.Office.Interop.Word
    Public Class ApplicationClass
    End Class
End Namespace
Namespace Microsoft.Office.Interop.Excel
    Public Class ApplicationClass
    End Class
End Namespace
Namespace Microsoft.Office.Interop.PowerPoint
    Public Class ApplicationClass
    End Class
End Namespace
Namespace Microsoft.Office.Interop.MSProject
    Public Class ApplicationClass
    End Class
End Namespace
Namespace Microsoft.Office.Interop.Visio
    Public Class ApplicationClass
    End Class
End Namespace
Namespace Microsoft.Office.Core
    Public Class Dummy
    End Class
End Namespace
