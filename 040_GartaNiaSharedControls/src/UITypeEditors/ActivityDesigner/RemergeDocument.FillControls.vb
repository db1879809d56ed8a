Namespace UITypeEditors.ActivityDesigner
    Partial Public Class RemergeDocument
        ''' <summary>
        ''' Fills the action list with one translated entry per RemergeDocumentActionType, which
        ''' the combo shows by Name and selects by Value.
        ''' </summary>
        Private Sub FillControls()
            Me.DocumentActionComboBox.DataSource = ActionTypeWrapper.GenerateList()
        End Sub
    End Class
End Namespace
