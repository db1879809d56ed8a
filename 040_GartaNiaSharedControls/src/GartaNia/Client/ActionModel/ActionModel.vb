' The base of the client's actions (the file, folder, document, contact ... jobs), written from
' its callers in 003 and the client (008): the node the job runs on, who started it and where; and
' the action runner with the kinds of starter (Action.OpenerType), which 040's ExecuteSql dialog names.

Namespace Global.GartaNia.Client.ActionModel
    ''' <summary>
    ''' A job the user starts on a node (Job on Id/Type under ParentId/ParentType), with the tree
    ''' and the explorer it was started from. New Action(item).Execute runs the job of item and
    ''' leaves the id of what it made in item.ActionId.
    ''' </summary>
    Public Class ActionBase
        Public Property Job As Global.GartaNia.Fundamentals.Enums.Job
        Public Property Id As Integer
        Public Property Type As Global.GartaNia.Fundamentals.Enums.NodeType
        Public Property Name As String
        Public Property Title As String
        Public Property ParentId As Integer
        Public Property ParentType As Global.GartaNia.Fundamentals.Enums.NodeType
        Public Property ActionId As Integer

        ''' <summary>Who started the job.</summary>
        Public Property OpenerType As Action.OpenerType

        ''' <summary>The tree the job was started from (refreshed after the job), if any.</summary>
        Public Property Tree As System.Windows.Forms.Control

        ''' <summary>The explorer the job was started from (refreshed after the job), if any.</summary>
        Public Property Explorer As System.Windows.Forms.Control

        ''' <summary>The control or window that started the job, if any.</summary>
        Public Property Sender As Object

        ''' <summary>A value the caller hands to the job (a menu command, a version kind ...).</summary>
        Public Property UserDefinedTag As String

        Public Property HasShortcut As Boolean
        Public Property IsShortcut As Boolean
        Public Property CurrentShortcutId As Integer
        Public Property ShortcutParentTableId As Integer
        Public Property ShortcutParentContactId As Integer
        Public Property CertifiedBySigning As Boolean

        ''' <summary>True when the caller has checked the permission already.</summary>
        Public Property SkipPermissionCheck As Boolean

        ''' <summary>The window or control the job was started for (the owner of its dialogs), if any.</summary>
        Public Property Owner As Object

        ''' <summary>Values the caller hands to the job by name (e.g. the icons of a file).</summary>
        Public Property Params As Dictionary(Of String, String)

        ''' <summary>A value the caller hands to the job (e.g. the chosen version and whether it is the latest).</summary>
        Public Property Value As Object

        ''' <summary>For a job on a file folder: whether the folder holds documents, and its kind.</summary>
        Public Property HasChildDocuments As Boolean
        Public Property FolderType As Global.GartaNia.Fundamentals.Model.FileFolder.FolderTypes

        ''' <summary>
        ''' Set while a document's properties form must be opened again (after it closed to apply a
        ''' change); the opener shows the form again and clears it (the Office add-in).
        ''' </summary>
        Public Shared Property TempIsNeedToReopenProperties As Boolean

        ''' <summary>Runs the job (as New Action(Me).Execute does).</summary>
        Public Function Execute() As System.Windows.Forms.DialogResult
            Return ExecuteJob()
        End Function

        ''' <summary>Runs the job; an action without a job of its own does nothing (Cancel).</summary>
        Protected Friend Overridable Function ExecuteJob() As System.Windows.Forms.DialogResult
            Return System.Windows.Forms.DialogResult.Cancel
        End Function
    End Class

    ''' <summary>
    ''' Runs an action (ActionBase): New Action(item).Execute runs the job of item and leaves the
    ''' id of what it made in item.ActionId.
    ''' </summary>
    Partial Public Class Action
        Public Enum ActionType
            None = 0
            Create
            Edit
            Delete
        End Enum

        ''' <summary>
        ''' Who started a job. Names that callers use for the same starter are other names of the
        ''' same value (listed before the main name).
        ''' </summary>
        Public Enum OpenerType
            UnDefined = 0 ' another name of None
            unknown = 0 ' another name of None
            [Default] = 0 ' another name of None
            [Nothing] = 0 ' another name of None
            None = 0
            GUI
            User
            Tree
            TreeView
            GartaniaTreeView
            FromTree
            OUTree
            Node
            NodeSelector
            Explorer
            GartaNiaExplorer
            MainExplorer
            ExplorerListView
            Grid
            List
            OUItem
            OU
            OUBrowser
            PictureExplorer
            ContactTree
            ContactGroupExplorer
            ContextMenu
            Menu
            MenuItem
            Ribbon
            RibbonButton
            ToolBar
            Panel
            Dashboard
            Desktop
            AlertForm
            DocumentOpener
            Other
            [Object]
        End Enum

        Private ReadOnly _Item As ActionBase

        Public Sub New()
        End Sub

        Public Sub New(item As ActionBase)
            _Item = item
        End Sub

        ''' <summary>Runs the job of the item this action was made for; Cancel when there is none.</summary>
        Public Function Execute() As System.Windows.Forms.DialogResult
            If _Item Is Nothing Then Return System.Windows.Forms.DialogResult.Cancel
            Return _Item.ExecuteJob()
        End Function

        Private Declare Auto Function SetForegroundWindow Lib "user32.dll" (hWnd As IntPtr) As Boolean

        ''' <summary>Brings the main window of a running Outlook to the front (nothing when Outlook does not run).</summary>
        Public Shared Sub SetOutlookInForeground()
            Try
                For Each process As System.Diagnostics.Process In System.Diagnostics.Process.GetProcessesByName("OUTLOOK")
                    If process.MainWindowHandle <> IntPtr.Zero Then
                        SetForegroundWindow(process.MainWindowHandle)
                        Exit For
                    End If
                Next
            Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is System.ComponentModel.Win32Exception
            End Try
        End Sub
    End Class
End Namespace
