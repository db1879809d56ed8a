' Updates an installed desktop client in the folder this executable runs from, using a source
' folder passed as /source= on the command line. Load checks the arguments, runs an optional
' prerun.bat, stops running client processes, picks the finish-message language from the client's
' saved preferences and creates the progress delegates. Shown then starts a background worker. The
' worker either runs an MSI install when the source holds GartaNiaSetup.msi, or replaces the
' folder's files through a temporary copy. Progress reaches the UI thread through Invoke with a
' shared argument array, and closing the form runs a postrun.bat if one is present.
Imports System.IO
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Xml

Public Class ClientUpdateForm

    ''' <summary>
    ''' Shown when the update completes. Load picks one of these three by the languageId preference
    ''' and falls back to MESSAGE_EN.
    ''' </summary>
    Public Const MESSAGE_EN As String = "We have successfully upgraded your GartaNia. You can start GartaNia now."
    Public Const MESSAGE_DK As String = "Vi har opgraderet din GartaNia. Du kan starte GartaNia nu."
    Public Const MESSAGE_SE As String = "Vi har uppgraderat er GartaNia. Du kan nu starta GartaNia."

    ''' <summary>
    ''' Stays MESSAGE_EN whenever the config or preferences file can't be read or has no languageId
    ''' attribute.
    ''' </summary>
    Public Property FinishMessage As String = MESSAGE_EN

    ''' <summary>
    ''' Load sets this to the source folder, and the MSI path below is derived from it.
    ''' </summary>
    Public Property ServerPath As String

    Public ReadOnly Property GartaNiaInstallationPath As String
        Get
            Return Path.Combine(Me.ServerPath, "GartaNiaSetup.msi")
        End Get
    End Property

    ''' <summary>
    ''' Source folder taken from the first command-line argument, with quotes removed.
    ''' </summary>
    Private Property Source As String
    Private Property ApplicationToRun As String
    Private Property SourceFolder As DirectoryInfo
    Private Property DestinationFolder As DirectoryInfo
    ''' <summary>
    ''' Shared argument array for Me.Invoke. It has one slot for the maximum and is then reallocated
    ''' to two slots (value, text) before any ChangeValueAndText call. Reusing it works because
    ''' Invoke blocks until the UI thread has run the delegate.
    ''' </summary>
    Private Property DelegateParams As Object()
    Private Property ProgressBarMaximum As SetProgressBarMaximum
    Private Property ProgressBarValueAndLabelText As SetProgressBarValueAndLabelText
    ''' <summary>
    ''' Next value to report. ChangeValueAndText shows it and then advances it, so CountUpdateSteps
    ''' must cover every advance: a ProgressBar value above Maximum throws.
    ''' </summary>
    Private Property CurrentProgressBarValue As Integer
    ''' <summary>
    ''' Set only after the copy path has moved all files or Install has finished. RunWorkerCompleted
    ''' shows FinishMessage only when this is true.
    ''' </summary>
    Private Property UpdateSucceeded As Boolean

    ''' <summary>
    ''' These two methods are the delegate targets. They touch controls, so the worker reaches them
    ''' only through Invoke, which runs them on the UI thread.
    ''' </summary>
    Private Sub SetMaximum(maximum As Integer)
        CUProgressBar.Maximum = maximum
    End Sub

    Private Sub SetValueAndText(value As Integer, text As String)
        CUProgressBar.Value = value
        CULabel.Text = text
    End Sub

    ''' <summary>
    ''' Runs whenever the form closes, including the Close after the worker and the Close after a
    ''' failed argument check. Once Load has passed its checks it deletes any earlier local
    ''' postrun.bat, so a file found then was placed during this run, for example moved in from the
    ''' source folder by the copy path. An empty file is ignored, and the batch is not waited on.
    ''' </summary>
    Private Sub ClientUpdateForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Dim postrunFileName As String = String.Empty
        postrunFileName = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), "postrun.bat")
        Dim postrunFileInfo As FileInfo = New System.IO.FileInfo(postrunFileName)
        If System.IO.File.Exists(postrunFileName) AndAlso postrunFileInfo.Length > 0 Then
            System.Diagnostics.Process.Start(postrunFileName)
        End If

    End Sub

    ''' <summary>
    ''' Runs on the UI thread before the form is shown. Each failed check closes the form and
    ''' returns before the delegates are created.
    ''' </summary>
    Private Sub ClientUpdateForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        If Environment.GetCommandLineArgs.Length < 2 Then
            MessageBox.Show("The command argument 'source' was not specified", "GartaNia Updater", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
            Return
        End If

        ' Skips as many characters as the prefix has, without checking what they are, then drops
        ' all quotes. For example, /source="C:\Upd" yields C:\Upd.
        Me.Source = Environment.GetCommandLineArgs()(1).Substring("/source=".Length).Replace("""", "")

        If String.IsNullOrEmpty(Me.Source) Then
            MessageBox.Show("The command argument 'source' was not specified", "GartaNia Updater", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
            Return
        End If

        ' The optional second argument is read the same way, skipping the length of
        ' /applicationtorun=.
        If Environment.GetCommandLineArgs.Length > 2 Then
            Me.ApplicationToRun = Environment.GetCommandLineArgs()(2).Substring("/applicationtorun=".Length)
        End If

        If Not Directory.Exists(Me.Source) Then
            MsgBox(Me.Source)
            MessageBox.Show("The directory specified in command argument 'source' was not found", "GartaNia Updater", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
            Return
        End If

        ' The executable's own folder is the install target for both update paths.
        ServerPath = Source
        SourceFolder = New System.IO.DirectoryInfo(Source)
        DestinationFolder = New System.IO.DirectoryInfo(System.IO.Path.GetDirectoryName(Application.ExecutablePath))

        '------Pre run----------
        Dim prerunFileName As String = String.Empty
        ' prerun.bat comes from the source folder, not the local one. It is started without
        ' waiting for it to exit, and then the UI thread sleeps 30 seconds, which delays the
        ' form's first display.
        prerunFileName = System.IO.Path.Combine(Source, "prerun.bat")
        Dim prerunFileInfo As FileInfo = New System.IO.FileInfo(prerunFileName)
        If System.IO.File.Exists(prerunFileName) AndAlso prerunFileInfo.Length > 0 Then
            System.Diagnostics.Process.Start(prerunFileName)
            Threading.Thread.Sleep(30000)
        End If
        '-----------------------
        KillGartaNiaApplications()

        ' IsOutlookRunning matches processes by main-module path, while the worker later rechecks
        ' with OutlookIsClosed by process name. Cancel ends the whole process at once through End.
        While IsOutlookRunning()
            If MsgBox("Outlook is running and update can't proceed. Please close Outlook and try again", MsgBoxStyle.RetryCancel, "Installation conflict") = MsgBoxResult.Cancel Then
                End
            End If
        End While

        ' The config must be read here because both update paths later delete it in
        ' RemoveClientFiles, so the language has to be chosen first.
        Dim iniFileName As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), "gartania.exe.config")

        Try
            Dim instanceName As String = ""
            Dim gartaniaConfigDoc As XmlDocument = New XmlDocument()
            gartaniaConfigDoc.Load(iniFileName)

            'Select selection from gartania settings file
            Dim instanceNodeList As XmlNodeList = gartaniaConfigDoc.DocumentElement.SelectNodes("//configuration/applicationSettings/GartaNia.Client.Settings/setting[@name='GartaNiaInstance']")

            If Not instanceNodeList Is Nothing AndAlso instanceNodeList.Count > 0 Then
                instanceName = instanceNodeList(0).InnerText
            End If

            ' Builds LocalApplicationData\Gartania\<instance>\SuccessfulStartupPreferences.xml. If
            ' the file is missing, Load throws into the Catch below, which leaves MESSAGE_EN.
            Dim preferencesFilePath As String = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Gartania"), instanceName + "\SuccessfulStartupPreferences.xml")

            Dim preferencesDoc As XmlDocument = New XmlDocument()
            preferencesDoc.Load(preferencesFilePath)

            Dim nodes As XmlNode = preferencesDoc.DocumentElement.SelectSingleNode("//gartania/preferences")

            If Not nodes Is Nothing Then
                ' A missing languageId attribute makes the indexer return Nothing and .Value
                ' throw, which also lands in the Catch. Mapping: 1 gives MESSAGE_DK, 4 gives
                ' MESSAGE_SE, and 2 or anything else gives MESSAGE_EN.
                Dim languageId = nodes.Attributes("languageId").Value

                Select Case languageId
                    Case "1"
                        FinishMessage = MESSAGE_DK
                    Case "2"
                        FinishMessage = MESSAGE_EN
                    Case "4"
                        FinishMessage = MESSAGE_SE
                    Case Else
                        FinishMessage = MESSAGE_EN
                End Select

            End If

        Catch ex As Exception
            'setup default finish message if error has been occured.
            FinishMessage = MESSAGE_EN
        End Try

        Dim postrunFileName As String
        postrunFileName = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), "postrun.bat")
        ' Both batch files are removed from the executable folder here, so FormClosing finds a
        ' postrun.bat only if one is placed after this point.
        RemoveFile(postrunFileName)

        Dim prerunFileName1 As String
        prerunFileName1 = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), "prerun.bat")
        RemoveFile(prerunFileName1)

        ' Created last, after all checks pass. Shown starts the worker, whose first Invoke needs
        ' these delegates.
        ProgressBarMaximum = New SetProgressBarMaximum(AddressOf SetMaximum)
        ProgressBarValueAndLabelText = New SetProgressBarValueAndLabelText(AddressOf SetValueAndText)

    End Sub

    ''' <summary>
    ''' Deletes the local config and two component DLLs by name before new files arrive. RemoveFile
    ''' ignores missing files and swallows errors, so each deletion is best effort.
    ''' </summary>
    Private Sub RemoveClientFiles()
        Dim iniFileName As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), "gartania.exe.config")
        Me.RemoveFile(iniFileName)

        Dim ComponentsPropertyGridPath As String
        ComponentsPropertyGridPath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), "PropertyGridEx.dll")
        RemoveFile(ComponentsPropertyGridPath)

        Dim ComponentsTreeViewFramePath As String
        ComponentsTreeViewFramePath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), "PureComponents.TreeViewV2006.dll")
        RemoveFile(ComponentsTreeViewFramePath)
    End Sub

    ''' <summary>
    ''' Any exception, such as from a locked or read-only file, is swallowed and the file stays
    ''' where it is.
    ''' </summary>
    Private Sub RemoveFile(fileName As String)
        Try
            If (File.Exists(fileName)) Then
                File.Delete(fileName)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shown fires after Load has finished, so Source, the folders and the delegates are set when
    ''' the worker starts.
    ''' </summary>
    Private Sub ClientUpdateForm_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown

        CUBackgroundWorker.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Compares lowercased process names, so either name matches in any case. Kill returns without
    ''' waiting for the process to end, and an exception from Kill propagates to the caller.
    ''' </summary>
    Private Sub KillGartaNiaApplications()

        Dim pList As Process() = Process.GetProcesses()
        For Each p As Process In pList
            If p.ProcessName.ToLower() = "gartania" OrElse p.ProcessName.ToLower() = "gartania workflow studio" Then
                p.Kill()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Matches ProcessName exactly and case-sensitively. ProcessName carries no .exe extension.
    ''' </summary>
    Private Function OutlookIsClosed() As Boolean

        Dim processlist As Process() = Process.GetProcesses()

        For Each clsProcess As Process In processlist
            If clsProcess.ProcessName = "OUTLOOK" Then
                Return False
            End If
        Next

        Return True
    End Function


    ''' <summary>
    ''' Same exact, case-sensitive name test as OutlookIsClosed, applied to the registry installer's
    ''' process.
    ''' </summary>
    Private Function DRIIsClosed() As Boolean

        Dim processlist As Process() = Process.GetProcesses()

        For Each clsProcess As Process In processlist
            If clsProcess.ProcessName = "GartaNia Registry Installer" Then
                Return False
            End If
        Next

        Return True
    End Function

    Public Delegate Sub SetProgressBarMaximum(maximum As Integer)
    Public Delegate Sub SetProgressBarValueAndLabelText(value As Integer, text As String)

    ''' <summary>
    ''' Names starting with clientupdate in any case, and the two loader files by exact
    ''' case-sensitive name, are never copied, deleted or moved by the copy path. For example,
    ''' ClientUpdate.exe is kept, but ADXLoader.dll does not match.
    ''' </summary>
    Private Function IsProhibitedToDeleteFile(ByVal fileName As String) As Boolean
        Return fileName.ToLower().StartsWith("clientupdate") OrElse fileName = "adxloader.dll" OrElse fileName = "adxloader.dll.manifest"
    End Function


    ''' <summary>
    ''' Runs on a pool thread, so every UI update goes through Me.Invoke. Order: set the maximum,
    ''' reset the counter, close conflicting processes, then run either Install or the temp-folder
    ''' copy. Every early Exit Sub or Return leaves UpdateSucceeded false, so RunWorkerCompleted
    ''' only closes the form.
    ''' </summary>
    Private Sub ClientUpdateBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles CUBackgroundWorker.DoWork

        DelegateParams = New Object(0) {}
        DelegateParams(0) = CountUpdateSteps()
        Me.Invoke(ProgressBarMaximum, DelegateParams)

        Me.CurrentProgressBarValue = 0

        DelegateParams = New Object(1) {}

        ' In the setup path the first report passes 0, so the counter does not advance; its fixed
        ' steps then match the 3 counted by CountUpdateSteps.
        If SetupExist(SourceFolder.FullName) Then
            ChangeValueAndText("", 0)
        Else
            ChangeValueAndText("")
        End If

        Try

            ChangeValueAndText("Unload GartaNia")

            KillGartaNiaApplications()
            ' Waits here instead of failing. Cancel terminates the process through End, so neither
            ' RunWorkerCompleted nor FormClosing runs.
            While Not OutlookIsClosed()
                If MsgBox("GartaNia cannot be updated because Microsoft Office Outlook is open." + vbCrLf + vbCrLf + "Please notice that it can take up to a minute for the Microsoft Office Outlook process to terminate." + vbCrLf + vbCrLf + "Click Retry to try again or Cancel to stop the update of GartaNia.", MsgBoxStyle.RetryCancel, "Please exit Microsoft Office Outlook") = MsgBoxResult.Cancel Then
                    End
                End If
            End While

            ' A running registry installer stops the update with only a message, and the form then
            ' closes without the finish message.
            If Not DRIIsClosed() Then
                MessageBox.Show("GartaNia Registry Installer is not closed. Please, close it before update", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If


            ' Declared outside the inner Try so the Finally can remove the temp folder after any
            ' failure in the copy path.
            Dim tempFolderInfo As System.IO.DirectoryInfo = Nothing
            Try

                ' Whether GartaNiaSetup.msi is in the source decides the path. CountUpdateSteps
                ' used the same test to size the bar.
                If SetupExist(SourceFolder.FullName) Then

                    Install(SourceFolder.FullName)

                Else 'delete and copy if setup.msi is not found

                    ' The temp folder gets a fresh GUID name inside the executable folder.
                    ' DestinationFolder.GetFiles lists files only, so the delete loop below leaves
                    ' this folder alone.
                    Dim tempFolder As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), "Temp_" & Guid.NewGuid().ToString())
                    Directory.CreateDirectory(tempFolder)
                    tempFolderInfo = New System.IO.DirectoryInfo(tempFolder)

                    ChangeValueAndText("Check if GartaNia.exe exists in the Source folder")

                    Dim nativeGartaNiaFound As Boolean = False
                    ' The name check is exact and case-sensitive. The whole folder is checked
                    ' before anything is copied or deleted.
                    For Each fi As FileInfo In SourceFolder.GetFiles()
                        If fi.Name = "GartaNia.exe" Then
                            nativeGartaNiaFound = True
                        End If
                    Next

                    If Not nativeGartaNiaFound Then
                        MessageBox.Show("Unable to find the GartaNia executables in the Source location", "GartaNia Updater", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If


                    ' Staging every source file first means a copy failure exits before any local
                    ' file is deleted. The Finally then removes the partial temp folder.
                    For Each fi As FileInfo In SourceFolder.GetFiles()
                        If IsProhibitedToDeleteFile(fi.Name) Then
                            Continue For
                        End If
                        Try
                            ChangeValueAndText(String.Format("Copying file {0} to temporary folder", fi.FullName))
                            fi.CopyTo(Path.Combine(tempFolder, fi.Name), True)

                        Catch ex As Exception
                            MessageBox.Show(String.Format("Cannot copy file {0}{1}{2}", fi.FullName, vbCrLf, ex.Message), "GartaNia Updater", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End Try
                    Next

                    RemoveClientFiles()

                    ' Deletes every remaining non-protected file in the executable folder. A
                    ' failed delete is rethrown with the file name and caught by the inner Catch,
                    ' after earlier files in this loop have already been deleted.
                    For Each fi As FileInfo In DestinationFolder.GetFiles()
                        If IsProhibitedToDeleteFile(fi.Name) Then
                            Continue For
                        End If
                        If fi.Exists Then


                            Dim attributesFi As FileAttributes = fi.Attributes
                            ' Resetting attributes to Normal clears ReadOnly, which would
                            ' otherwise make Delete throw.
                            fi.Attributes = FileAttributes.Normal
                            Dim security As System.Security.AccessControl.FileSecurity = fi.GetAccessControl()

                        End If
                        Try
                            ChangeValueAndText(String.Format("Deleting file {0} from GartaNia folder", fi.FullName))
                            fi.Delete()

                        Catch ex As Exception
                            Throw New Exception(String.Format("Cannot delete file {0}{1}{2}", fi.FullName, vbCrLf, ex.Message), ex)
                        End Try
                    Next

                    ' Moves the staged files into place. MoveTo has no overwrite flag, but the
                    ' delete loop has already removed every local name that can arrive here, since
                    ' protected names are never staged.
                    For Each fi As FileInfo In tempFolderInfo.GetFiles()
                        If IsProhibitedToDeleteFile(fi.Name) Then
                            Continue For
                        End If
                        If fi.Exists Then

                            Dim attributesFi As FileAttributes = fi.Attributes
                            fi.Attributes = FileAttributes.Normal
                            Dim security As System.Security.AccessControl.FileSecurity = fi.GetAccessControl()
                        End If
                        Try
                            ChangeValueAndText(String.Format("Moving file {0} to GartaNia folder", fi.FullName))
                            fi.MoveTo(Path.Combine(Me.DestinationFolder.FullName, fi.Name))
                        Catch ex As Exception
                            MessageBox.Show(String.Format("Cannot move file {0}{1}{2}", fi.FullName, vbCrLf, ex.Message), "GartaNia Updater", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End Try
                    Next

                    ' Set before the temp folder is removed, so a failure there still shows the
                    ' finish message.
                    UpdateSucceeded = True

                    Try
                        ChangeValueAndText(String.Format("Removing folder {0}", tempFolderInfo.FullName))

                        ' Non-recursive Delete needs an empty folder, and all staged files have
                        ' just been moved out.
                        tempFolderInfo.Delete()
                    Catch ex As Exception
                        MessageBox.Show(String.Format("Cannot delete temporary folder {0}{1}{2}", tempFolderInfo.FullName, vbCrLf, ex.Message), "GartaNia Updater", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try

                End If

            Catch ex As Exception
                ' Catches failures from either path, such as InstallGartaNia's exit-code exception
                ' or the rethrown delete error.
                MessageBox.Show("Exception in 'CopyGartaNia':" + vbCrLf + ex.Message, "GartaNia Updater", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Finally
                Try
                    ' Runs on every exit from the copy path. The delete is recursive so leftover
                    ' staged files go too, and its own errors are ignored.
                    If tempFolderInfo IsNot Nothing AndAlso Directory.Exists(tempFolderInfo.FullName) Then
                        tempFolderInfo.Delete(True)
                    End If
                Catch
                End Try
            End Try

        Catch ex As Exception
            ' Reached by exceptions outside the inner Try, such as from KillGartaNiaApplications
            ' or a progress report.
            MsgBox("The GartaNia Update programs was unable to update the GartaNia client for the following reason:" + vbCrLf + vbCrLf + ex.Message)
        End Try

    End Sub

    Private Function SetupExist(ByVal sourceFolder As String) As Boolean
        Return File.Exists(Path.Combine(sourceFolder, "GartaNiaSetup.msi"))
    End Function

    ''' <summary>
    ''' The install path needs Install.ini in the source folder; without it there is only a message
    ''' and UpdateSucceeded stays false. Existing products are uninstalled with basic UI (/qb),
    ''' waiting for each, and then the MSI is installed.
    ''' </summary>
    Private Sub Install(ByVal sourceFolder As String)

        Dim iniFileName As String = System.IO.Path.Combine(sourceFolder, "Install.ini")
        If File.Exists(iniFileName) Then

            RemoveClientFiles()

            Dim cmdFileName As String = My.Computer.FileSystem.ReadAllText(iniFileName)

            Dim p As Process


            If Me.IsGartaNiaInstalled() Then

                Me.ChangeValueAndText(String.Format("Uninstalling GartaNia..."))

                ' Uninstalls by a fixed product code. The exit code is not checked, so the install
                ' goes ahead either way.
                p = Process.Start("msiexec", "/x {D1A7FD2D-F2D5-494F-968B-DA1BF38E86B4} /qb")
                p.WaitForExit()

            End If

            ' IsAddInInstalled refreshes ApplicationList, which GetOutlookVersion reads next.
            ' Called before any refresh, GetOutlookVersion would find the list Nothing.
            If Me.IsAddInInstalled() Then

                Me.ChangeValueAndText(String.Format("Uninstalling  GartaNia Outlook Add-In..."))
                ' The add-in is removed by one of two product codes, chosen by whether any
                ' uninstall entry names the second one.
                If Me.GetOutlookVersion() = OutlookVersion.Old Then
                    p = Process.Start("msiexec", "/x {68CFC44B-4340-497A-B42C-5F5869CA3A54} /qb")
                Else
                    p = Process.Start("msiexec", "/x {795BC5AB-FC50-4A7C-887A-13777AFC3D32} /qb")
                End If

                p.WaitForExit()
            End If
            InstallGartaNia()
            UpdateSucceeded = True
            Exit Sub
        End If

        MsgBox("Installation info is not found! Please contact administartor.")


    End Sub


    ''' <summary>
    ''' Throws when the MSI is missing, or when the installer exits with any code other than 0, 3010
    ''' or 1641. The worker's inner Catch handles the exception.
    ''' </summary>
    Private Sub InstallGartaNia()

        ChangeValueAndText(String.Format("Installing GartaNia..."))

        If Not File.Exists(GartaNiaInstallationPath) Then
            Throw New Exception("GartaNia installation package not found!")
        End If


        ' Starts the .msi path directly, with the destination quoted as TARGETDIR so spaces
        ' survive. Waiting is required because ExitCode is valid only after the process exits.
        Dim p As Process = Process.Start(GartaNiaInstallationPath, "/C MSIUSEREALADMINDETECTION=1 TARGETDIR=""" + DestinationFolder.FullName + """ /qb")
        p.WaitForExit()
        If p.ExitCode <> 0 AndAlso p.ExitCode <> 3010 AndAlso p.ExitCode <> 1641 Then
            Throw New Exception("GartaNia installation did not complete (exit code " & p.ExitCode & ").")
        End If


    End Sub

    ''' <summary>
    ''' Runs cmd.exe with the given argument string and waits for it. A start failure is shown in a
    ''' message instead of thrown, and the exit code is discarded.
    ''' </summary>
    Private Sub TryExecute(ByVal command As String)

        Try
            ShellExecute("cmd.exe", command)
        Catch ex As Exception
            MsgBox("Unexpected exception occured while updating GartaNia!" & ex.ToString(), MsgBoxStyle.Critical)
        End Try

    End Sub


    ''' <summary>
    ''' Rebuilt from the registry by each IsGartaNiaInstalled or IsAddInInstalled call.
    ''' GetOutlookVersion only reads it.
    ''' </summary>
    Public Property ApplicationList As List(Of ApplicationInfo)

    ''' <summary>
    ''' Matches only a DisplayName equal to gartania in any case, so names with extra words, such as
    ''' an add-in's, do not count.
    ''' </summary>
    Private Function IsGartaNiaInstalled() As Boolean

        InitApplicatioInfo()
        Dim gartaniaApp = ApplicationList.Any(Function(app As ApplicationInfo) (app.DisplayName.ToLower() = "gartania"))

        Return gartaniaApp

    End Function

    ''' <summary>
    ''' Needs gartania plus addin, add-in or outlook in the lowercased name. For example, a
    ''' DisplayName containing both gartania and add-in matches.
    ''' </summary>
    Private Function IsAddInInstalled() As Boolean
        InitApplicatioInfo()
        Dim addinApp = ApplicationList.Any(Function(app As ApplicationInfo) (app.DisplayName.ToLower().Contains("gartania") And (app.DisplayName.ToLower().Contains("addin") Or app.DisplayName.ToLower().Contains("outlook") Or app.DisplayName.ToLower().Contains("add-in"))))


        Return addinApp
    End Function

    Public Enum OutlookVersion

        Old
        [New]

    End Enum



    ''' <summary>
    ''' Returns New when any entry's UninstallString contains the product code that Install removes
    ''' in its New branch. Otherwise it returns Old, including when the list is empty.
    ''' </summary>
    Private Function GetOutlookVersion() As OutlookVersion

        Dim newOutlokkVersion = ApplicationList.Any(Function(app As ApplicationInfo) app.UninstallString IsNot Nothing AndAlso app.UninstallString.Contains("795BC5AB-FC50-4A7C-887A-13777AFC3D32"))

        If newOutlokkVersion Then
            Return OutlookVersion.New
        End If
        Return OutlookVersion.Old
    End Function

    ''' <summary>
    ''' Collects only entries whose DisplayName contains gartania, from two HKLM locations:
    ''' per-product InstallProperties keys under the installer data, and the Uninstall keys. The
    ''' same product can be added from both, which the Any-based callers tolerate. An error on a
    ''' single subkey is swallowed, so the scan continues.
    ''' </summary>
    Private Sub InitApplicatioInfo()
        ApplicationList = New List(Of ApplicationInfo)
        Dim uninstallRegKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products"

        Using registry As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(uninstallRegKey)

            For Each subKeyName As String In registry.GetSubKeyNames()
                Try

                    Using productKey As Microsoft.Win32.RegistryKey = registry.OpenSubKey(subKeyName)
                        Using installPropertiesKey As RegistryKey = productKey.OpenSubKey("InstallProperties")

                            If Not installPropertiesKey Is Nothing Then
                                Dim displayName As String = CStr(installPropertiesKey.GetValue("DisplayName"))

                                If Not String.IsNullOrEmpty(displayName) Then

                                    If displayName.ToLower().Contains("gartania") Then
                                        Dim displayVersion As String = CStr(installPropertiesKey.GetValue("DisplayVersion"))
                                        Dim uninstallString As String = CStr(installPropertiesKey.GetValue("UninstallString"))

                                        Me.ApplicationList.Add(New ApplicationInfo() With {.DisplayName = displayName, .DisplayVersion = displayVersion, .UninstallString = uninstallString})

                                    End If

                                End If
                            End If
                        End Using
                    End Using

                Catch
                End Try

            Next

        End Using

        ' Second location: here DisplayName and UninstallString sit directly on the product key.
        uninstallRegKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
        Using registry As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(uninstallRegKey)

            For Each subKeyName As String In registry.GetSubKeyNames()
                Try

                    Using productKey As Microsoft.Win32.RegistryKey = registry.OpenSubKey(subKeyName)
                        Dim displayName As String = CStr(productKey.GetValue("DisplayName"))

                        If Not String.IsNullOrEmpty(displayName) Then

                            If displayName.ToLower().Contains("gartania") Then
                                Dim displayVersion As String = CStr(productKey.GetValue("DisplayVersion"))
                                Dim uninstallString As String = CStr(productKey.GetValue("UninstallString"))

                                Me.ApplicationList.Add(New ApplicationInfo() With {.DisplayName = displayName, .DisplayVersion = displayVersion, .UninstallString = uninstallString})

                            End If

                        End If
                    End Using

                Catch
                End Try

            Next

        End Using


    End Sub

    ''' <summary>
    ''' Starts the process without shell execution and with no window, blocks until it exits, and
    ''' returns its exit code.
    ''' </summary>
    Private Function ShellExecute(ByVal [command] As String, ByVal arguments As String) As Integer

        Dim runPath As Process

        Dim startInfo As New ProcessStartInfo() With { _
            .FileName = command, _
            .CreateNoWindow = True, _
            .Arguments = arguments, _
            .UseShellExecute = False, _
            .WindowStyle = ProcessWindowStyle.Normal _
        }
        runPath = Process.Start(startInfo)

        runPath.WaitForExit()

        ShellExecute = runPath.ExitCode

    End Function

    ''' <summary>
    ''' Runs on the UI thread after DoWork returns, including after early exits. Close then raises
    ''' FormClosing, which runs postrun.bat if present.
    ''' </summary>
    Private Sub ClientUpdateBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles CUBackgroundWorker.RunWorkerCompleted
        If UpdateSucceeded Then
            MsgBox(FinishMessage, MsgBoxStyle.OkOnly)
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Must count at least as many advances as ChangeValueAndText makes. Setup path: 3, plus one
    ''' each for an installed add-in or client; with the add-in present and the client absent, that
    ''' gives 4. Copy path: 4 fixed steps plus the source files twice and the local files once; 10
    ''' source and 12 local files give 1+1+10+12+10+1+1 = 36.
    ''' </summary>
    Private Function CountUpdateSteps() As Integer

        Dim retVal As Integer = 0
        If SetupExist(SourceFolder.FullName) Then

            retVal += 3
            If IsAddInInstalled() Then
                retVal += 1
            End If
            If IsGartaNiaInstalled() Then
                retVal += 1
            End If

        Else
            retVal += 1 'source folder check
            retVal += 1 'Delete GartaNia folder if it was not deleted before
            retVal += SourceFolder.GetFiles().Length
            retVal += DestinationFolder.GetFiles().Length
            retVal += SourceFolder.GetFiles().Length
            retVal += 1 'delete temp folder

            retVal += 1 'Start GartaNia

        End If

        Return retVal

    End Function

    ''' <summary>
    ''' Reports the current value and text on the UI thread, then advances by counter. Passing 0
    ''' shows a step without moving on.
    ''' </summary>
    Private Sub ChangeValueAndText(ByVal text As String, Optional ByVal counter As Integer = 1)

        DelegateParams(0) = CurrentProgressBarValue
        DelegateParams(1) = text
        Me.Invoke(ProgressBarValueAndLabelText, DelegateParams)

        CurrentProgressBarValue += counter

    End Sub


    ''' <summary>
    ''' Holds the three registry values read for each matching entry. DisplayName is never empty,
    ''' but the other two may be Nothing.
    ''' </summary>
    Public Class ApplicationInfo
        Public Property DisplayName As String
        Public Property DisplayVersion As String
        Public Property UninstallString As String

    End Class

    ''' <summary>
    ''' Matches a process whose main-module path contains outlook.exe, ignoring case.
    ''' </summary>
    Private Function IsOutlookRunning() As Boolean

        Return SystemProcesses.GetProcessByName("outlook.exe") IsNot Nothing

    End Function

    Public Class SystemProcesses

        ''' <summary>
        ''' Returns the first process whose main-module path contains name, ignoring case, or
        ''' Nothing if none does. Reading MainModule throws for processes this one can't inspect,
        ''' and those are skipped.
        ''' </summary>
        Public Shared Function GetProcessByName(ByVal name As String) As Process

            Dim pProc As Process = Nothing

            Try

                For Each p As Process In System.Diagnostics.Process.GetProcesses

                    Try
                        If (p.MainModule.FileName.ToLower.Contains(name.ToLower)) Then
                            pProc = p
                            Exit For
                        End If
                    Catch ex As Exception

                    End Try

                Next

            Catch

            End Try

            Return pProc

        End Function

    End Class

End Class
