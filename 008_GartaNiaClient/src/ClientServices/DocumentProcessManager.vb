' Forwards a letter merge of a main file and a source file to LetterMerge, so callers can reach it
' through IDocumentProcessManager.
Imports GartaNia.Client.ClientInterfaces
Imports GartaNia.Office2007merge

Namespace ClientServices
    Public Class DocumentProcessManager
        Implements IDocumentProcessManager

        Sub PerformLetterMerge(ByVal mainFileName As String, ByVal sourceFileName As String) Implements IDocumentProcessManager.PerformLetterMerge
            LetterMerge.PerformLetterMerge(mainFileName, sourceFileName)
        End Sub

    End Class
End Namespace
