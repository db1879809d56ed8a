' Lists forms in a picker dialog and hands the chosen one back through the Form property. The
' constructor adds one row per form and keeps the form in that row's Tag. OK or a double-click
' copies the selected row's Tag into Form and closes the dialog with OK. Button and column
' captions are set on Load.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Enums.Designer

Namespace Workflow
Public Class FormDesignSelectionList

    Property FormList As GartaNiaObjectList(Of Form)

    Property Form As Form

    Public Sub New(caption As String, formList As GartaNiaObjectList(Of Form), Optional withEmptyRow As Boolean = False)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.Text = caption

        _FormList = formList
        If formList IsNot Nothing Then
            ' The blank row has no Tag, so choosing it returns OK with Form left as Nothing; it is
            ' added only when formList is not Nothing.
            If withEmptyRow Then
                FormListView.Items.Add(New ListViewItem())
            End If
            For Each metaForm As Form In _FormList
                Dim item As New ListViewItem
                ' Person and Company forms get their translated type word in parentheses after the
                ' label; all other types show the label alone.
                If metaForm.Type = FormType.Person Then
                    item.Text = Fundamentals.Label.GetLabel(metaForm.TranslatedLabel, My.Application.Provider) & " (" & Fundamentals.Label.GetLabel("@general_person", My.Application.Provider) & ")"
                ElseIf metaForm.Type = FormType.Company Then
                    item.Text = Fundamentals.Label.GetLabel(metaForm.TranslatedLabel, My.Application.Provider) & " (" & Fundamentals.Label.GetLabel("@general_company", My.Application.Provider) & ")"
                Else
                    item.Text = Fundamentals.Label.GetLabel(metaForm.TranslatedLabel, My.Application.Provider)
                End If
                item.Tag = metaForm
                Me.FormListView.Items.Add(item)
            Next
        End If
    End Sub

    Private Sub RenderLabels()
        Me.OKButton.Text = Fundamentals.Label.GetLabel("@general_ok")
        Me.CancelButtonX.Text = Fundamentals.Label.GetLabel("@general_cancel")
        Me.NameColumn.Text = Fundamentals.Label.GetLabel("@Workflow_FormLabel")
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles FormListView.DoubleClick,
                                                                       OKButton.Click
        ' With no row selected the click does nothing and the dialog stays open.
        If FormListView.SelectedItems.Count > 0 Then
            _Form = FormListView.SelectedItems(0).Tag
            Me.DialogResult = DialogResult.OK
        End If

    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButtonX.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub FormDesignSelectionList_Load(sender As Object, e As EventArgs) Handles Me.Load
        RenderLabels()
    End Sub
End Class
End Namespace
