' The document jobs, permission cache and login flags that the Office add-in (014/015) calls and
' no file holds. Written from their callers, only the members they use.
Namespace Global.GartaNia.Client.ActionModel
    Partial Public Class FileAction
        ''' <summary>The folder of the offline store of this server instance (under OfflineStorage.OfflineRootPath).</summary>
        Public Shared ReadOnly Property OfflineFolderPath As String
            Get
                ' The folder of this server instance, where OfflineStorage keeps its files too
                ' (email and shared information); the programs' start creates it.
                Return IO.Path.Combine(Global.GartaNia.Fundamentals.Model.Providers.Offline.OfflineStorage.OfflineRootPath, "GartaNia", Global.GartaNia.Fundamentals.Model.Providers.Offline.OfflineStorage.GartaNiaInstanceFromSettings)
            End Get
        End Property
    End Class
End Namespace

Namespace Global.GartaNia.Client
    Partial Public NotInheritable Class CommonDocumentAction
        ''' <summary>Why a document's version could not be shown.</summary>
        Public Enum CantShowDocumentReason
            None
            NoActiveVersion
            NoPermission
        End Enum

        ''' <summary>
        ''' Copies the active (published) version of document to its folder of pathType (and the
        ''' document's CheckOutPath names the copy). False, with reason, when the document has no
        ''' active version or the user may not view it, or when nothing was copied. The other flags
        ''' are taken as the callers pass them; suppressExceptions keeps a server error from being thrown.
        ''' </summary>
        Public Shared Function ShowActiveVersion(document As Global.GartaNia.Fundamentals.Model.Document, provider As Global.GartaNia.Fundamentals.Model.Provider, updateRecentlyUsed As Boolean,
                                                 openDocument As Boolean, progress As Global.GartaNia.Client.App.RunningProcess, showMessages As Boolean,
                                                 ByRef reason As CantShowDocumentReason, isModal As Boolean, isReadOnly As Boolean, suppressExceptions As Boolean,
                                                 pathType As Global.GartaNia.Fundamentals.Model.Document.PathType) As Boolean
            reason = CantShowDocumentReason.None
            If document.ActiveVersion Is Nothing OrElse (document.ActiveVersion.MajorVersion = 0 AndAlso document.ActiveVersion.MinorVersion = 0) Then
                reason = CantShowDocumentReason.NoActiveVersion
                Return False
            End If
            If Not CommonFunctions.DocumentPermission(document.Id).HasPermission(Global.GartaNia.Fundamentals.Enums.Function.Document_View) Then
                reason = CantShowDocumentReason.NoPermission
                Return False
            End If
            Dim destination As String = IO.Path.Combine(document.HomeDirectoryPath(pathType), CutFileName(document.Title) & document.Extension)
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(destination))
            document.ShowActiveVersion(updateRecentlyUsed, pathType, Nothing, Nothing, destination, suppressExceptions)
            Return Not String.IsNullOrEmpty(document.CheckOutPath) AndAlso IO.File.Exists(document.CheckOutPath)
        End Function

        ''' <summary>
        ''' Copies version of document to destinationPath (its folder of specific draft versions
        ''' when empty); the document's CheckOutPath names the copy. OK when the copy exists.
        ''' </summary>
        Public Shared Function CopySpecificVersion(document As Global.GartaNia.Fundamentals.Model.Document, version As Global.GartaNia.Fundamentals.Model.DocumentVersion, destinationPath As String,
                                                   progress As Global.GartaNia.Client.App.RunningProcess, logAction As Boolean) As System.Windows.Forms.DialogResult
            If document Is Nothing OrElse version Is Nothing Then Return System.Windows.Forms.DialogResult.Cancel
            If String.IsNullOrEmpty(destinationPath) Then
                destinationPath = IO.Path.Combine(document.HomeDirectoryPath(Global.GartaNia.Fundamentals.Model.Document.PathType.SpecificVersionDraft), CutFileName(document.Title) & document.Extension)
            End If
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(destinationPath))
            document.ShowSpecificVersion(version.Id, Nothing, Nothing, destinationPath, logAction)
            If String.IsNullOrEmpty(document.CheckOutPath) OrElse Not IO.File.Exists(document.CheckOutPath) Then
                If Not IO.File.Exists(destinationPath) Then Return System.Windows.Forms.DialogResult.Cancel
                document.CheckOutPath = destinationPath
            End If
            Return System.Windows.Forms.DialogResult.OK
        End Function

        ''' <summary>The file name (without extension) a copy of document is sent under: its title.</summary>
        Public Shared Function ReplaceTitleAccordingSetting(document As Global.GartaNia.Fundamentals.Model.Document, showDocumentTypeVersion As Global.GartaNia.Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion) As String
            Return If(document Is Nothing, String.Empty, CutFileName(document.Title))
        End Function

        Private Shared Function CutFileName(title As String) As String
            Dim name As String = If(title, String.Empty)
            For Each c As Char In IO.Path.GetInvalidFileNameChars()
                name = name.Replace(c, "_"c)
            Next
            Return name
        End Function
    End Class
End Namespace

Namespace Global.GartaNia.Client.Common
    ''' <summary>The permission caches of the client (CommonFunctions): ClearCashe empties them so that permissions are read again.</summary>
    Partial Public NotInheritable Class PermissionCashe
        Private Sub New()
        End Sub

        Public Shared Sub ClearCashe()
            CommonFunctions.ResetDocumentPermission()
            CommonFunctions.ResetFilePermission()
            CommonFunctions.ResetOuPermission()
        End Sub
    End Class
End Namespace

Namespace Global.GartaNia.Client
    Partial Public Class LoginForm
        ''' <summary>Set by the Office add-in when it asks for the login.</summary>
        Public Property IsCallFromAddin As Boolean

        ''' <summary>True when the user closed the form without logging on.</summary>
        Public ReadOnly Property AuthenticationCanceledByUser As Boolean
            Get
                Return DialogResult <> System.Windows.Forms.DialogResult.OK
            End Get
        End Property
    End Class
End Namespace
