' The button state and clean-up methods the import wizards call and none of their pieces holds,
' written from their names and the buttons they serve.

Partial Public Class ImportWizardTreeControl

    ''' <summary>
    ''' Enables the create and properties buttons for the selected location: OU folders and files
    ''' under an OU or OU folder, folders under a file or folder, properties for files, folders and
    ''' OU folders.
    ''' </summary>
    Private Sub CheckButtons()
        Dim node As Fundamentals.Model.Nodes.NodeBase = SelectedNode
        Dim isOuLevel As Boolean = TypeOf node Is Fundamentals.Model.Nodes.OU OrElse TypeOf node Is Fundamentals.Model.Nodes.OUFolder
        Dim isFileLevel As Boolean = TypeOf node Is Fundamentals.Model.Nodes.File OrElse TypeOf node Is Fundamentals.Model.Nodes.FileFolder
        OuFolderCreateButtonItem.Enabled = isOuLevel
        FileCreateToolStripButton.Enabled = isOuLevel
        NewFolderButtonItem.Enabled = isFileLevel
        FileFolderCreateToolStripButton.Enabled = isFileLevel
        MediaFolderCreateToolStripButton.Enabled = isFileLevel
        EmailFolderCreateToolStripButton.Enabled = isFileLevel
        PropertiesButtonItem.Enabled = isFileLevel OrElse TypeOf node Is Fundamentals.Model.Nodes.OUFolder
    End Sub

    ''' <summary>A double click on a location node is the control's double click (the wizard goes on with it).</summary>
    Private Sub FileLocationTreeView_NodeDoubleClick(sender As Object, e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles FileLocationTreeView.NodeDoubleClick
        OnDoubleClick(EventArgs.Empty)
    End Sub

End Class

Partial Public Class ImportOfficeDocument

    ''' <summary>As ImportWizardTreeControl.CheckButtons, for the ribbon buttons of this wizard.</summary>
    Private Sub CheckRibbonButtons()
        Dim node As Fundamentals.Model.Nodes.NodeBase = SelectedNode
        Dim isOuLevel As Boolean = TypeOf node Is Fundamentals.Model.Nodes.OU OrElse TypeOf node Is Fundamentals.Model.Nodes.OUFolder
        Dim isFileLevel As Boolean = TypeOf node Is Fundamentals.Model.Nodes.File OrElse TypeOf node Is Fundamentals.Model.Nodes.FileFolder
        NewOuFolderBarButton.Enabled = isOuLevel
        NewFileBarButton.Enabled = isOuLevel
        NewFileFolderButton.Enabled = isFileLevel
        PropertiesBarButton.Enabled = isFileLevel OrElse TypeOf node Is Fundamentals.Model.Nodes.OUFolder
    End Sub

End Class

Partial Public Class ImportEMail

    ''' <summary>
    ''' Deletes the attachments this add-in saved into its read-only AppData folder (one folder per
    ''' save); files still in use stay until a later clean-up.
    ''' </summary>
    Private Sub ClearAppDataAddInReadOnly()
        Try
            Dim folder As String = Fundamentals.Functions.IO.Path.GetAppDataAddInReadOnlyFolder(MyApplication.GartaNiaInstanceName)
            If String.IsNullOrEmpty(folder) OrElse Not System.IO.Directory.Exists(folder) Then Return
            For Each subFolder As String In System.IO.Directory.GetDirectories(folder)
                Try
                    System.IO.Directory.Delete(subFolder, True)
                Catch ex As System.IO.IOException
                    Trace.WriteLine("ClearAppDataAddInReadOnly: " & ex.Message)
                Catch ex As UnauthorizedAccessException
                    Trace.WriteLine("ClearAppDataAddInReadOnly: " & ex.Message)
                End Try
            Next
        Catch ex As Exception
            Trace.WriteLine("ClearAppDataAddInReadOnly: " & ex.Message)
        End Try
    End Sub

End Class
