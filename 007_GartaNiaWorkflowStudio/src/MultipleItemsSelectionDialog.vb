' The pick-several-items dialog of the studio (StudioAreaManager, the types a workflow relates
' to), written from its calls: the items as a checked list, shown by the property displayMember.
Public Class MultipleItemsSelectionDialog(Of T)
    Inherits DevComponents.DotNetBar.Office2007Form

    Private ReadOnly ItemsCheckedListBox As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True, .IntegralHeight = False}
    Private ReadOnly ButtonsPanel As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
    Private ReadOnly _Items As New List(Of T)

    Private Sub New(items As IEnumerable(Of T), selectedItems As IEnumerable(Of T), displayMember As String, title As String)
        Me.Text = title
        Me.Icon = Client.Common.MyApplication.GetGartaNiaIcon
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(360, 420)
        Me.ShowInTaskbar = False
        Dim okButton As New Button With {.Text = Fundamentals.Label.GetLabel("@General_OK"), .DialogResult = DialogResult.OK}
        Dim cancelButton As New Button With {.Text = Fundamentals.Label.GetLabel("@General_Cancel"), .DialogResult = DialogResult.Cancel}
        ButtonsPanel.Controls.Add(cancelButton)
        ButtonsPanel.Controls.Add(okButton)
        Me.AcceptButton = okButton
        Me.CancelButton = cancelButton
        Me.Controls.Add(ItemsCheckedListBox)
        Me.Controls.Add(ButtonsPanel)

        Dim selected As New List(Of T)(If(selectedItems, Enumerable.Empty(Of T)()))
        Dim member As Reflection.PropertyInfo = GetType(T).GetProperty(displayMember)
        For Each item As T In If(items, Enumerable.Empty(Of T)())
            _Items.Add(item)
            Dim text As Object = If(member IsNot Nothing, member.GetValue(item, Nothing), item)
            ItemsCheckedListBox.Items.Add(If(text, String.Empty).ToString(), selected.Contains(item))
        Next
    End Sub

    ''' <summary>
    ''' Lets the user check items (selectedItems checked at first); the checked items, or Nothing
    ''' when the dialog is cancelled.
    ''' </summary>
    Public Shared Function Prompt(items As IEnumerable(Of T), selectedItems As IEnumerable(Of T), displayMember As String, title As String) As T()
        Using dialog As New MultipleItemsSelectionDialog(Of T)(items, selectedItems, displayMember, title)
            If dialog.ShowDialog() <> DialogResult.OK Then
                Return Nothing
            End If
            Return dialog.ItemsCheckedListBox.CheckedIndices.Cast(Of Integer)().Select(Function(index) dialog._Items(index)).ToArray()
        End Using
    End Function

End Class
