' The person at the host example's screen: the add-in's modal forms (shown on the host's thread or on
' the add-in's own threads) would wait for someone to answer them. This watcher prints each form the
' add-in opens, with its texts, and answers it through the form's own controls as a person would: the
' login form gets the account and password given with --login and its OK button is clicked; in a tree
' of GartaNia items the item named with --pick is checked before OK; a wizard
' (the save wizard) is taken through its pages with its Next button and ended with Finish once that
' is enabled, as a person who accepts what the wizard proposes (with --pick, after checking that
' item at the top of the wizard's tree of locations); any other form (a message, an error)
' is closed with its accept button, else its cancel button, else closed.
' Office and the add-in framework would not do this; the example says so in its output.

Module Dialogs

    Private ReadOnly _Seen As New HashSet(Of Form)
    Private _Account As String
    Private _Password As String

    ''' <summary>The name of the item a person checks in a dialog's tree of GartaNia items (--pick), or Nothing.</summary>
    Public Property Pick As String

    ''' <summary>Starts watching; the login form is answered only when account is given.</summary>
    Public Sub Start(ByVal account As String, ByVal password As String)
        _Account = account
        _Password = password
        Dim watcher As New Threading.Thread(AddressOf Watch) With {.IsBackground = True}
        watcher.Start()
    End Sub

    Private Sub Watch()
        While True
            Threading.Thread.Sleep(200)
            Dim forms As List(Of Form)
            Try
                forms = Application.OpenForms.Cast(Of Form)().ToList()
            Catch ex As Exception
                ' The list changed while it was read (a form opened or closed): read it again.
                Continue While
            End Try
            For Each form As Form In forms
                If _Seen.Contains(form) OrElse Not form.Visible OrElse Not form.Modal OrElse Not form.IsHandleCreated Then Continue For
                _Seen.Add(form)
                Try
                    form.Invoke(New Action(Sub() Answer(form)))
                Catch ex As Exception
                    Console.WriteLine("  (the form " & form.GetType().Name & " could not be answered: " & ex.GetBaseException().ToString() & ")")
                End Try
            Next
        End While
    End Sub

    Private Sub Answer(ByVal form As Form)
        Dim tree As TreeView = AllControls(form).OfType(Of TreeView)().FirstOrDefault(Function(t) t.CheckBoxes)
        If tree IsNot Nothing AndAlso Pick IsNot Nothing AndAlso tree.Nodes.Count = 0 Then
            ' The tree is still loading its first level: looked at again a moment later.
            _Seen.Remove(form)
            Return
        End If
        Dim texts As IEnumerable(Of String) = AllControls(form).Where(Function(c) TypeOf c Is Label OrElse TypeOf c Is TextBoxBase AndAlso CType(c, TextBoxBase).ReadOnly).
                                              Select(Function(c) c.Text.Trim()).Where(Function(t) t.Length > 0).ToList()
        ' A list's lines (a test's results) are read as a person reads them.
        texts = texts.Concat(AllControls(form).OfType(Of ListBox)().SelectMany(Function(l) l.Items.Cast(Of Object)().Select(Function(i) l.GetItemText(i))))
        ' The runtime's message box draws its text itself rather than in a label.
        Dim messageField As Reflection.FieldInfo = form.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If messageField IsNot Nothing Then texts = texts.Concat({CStr(messageField.GetValue(form))})
        Console.WriteLine("Dialog " & form.GetType().Name & " """ & form.Text & """: " & String.Join(" | ", texts).Replace(vbCr, " ").Replace(vbLf, " "))
        If form.GetType().Name = "LoginForm" AndAlso _Account IsNot Nothing Then
            Dim boxes As List(Of TextBox) = AllControls(form).OfType(Of TextBox)().ToList()
            Dim passwordBox As TextBox = boxes.FirstOrDefault(Function(b) b.UseSystemPasswordChar OrElse b.PasswordChar <> Chr(0))
            Dim accountBox As TextBox = boxes.FirstOrDefault(Function(b) b IsNot passwordBox)
            If accountBox IsNot Nothing AndAlso passwordBox IsNot Nothing Then
                accountBox.Text = _Account
                passwordBox.Text = _Password
                Console.WriteLine("  the host typed account """ & _Account & """ and its password and clicked OK (a person's answer, not Office's)")
                Dim accept As IButtonControl = form.AcceptButton
                If accept IsNot Nothing Then
                    accept.PerformClick()
                    ' A form that stays open shows why (wrong password, unknown user): it is closed then.
                    If form.Visible AndAlso form.DialogResult = DialogResult.None Then
                        Console.WriteLine("  the login form stayed open: " & String.Join(" | ", AllControls(form).OfType(Of Label)().Select(Function(l) l.Text).Where(Function(t) t.Length > 0)))
                        CloseForm(form)
                    End If
                    Return
                End If
            End If
        End If
        Dim wizard As DevComponents.DotNetBar.Wizard = AllControls(form).OfType(Of DevComponents.DotNetBar.Wizard)().FirstOrDefault()
        If wizard IsNot Nothing Then
            ' The wizard fills its pages while it is shown: it is answered step by step from a
            ' thread of its own, leaving the form's thread free.
            Dim answering As New Threading.Thread(Sub() AnswerWizard(form, wizard)) With {.IsBackground = True}
            answering.Start()
            Return
        End If
        If tree IsNot Nothing AndAlso Pick IsNot Nothing Then
            Dim picked As TreeNode = FindNode(tree.Nodes, Pick)
            If picked IsNot Nothing Then picked.Checked = True
            Console.WriteLine("  the host " & If(picked Is Nothing, "found no", "checked") & " """ & Pick & """ in the tree (a person's answer, not Office's)")
        End If
        CloseForm(form)
    End Sub

    ''' <summary>The node of that name, the tree opened level by level (each level loads as it opens) until it is found.</summary>
    Private Function FindNode(ByVal nodes As TreeNodeCollection, ByVal name As String) As TreeNode
        For Each node As TreeNode In nodes.Cast(Of TreeNode)().ToList()
            If node.Text = name Then Return node
            node.Expand()
            Dim found As TreeNode = FindNode(node.Nodes, name)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Next until the wizard offers Finish (on its last page, or where Next is off), then Finish;
    ''' a wizard that offers neither within a minute is closed with its Cancel button.
    ''' </summary>
    Private Sub AnswerWizard(ByVal form As Form, ByVal wizard As DevComponents.DotNetBar.Wizard)
        Dim deadline As Date = Date.Now.AddMinutes(1)
        Dim finished As Boolean = False
        Dim picked As Boolean = False
        While Date.Now < deadline
            Threading.Thread.Sleep(500)
            Dim done As Boolean = False
            Try
                form.Invoke(New Action(
                    Sub()
                        If Not form.Visible Then
                            done = True
                            Return
                        End If
                        If finished Then Return
                        If Pick IsNot Nothing AndAlso Not picked Then picked = PickInWizard(form)
                        Dim page As Integer = wizard.WizardPages.IndexOf(wizard.SelectedPage)
                        Dim canGoOn As Boolean = wizard.NextButtonControl.Enabled AndAlso wizard.NextButtonControl.Visible AndAlso page < wizard.WizardPages.Count - 1
                        If wizard.FinishButtonControl.Enabled AndAlso Not canGoOn Then
                            Console.WriteLine("  the host clicked """ & wizard.FinishButtonControl.Text & """ on page " & (page + 1) & " of the wizard (a person's answer, not Office's)")
                            finished = True
                            wizard.FinishButtonControl.PerformClick()
                        ElseIf canGoOn Then
                            Console.WriteLine("  the host clicked """ & wizard.NextButtonControl.Text & """ on page " & (page + 1) & " of the wizard")
                            wizard.NextButtonControl.PerformClick()
                        End If
                    End Sub))
            Catch ex As Exception
                ' The form closed between the look and the click.
                done = True
            End Try
            If done Then
                Console.WriteLine("  the wizard " & form.GetType().Name & " closed")
                Return
            End If
        End While
        Console.WriteLine("  the wizard " & If(finished, "stayed open after Finish", "offered no Finish") & " within a minute: it is closed")
        Try
            form.Invoke(New Action(Sub() CloseForm(form)))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>The item named with --pick checked in the wizard's tree of locations once the tree shows it (False while it does not).</summary>
    Private Function PickInWizard(ByVal form As Form) As Boolean
        Dim tree As TreeView = AllControls(form).OfType(Of TreeView)().FirstOrDefault(Function(t) t.CheckBoxes AndAlso t.Visible AndAlso t.Nodes.Count > 0)
        Dim picked As TreeNode = If(tree Is Nothing, Nothing, tree.Nodes.Cast(Of TreeNode)().FirstOrDefault(Function(n) n.Text = Pick))
        If picked Is Nothing Then Return False
        picked.Checked = True
        Console.WriteLine("  the host checked """ & Pick & """ in the wizard's tree (a person's answer, not Office's)")
        Return True
    End Function

    Private Sub CloseForm(ByVal form As Form)
        Dim button As IButtonControl = If(form.AcceptButton, form.CancelButton)
        Console.WriteLine("  the host closed it" & If(button IsNot Nothing, " with its button """ & CType(button, Control).Text & """", ""))
        If button IsNot Nothing Then button.PerformClick()
        If form.Visible Then form.Close()
    End Sub

    Private Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Dim result As New List(Of Control)
        For Each child As Control In parent.Controls
            result.Add(child)
            result.AddRange(AllControls(child))
        Next
        Return result
    End Function

End Module
