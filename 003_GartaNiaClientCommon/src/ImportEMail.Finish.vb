' The e-mail import wizard's second page and its Finish: no piece loaded the second page when it
' is shown (IsSecondPageLoaded is declared and never set) nor joined the wizard's Finish button to
' the step that archives the mails (ArchiveStepSelected, ImportEMail.ArchiveStep.vb).

Partial Public Class ImportEMail

    ''' <summary>
    ''' Finish on the last page archives the mails, their attachments and composed PDFs into the
    ''' checked locations.
    ''' </summary>
    Private Sub ImportEMail_JoinFinish(sender As Object, e As EventArgs) Handles Me.Load
        AddHandler MainWizard.FinishButtonControl.Click, Sub(s, a) ArchiveStepSelected()
    End Sub

    ''' <summary>
    ''' The first time the second page shows, it gets the document types; choosing the type binds
    ''' the mails and their attachments to the page's grids (FillDocumentTypes, FillDocument).
    ''' </summary>
    Private Sub WizardPage2_VisibleChanged(sender As Object, e As EventArgs) Handles WizardPage2.VisibleChanged
        If Not WizardPage2.Visible OrElse IsSecondPageLoaded Then Return
        IsSecondPageLoaded = True
        FillDocumentTypes()
    End Sub

End Class
