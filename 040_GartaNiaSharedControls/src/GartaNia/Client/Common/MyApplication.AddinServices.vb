' The members of the client application's shared services that the Office add-in (014/015) calls
' (some of them also called by the client, 008). Written from those callers, only the members they use.
Namespace Global.GartaNia.Client.Common
    Partial Public Class MyApplication

        ''' <summary>A plain message box (no owner window, no help button).</summary>
        Public Shared Function MsgBox_OldStyle(prompt As Object, Optional buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional title As String = Nothing) As MsgBoxResult
            Return MsgBox(prompt, buttons, title)
        End Function

        ''' <summary>As MsgBox_OldStyle.</summary>
        Public Shared Function MsgBox_Old(prompt As Object, Optional buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional title As String = Nothing) As MsgBoxResult
            Return MsgBox_OldStyle(prompt, buttons, title)
        End Function

        ''' <summary>Writes message to the provider's trace file (see Provider.Track).</summary>
        Public Shared Sub Track(message As String)
            Global.GartaNia.Fundamentals.Model.Providers.WebService.Provider.Track(message)
        End Sub

        ''' <summary>The GartaNia instance named by the server address in the settings (kept by OfflineStorage).</summary>
        Public Shared Property GartaNiaInstanceFromSettings As String
            Get
                Return Global.GartaNia.Fundamentals.Model.Providers.Offline.OfflineStorage.GartaNiaInstanceFromSettings
            End Get
            Set(value As String)
                Global.GartaNia.Fundamentals.Model.Providers.Offline.OfflineStorage.GartaNiaInstanceFromSettings = value
            End Set
        End Property

        ''' <summary>The custom web server address read from the settings; empty when none is set.</summary>
        Public Shared Property CustomWebServerUrlFromSettings As String = String.Empty

        ''' <summary>The custom web server in use (the one read from the settings).</summary>
        Public Shared Function GetCurrentCustomWebServer() As String
            Return If(CustomWebServerUrlFromSettings, String.Empty)
        End Function

        ''' <summary>True when the program running is the Office add-in.</summary>
        Public Shared Property IsOfficeAddin As Boolean

        ''' <summary>True when the user logs on with account and password (not as the Windows user).</summary>
        Public Shared Property IsLoginMode As Boolean

        ''' <summary>True once the document store (the user's home directory) has been validated.</summary>
        Public Shared Property IsDirectoryValidated As Boolean

        ''' <summary>True while the GartaNia client program runs on this machine.</summary>
        Public Shared ReadOnly Property IsRunning As Boolean
            Get
                Return Process.GetProcessesByName("GartaNia").Length > 0
            End Get
        End Property

        ''' <summary>The cache folder of this GartaNia instance.</summary>
        Public Shared ReadOnly Property CachePath As String
            Get
                Return IO.Path.Combine(Global.GartaNia.Fundamentals.Model.Provider.CacheFolderPath, Global.GartaNia.GartaNiaEnvironments.GetInstance().InstanceName)
            End Get
        End Property

        ''' <summary>The offline store of the logged user (made by RecreateOfflineProvider).</summary>
        Public Shared Property OfflineProvider As Global.GartaNia.Fundamentals.Model.Providers.Offline.Provider

        ''' <summary>An offline store in offlineFolder, caching in cacheFolder.</summary>
        Public Shared Function CreateOfflineProvider(offlineFolder As IO.DirectoryInfo, cacheFolder As IO.DirectoryInfo) As Global.GartaNia.Fundamentals.Model.Providers.Offline.Provider
            Return Global.GartaNia.Fundamentals.Model.Providers.Offline.Provider.Create(offlineFolder, cacheFolder)
        End Function

        ''' <summary>Makes the offline store again (for the user now logged on).</summary>
        Public Shared Sub RecreateOfflineProvider()
            OfflineProvider = CreateOfflineProvider(New IO.DirectoryInfo(Global.GartaNia.Fundamentals.Model.Providers.Offline.OfflineStorage.OfflineRootPath), New IO.DirectoryInfo(CachePath))
        End Sub

        ''' <summary>
        ''' Puts the logged user's home directory and its read-only and checked-out folders into
        ''' homeDirectories and makes those that are missing. True when all of them exist; False
        ''' without a logged user, without a home directory or when one can't be made.
        ''' </summary>
        Public Shared Function CheckHomeDirectory(homeDirectories As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of String)) As Boolean
            If Provider Is Nothing OrElse Provider.CurrentUser Is Nothing Then Return False
            Dim home As String = Provider.CurrentUser.RealHomeDirectory
            If String.IsNullOrEmpty(home) Then Return False
            homeDirectories.Add(home)
            homeDirectories.Add(Global.GartaNia.Fundamentals.Functions.IO.Path.GartaNiaReadOnly(home))
            homeDirectories.Add(Global.GartaNia.Fundamentals.Functions.IO.Path.GartaNiaCheckedOut(home))
            For Each folder As String In homeDirectories
                Try
                    IO.Directory.CreateDirectory(folder)
                Catch ex As Exception
                    Trace.WriteLine("CheckHomeDirectory: " & ex.Message)
                    Return False
                End Try
            Next
            Return True
        End Function

        ''' <summary>
        ''' Validates the document store: the logged user's home directory and its folders
        ''' (CheckHomeDirectory). hasNetworkDrive tells whether the home directory is on a network
        ''' share, isNetworkDriveAvailable whether that share answers; validationError holds what
        ''' went wrong. A store validated once is not checked again unless forceCheck.
        ''' </summary>
        Public Shared Function ValidateDocumentStore(Optional ByRef isNetworkDriveAvailable As Boolean = False, Optional ByRef hasNetworkDrive As Boolean = False,
                                                     Optional ByRef wrongMappedDrives As List(Of String) = Nothing, Optional forceCheck As Boolean = False,
                                                     Optional ByRef validationError As Exception = Nothing) As Boolean
            If IsDirectoryValidated AndAlso Not forceCheck Then Return True
            If wrongMappedDrives Is Nothing Then wrongMappedDrives = New List(Of String)
            Try
                Dim home As String = If(Provider Is Nothing OrElse Provider.CurrentUser Is Nothing, String.Empty, Provider.CurrentUser.RealHomeDirectory)
                If Not String.IsNullOrEmpty(home) Then
                    Dim root As String = IO.Path.GetPathRoot(home)
                    hasNetworkDrive = home.StartsWith("\\") OrElse (Not String.IsNullOrEmpty(root) AndAlso New IO.DriveInfo(root).DriveType = IO.DriveType.Network)
                    isNetworkDriveAvailable = hasNetworkDrive AndAlso IO.Directory.Exists(root)
                End If
                IsDirectoryValidated = CheckHomeDirectory(New Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of String))
            Catch ex As Exception
                validationError = ex
                IsDirectoryValidated = False
            End Try
            Return IsDirectoryValidated
        End Function

    End Class
End Namespace
