' Helpers of the client's (008) main window that belong with CommonFunctions, written from their
' callers there: the modifier keys, the debug exceptions, the preview window and the progress
' shown while a context menu job runs.

Namespace Global.GartaNia.Client
    Partial Public NotInheritable Class CommonFunctions

        ''' <summary>Opens the help page helpPath (a web address or a file) in the program the system gives it.</summary>
        Public Shared Sub ShowHelp(helpPath As String)
            If String.IsNullOrEmpty(helpPath) Then Return
            Try
                Process.Start(New ProcessStartInfo(helpPath) With {.UseShellExecute = True})
            Catch ex As Exception When TypeOf ex Is System.ComponentModel.Win32Exception OrElse TypeOf ex Is IO.FileNotFoundException OrElse TypeOf ex Is InvalidOperationException
                Global.GartaNia.Client.Common.MyApplication.MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End Sub

        ''' <summary>The permissions of a tree or grid item (anything with Id and Type, the node type).</summary>
        Private Shared Function ItemPermission(item As Object) As ClientObjects.Permission
            If item Is Nothing Then Return Nothing
            Dim nodeType As Global.GartaNia.Fundamentals.Enums.NodeType = CType(item.Type, Global.GartaNia.Fundamentals.Enums.NodeType)
            Return PermissionOf(Global.GartaNia.Fundamentals.Enums.Convert.NodeTypeToTableId(nodeType, True), CInt(item.Id))
        End Function

        ''' <summary>Whether the user may delete the document item (a tree or grid item).</summary>
        Public Shared Function CheckDocumentDeletePermissions(item As Object) As Boolean
            Dim permission As ClientObjects.Permission = ItemPermission(item)
            Return permission IsNot Nothing AndAlso permission.HasPermission(Global.GartaNia.Fundamentals.Enums.Function.Document_Delete)
        End Function

        ''' <summary>Whether the user may manage the shortcuts of the item (a tree or grid item).</summary>
        Public Shared Function CheckShortCutManagePermissions(item As Object) As Boolean
            Dim permission As ClientObjects.Permission = ItemPermission(item)
            Return permission IsNot Nothing AndAlso permission.HasPermission(Global.GartaNia.Fundamentals.Enums.Function.Manage_Shortcuts)
        End Function

        ''' <summary>Whether the user may manage the shortcuts of the object of the tree node.</summary>
        Public Shared Function CheckSelectedNodeShortCutManagePermissions(node As DevComponents.AdvTree.Node) As Boolean
            Dim model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(node?.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
            If model Is Nothing Then Return False
            Dim permission As ClientObjects.Permission = PermissionOf(Global.GartaNia.Fundamentals.Enums.Convert.NodeTypeToTableId(model.NodeType, True), model.Id)
            Return permission IsNot Nothing AndAlso permission.HasPermission(Global.GartaNia.Fundamentals.Enums.Function.Manage_Shortcuts)
        End Function

        ''' <summary>Whether the user may write to the assignee of a task: only to another user.</summary>
        Public Shared Function CheckAllowSendEmailByTaskNotification(task As Object, assignedUserId As Integer) As Boolean
            Return task IsNot Nothing AndAlso assignedUserId > 0 AndAlso Provider IsNot Nothing AndAlso assignedUserId <> Provider.UserId
        End Function

        ''' <summary>True while the Alt key is held down.</summary>
        Public Shared Function IsAltPressed() As Boolean
            Return (System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Alt) = System.Windows.Forms.Keys.Alt
        End Function

        ''' <summary>True while the Ctrl key is held down.</summary>
        Public Shared Function IsCtrlPressed() As Boolean
            Return (System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Control) = System.Windows.Forms.Keys.Control
        End Function

        ''' <summary>
        ''' Reports an exception that the code caught and goes on after: it is logged for the
        ''' server (when writeToLog) and traced; with showMessage a developer running the client
        ''' under the debugger sees it too (a debug exception is not the user's business).
        ''' </summary>
        Public Shared Sub ThrowDebugException(message As String, Optional writeToLog As Boolean = True, Optional showMessage As Boolean = False, Optional isTryCatched As Boolean = True)
            Trace.WriteLine(message, "GartaNia debug exception")
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
            If writeToLog AndAlso provider IsNot Nothing Then
                Try
                    Global.GartaNia.Fundamentals.Model.Log.LogException.ThrowDebugExceptionFromClient(provider, message, isTryCatched)
                Catch ex As Exception
                    Trace.WriteLine(ex.ToString(), "GartaNia debug exception")
                End Try
            End If
            If showMessage AndAlso Debugger.IsAttached Then
                Global.GartaNia.Client.Common.MyApplication.MsgBox(message, MsgBoxStyle.Exclamation)
            End If
        End Sub

        Public Shared Sub ThrowDebugException(exception As Exception, Optional writeToLog As Boolean = True, Optional showMessage As Boolean = False, Optional isTryCatched As Boolean = True)
            If exception Is Nothing Then Return
            ThrowDebugException(exception.ToString(), writeToLog, showMessage, isTryCatched)
        End Sub

        ''' <summary>The window that previews the document under the mouse, while it is shown.</summary>
        Public Shared Property PreviewForm As System.Windows.Forms.Form

        ''' <summary>Hides the preview window, if one is shown.</summary>
        Public Shared Sub HidePreviewForm()
            If PreviewForm IsNot Nothing AndAlso Not PreviewForm.IsDisposed Then PreviewForm.Hide()
        End Sub

        ''' <summary>Shows the given document in the preview window, if one is shown; a shown preview of another document is hidden.</summary>
        Public Shared Sub UpdatePreviewForm(documentId As Integer)
            If PreviewForm Is Nothing OrElse PreviewForm.IsDisposed OrElse Not PreviewForm.Visible Then Return
            If Not Object.Equals(PreviewForm.Tag, documentId) Then HidePreviewForm()
        End Sub
    End Class
End Namespace

Namespace Global.GartaNia.Client.UserInterface
    ''' <summary>
    ''' The progress shown while a job started from a context menu runs: the wait cursor and a
    ''' small window with what is being done.
    ''' </summary>
    Public NotInheritable Class ContextMenuBuilder
        Private Sub New()
        End Sub

        Private Shared _ProgressForm As System.Windows.Forms.Form
        Private Shared _ProgressLabel As System.Windows.Forms.Label

        Public Shared Sub StartProgress()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            If _ProgressForm Is Nothing OrElse _ProgressForm.IsDisposed Then
                _ProgressLabel = New System.Windows.Forms.Label With {.Dock = System.Windows.Forms.DockStyle.Fill, .TextAlign = System.Drawing.ContentAlignment.MiddleCenter}
                _ProgressForm = New System.Windows.Forms.Form With {.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow, .ShowInTaskbar = False, .TopMost = True,
                                                                    .StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen, .Size = New System.Drawing.Size(320, 90), .ControlBox = False}
                _ProgressForm.Controls.Add(_ProgressLabel)
            End If
            _ProgressForm.Show()
            _ProgressForm.Refresh()
        End Sub

        Public Shared Sub SetProgressText(text As String)
            If _ProgressLabel Is Nothing OrElse _ProgressForm Is Nothing OrElse _ProgressForm.IsDisposed Then Return
            _ProgressLabel.Text = text
            _ProgressForm.Refresh()
        End Sub

        Public Shared Sub EndProgress()
            If _ProgressForm IsNot Nothing AndAlso Not _ProgressForm.IsDisposed Then
                _ProgressForm.Close()
                _ProgressForm.Dispose()
            End If
            _ProgressForm = Nothing
            _ProgressLabel = Nothing
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Sub
    End Class
End Namespace
