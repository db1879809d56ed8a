' Handlers of the e-mail import wizard's events that no piece joined: the development crash link,
' the form's keys (KeyPreview is set) and a double click on the location tree.

Partial Public Class ImportEMail

    ''' <summary>
    ''' The development-only link (hidden unless shown on purpose) crashes the add-in on purpose,
    ''' so that closing Outlook after an add-in failure can be tried: it throws an exception that
    ''' nothing catches.
    ''' </summary>
    Private Sub CrashOutlookLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles CrashOutlookLabel.LinkClicked
        Throw New InvalidOperationException("The Outlook add-in was crashed on purpose from the e-mail import wizard (development only).")
    End Sub

    ''' <summary>
    ''' Enter outside the grids and text boxes goes on as the wizard's enabled button does: Next on
    ''' the first page, Finish on the second.
    ''' </summary>
    Private Sub ImportEMail_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode <> Keys.Enter OrElse e.Modifiers <> Keys.None Then Return
        If TypeOf ActiveControl Is DataGridView OrElse TypeOf ActiveControl Is TextBoxBase OrElse TypeOf ActiveControl Is ComboBox Then Return
        If PressWizardButton() Then e.Handled = True
    End Sub

    ''' <summary>A double click on a location in the tree chooses it and goes on to the next page.</summary>
    Private Sub TreeControl_DoubleClick(sender As Object, e As EventArgs) Handles TreeControl.DoubleClick
        If MainWizard.SelectedPage Is WizardPage1 Then PressWizardButton()
    End Sub

    Private Function PressWizardButton() As Boolean
        If MainWizard.SelectedPage Is WizardPage1 AndAlso WizardPage1.NextButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.True Then
            MainWizard.NextButtonControl.PerformClick()
            Return True
        ElseIf MainWizard.SelectedPage Is WizardPage2 AndAlso WizardPage2.FinishButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.True Then
            MainWizard.FinishButtonControl.PerformClick()
            Return True
        End If
        Return False
    End Function

End Class
