' Members of the client's application object that its windows read through My.Application,
' written from those callers: the shared application state lives in Common.MyApplication.
Namespace My

    Partial Friend Class MyApplication

        ''' <summary>The licence of the installation (read from the server's licence key).</summary>
        Public ReadOnly Property License As Fundamentals.Model.License.License
            Get
                Return Common.MyApplication.License
            End Get
        End Property

        ''' <summary>Validates the logged user's document store (as Common.MyApplication.ValidateDocumentStore).</summary>
        Public Function ValidateDocumentStore() As Boolean
            Return Common.MyApplication.ValidateDocumentStore()
        End Function

        ''' <summary>The tree node (and its path element) a pending navigation goes on to; Nothing when none is pending.</summary>
        Public Shared Property NextNode As DevComponents.AdvTree.Node

        ''' <summary>
        ''' The explorer manager of the client, typed (Common.MyApplication keeps it as Object since
        ''' its class lives in the client); setting it sets Common.MyApplication.ExplorerManager.
        ''' </summary>
        Public Shared Property ExplorerManager As ClientServices.ExplorerManager
            Get
                Return TryCast(Common.MyApplication.ExplorerManager, ClientServices.ExplorerManager)
            End Get
            Set(value As ClientServices.ExplorerManager)
                Common.MyApplication.ExplorerManager = value
            End Set
        End Property
        Public Shared Property NextPathElement As Fundamentals.Model.Nodes.NodeBase

        ''' <summary>Drops the permissions loaded so far, so that they are read anew for the user.</summary>
        Public Shared Sub PermissionStart()
            Common.PermissionCashe.ClearCashe()
        End Sub

        ''' <summary>Empties the client's temporary folder of the home directory (at shut-down).</summary>
        Private Sub ClearHomeDirectory()
            ClearDirectories()
        End Sub

        ''' <summary>Empties the read-only copies the client made for the Office add-ins.</summary>
        Private Sub ClearAppDataAddinReadOnly()
            ClearDirectory(Fundamentals.Functions.IO.Path.GetAppDataAddInReadOnlyFolder(Common.MyApplication.GartaNiaInstanceName))
        End Sub

        ''' <summary>
        ''' Removes, in the background, the empty folders left in the checked-out folder of the
        ''' user's home directory (the documents in it stay).
        ''' </summary>
        Private Sub ClearHomeDirectoryCheckOutFolderAsync()
            Dim user As Fundamentals.Model.Users.User = If(Provider Is Nothing, Nothing, Provider.CurrentUser)
            If user Is Nothing OrElse String.IsNullOrEmpty(user.RealHomeDirectory) Then Return
            Dim folder As String = Fundamentals.Functions.IO.Path.GartaNiaCheckedOut(user)
            Task.Run(Sub()
                         If Not IO.Directory.Exists(folder) Then Return
                         For Each directoryPath As String In IO.Directory.GetDirectories(folder)
                             Try
                                 If IO.Directory.GetFileSystemEntries(directoryPath).Length = 0 Then IO.Directory.Delete(directoryPath)
                             Catch ex As IO.IOException
                             Catch ex As UnauthorizedAccessException
                             End Try
                         Next
                     End Sub)
        End Sub

        ''' <summary>Keeps the account of this successful start as the last used login (offered by the next login).</summary>
        Private Sub SaveSuccessfulStartupPreferences()
            If Provider Is Nothing OrElse Provider.CurrentUser Is Nothing Then Return
            If LastUsedLoginInfo Is Nothing Then LastUsedLoginInfo = Fundamentals.Model.LoginInfo.Create()
            LastUsedLoginInfo.LastUsedLogin = Provider.CurrentUser.Account
        End Sub

        ''' <summary>With /debug on the command line, the start trace is written at once (not buffered).</summary>
        Private Sub DebugCheckNeedExecDebugMethods()
            If ExistsInCommandLineKey(CommandLineKeys.DebugMode, Nothing) Then Trace.AutoFlush = True
        End Sub

    End Class

End Namespace
