' More members of the client's shared classes that the client's (008) main window uses, written
' from those callers.

Namespace Global.GartaNia.Client.App
    Partial Public Class RunningProcess
        ''' <summary>True while this action's progress window is shown.</summary>
        Public ReadOnly Property IsProgressRunning As Boolean
            Get
                Return IsRunning
            End Get
        End Property

        ''' <summary>Closes this action's progress window (when it is shown).</summary>
        Public Sub EndProgress()
            EndIfProgressRunning()
        End Sub
    End Class
End Namespace

Namespace Global.GartaNia.Client
    Partial Public Class GartaNiaRibbonButton
        ''' <summary>True while a focus handler of a ribbon button runs (the debug trace of the focus changes).</summary>
        Public Shared Property DebugGotLostFocusHandlerExecuting As Boolean

        ''' <summary>Whether the button opens its sub items when the mouse rests on it.</summary>
        Public Property AutoExpand As Boolean
    End Class
End Namespace

Namespace Global.GartaNia.Client.Icons
    Partial Public Class DocumentImageParams
        ''' <summary>What the document icon also shows: attachments, a link, letter merge roles, ...</summary>
        Public Property HasAttachment As Boolean
        Public Property Link As String
        Public Property LinkType As Global.GartaNia.Fundamentals.Enums.LinkType
        Public Property IsLetterMergeDocument As Boolean
        Public Property IsLetterMergeSource As Boolean
        Public Property UseAsSource As Boolean
        Public Property OutlookItemKind As Global.GartaNia.Fundamentals.Enums.OutlookItemKind
    End Class
End Namespace

Namespace Global.GartaNia.Client.ActionModel
    Partial Public Class FileAction
        ''' <summary>The file the job works on when the caller has it loaded already.</summary>
        Public Property CurrentFile As Global.GartaNia.Fundamentals.Model.File
    End Class

    Partial Public Class FileFolderAction
        ''' <summary>For a job on a file folder: whether it holds sub folders.</summary>
        Public Property HasChildFolders As Boolean
    End Class
End Namespace
