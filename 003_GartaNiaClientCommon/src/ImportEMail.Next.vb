' Leaving the e-mail import wizard's first page (the location tree) with Next: the checks of the
' checked locations (IsAnyCheckedFileLocked, CanCreateDocumentsInFile) were joined to nothing.

Partial Public Class ImportEMail

    ''' <summary>
    ''' Next from the location page stays on it, with a message, while a checked file is locked or
    ''' no documents can be created in the checked locations.
    ''' </summary>
    Private Sub MainWizard_WizardPageChanging(sender As Object, e As DevComponents.DotNetBar.WizardCancelPageChangeEventArgs) Handles MainWizard.WizardPageChanging
        If e.OldPage IsNot WizardPage1 OrElse e.NewPage IsNot WizardPage2 Then Return
        Dim message As String = String.Empty
        If IsAnyCheckedFileLocked(message) Then
            message = message & vbNewLine & GetLabel("@general_filelockedspecifyanother")
        ElseIf CanCreateDocumentsInFile(message) Then
            Return
        End If
        e.Cancel = True
        MsgBox(message, MsgBoxStyle.Exclamation, GetLabel("@general_gartania"))
    End Sub

End Class
