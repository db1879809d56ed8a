' Example of part 040: opens the shared task dialog (GartaNiaTaskDialog) on three made-up
' choices; a timer presses the second after a second and the chosen MsgBoxForm.Jobs member is
' printed ("Result: Read").
' Run: dotnet build ShowTaskDialog.vbproj && xvfb-run -a mono bin/Debug/ShowTaskDialog.exe

Module Program
    Sub Main()
        Dim dialog As New GartaNiaTaskDialog() With {.Title = "GartaNia", .Header = "Open document", .Text = "You may not edit this document. What would you like to do?"}
        dialog.SetCommandButtons(New List(Of GartaNiaTaskDialog.DialogButton) From {
            New GartaNiaTaskDialog.DialogButton With {.MainText = "Edit", .SubText = "Check the document out", .ExecutionTag = MsgBoxForm.Jobs.Edit.ToString()},
            New GartaNiaTaskDialog.DialogButton With {.MainText = "Read", .SubText = "Open it read-only", .ExecutionTag = MsgBoxForm.Jobs.Read.ToString()},
            New GartaNiaTaskDialog.DialogButton With {.MainText = "Cancel", .SubText = "Do nothing", .ExecutionTag = MsgBoxForm.Jobs.Cancel.ToString()}})
        Dim timer As New Timer() With {.Interval = 1000}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Dim form As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                                   Dim buttons = form.Controls(0).Controls.OfType(Of Button)().ToList()
                                   Console.WriteLine("Dialog '" & form.Text & "' shows " & buttons.Count & " buttons")
                                   buttons(1).PerformClick()
                               End Sub
        timer.Start()
        Console.WriteLine("Result: " & dialog.ShowTaskDialogAndReturnResult().ToString())
    End Sub
End Module
