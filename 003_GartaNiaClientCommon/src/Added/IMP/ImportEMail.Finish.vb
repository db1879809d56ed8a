' The e-mail import wizard's Finish: no piece joined the wizard's Finish button to the step that
' archives the mails (ArchiveStepSelected, ImportEMail.7.vb).

Partial Public Class ImportEMail

    ''' <summary>
    ''' Finish on the last page archives the mails, their attachments and composed PDFs into the
    ''' checked locations.
    ''' </summary>
    Private Sub ImportEMail_JoinFinish(sender As Object, e As EventArgs) Handles Me.Load
        AddHandler MainWizard.FinishButtonControl.Click, Sub(s, a) ArchiveStepSelected()
    End Sub

End Class
