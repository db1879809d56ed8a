Imports System.Runtime.CompilerServices

Namespace Functions
    ''' <summary>
    ''' Byte counts as readable text (DocumentContent's progress text calls it on Long values); the
    ''' text is that of Functions.String.FileSizeToString.
    ''' </summary>
    Public Module FileSizeExtensions

        <Extension()>
        Public Function FileSizeToString(ByVal bytes As Long) As String
            Return Functions.String.FileSizeToString(CDbl(bytes))
        End Function

    End Module
End Namespace
