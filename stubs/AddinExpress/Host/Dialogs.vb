' The person at the host example's screen: the add-in's modal forms (shown on the host's thread or on
' the add-in's own threads) would wait for someone to answer them. This watcher prints each form the
' add-in opens, with its texts, and answers it through the form's own controls as a person would: the
' login form gets the account and password given with --login and its OK button is clicked; any other
' form (a message, an error) is closed with its accept button, else its cancel button, else closed.
' Office and the add-in framework would not do this; the example says so in its output.

Module Dialogs

    Private ReadOnly _Seen As New HashSet(Of Form)
    Private _Account As String
    Private _Password As String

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
                    Console.WriteLine("  (the form " & form.GetType().Name & " could not be answered: " & ex.Message & ")")
                End Try
            Next
        End While
    End Sub

    Private Sub Answer(ByVal form As Form)
        Dim texts As IEnumerable(Of String) = AllControls(form).Where(Function(c) TypeOf c Is Label OrElse TypeOf c Is TextBoxBase AndAlso CType(c, TextBoxBase).ReadOnly).
                                              Select(Function(c) c.Text.Trim()).Where(Function(t) t.Length > 0).ToList()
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
        CloseForm(form)
    End Sub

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
