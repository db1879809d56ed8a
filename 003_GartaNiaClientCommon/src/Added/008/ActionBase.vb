' The base of the client's actions (the file, folder, document, contact ... jobs), written from
' its callers in 003 and the client (008): the node the job runs on, who started it and where.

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

        ''' <summary>Runs the job (as New Action(Me).Execute does).</summary>
        Public Function Execute() As System.Windows.Forms.DialogResult
            Return ExecuteJob()
        End Function

        ''' <summary>Runs the job; an action without a job of its own does nothing (Cancel).</summary>
        Protected Friend Overridable Function ExecuteJob() As System.Windows.Forms.DialogResult
            Return System.Windows.Forms.DialogResult.Cancel
        End Function
    End Class
End Namespace
