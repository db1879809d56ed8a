' Windows Forms installer window that looks up GartaNia entries in the machine registry, can
' remove existing ones, and runs the GartaNiaSetup.msi package beside the executable into a chosen
' folder. On load, the target folder comes from settings, and the Install button becomes Update
' when a product named exactly "gartania" is found. Install goes straight to InstallAll. Update
' rebuilds the application list, validates the path, uninstalls the add-in and main products with
' msiexec by product code, then calls InstallAll with validation already done. InstallAll reports
' progress through a delegate invoked on the form and exits only after the package returns an
' accepted exit code.
Imports Microsoft.Win32
Imports System.IO

Public Class InstallForm
    Private _TargetDir As String
    ''' <summary>
    ''' Rebuilt from the registry on each InitApplicatioInfo call, and only ever holds entries whose
    ''' DisplayName contains "gartania" in any case.
    ''' </summary>
    Private _ApplicationList As List(Of ApplicationInfo)
    Private _CurrentProgressBarValue As Integer
    Private _DelegateParams() As Object
    Private _ProgressBarValueAndLabelText As SetProgressBarValueAndLabelText
    ''' <summary>
    ''' Set by UpdateButton_Click once it has validated, so InstallAll does not ask the Program
    ''' Files question a second time; nothing sets it back to False.
    ''' </summary>
    Private _UpdateValidated As Boolean


    ''' <summary>
    ''' The setter writes both the field and the text box, but installation reads InstallPath, which
    ''' is the text box, so a typed edit reaches the installer without changing this field.
    ''' </summary>
    Public Property TargetDir() As String
        Get
            Return _TargetDir
        End Get
        Set(ByVal Value As String)
            InstallPathTextBox.Text = Value
            _TargetDir = Value
        End Set
    End Property

    Public ReadOnly Property IsTargetDirReadonly() As Boolean
        Get
            Return My.Settings.IsTargetDirReadonly
        End Get
    End Property

    ''' <summary>
    ''' The package is looked for in the folder of the running setup executable, not in the current
    ''' working directory.
    ''' </summary>
    Public ReadOnly Property GartaNiaInstallationPath() As String
        Get
            Return Path.Combine(Application.StartupPath, "GartaNiaSetup.msi")
        End Get
    End Property

    Public Property ApplicationList() As List(Of ApplicationInfo)
        Get
            Return _ApplicationList
        End Get
        Set(ByVal value As List(Of ApplicationInfo))
            _ApplicationList = value
        End Set
    End Property

    Public ReadOnly Property InstallPath() As String
        Get
            Return InstallPathTextBox.Text
        End Get
    End Property

    Public ReadOnly Property OutlookApplication() As ApplicationInfo
        Get
            ' FirstOrDefault returns Nothing when no entry matches. "addin" without a
            ' hyphen is not matched here, though IsAddInInstalled accepts it.
            Return ApplicationList.FirstOrDefault(Function(app) (app.DisplayName.ToLower().Contains("gartania") And app.DisplayName.ToLower().Contains("outlook")) _
                                        Or (app.DisplayName.ToLower().Contains("gartania") And app.DisplayName.ToLower().Contains("add-in")))
        End Get
    End Property

    Public ReadOnly Property GartaNiaApplication() As ApplicationInfo
        Get
            ' First throws InvalidOperationException when no entry is named "gartania".
            Return ApplicationList.First(Function(app) (app.DisplayName.ToLower() = "gartania"))
        End Get
    End Property

    Private Sub InstallForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' With SystemDrive "C:", a setting "[WindowsVolume]\GartaNia" becomes "C:\GartaNia".
        TargetDir = My.Settings.TargetDir.Replace("[WindowsVolume]", Environment.GetEnvironmentVariable("SystemDrive"))
        InstallPathTextBox.ReadOnly = IsTargetDirReadonly
        BrowseButton.Enabled = Not IsTargetDirReadonly
        ' Must be assigned before ChangeValueAndText runs, because that method invokes this
        ' delegate.
        ProgressBarValueAndLabelText = AddressOf SetValueAndText
        ' IsGartaNiaInstalled also refills ApplicationList as a side effect.
        If IsGartaNiaInstalled() Then
            InstallButton.Visible = False
            UpdateButton.Visible = True
        End If
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' Answering Yes ends the process at once through End, without the normal form closing
        ' events.
        If MsgBox("Are you sure you want to cancel installation?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "GartaNia setup") = MsgBoxResult.Yes Then
            End
        End If
    End Sub

    Private Sub BrowseButton_Click(sender As Object, e As EventArgs) Handles BrowseButton.Click
        Dim fbd = New FolderBrowserDialog
        If fbd.ShowDialog() = DialogResult.OK Then
            TargetDir = fbd.SelectedPath
        End If
    End Sub

    Private Sub InstallButton_Click(sender As Object, e As EventArgs) Handles InstallButton.Click
        InstallAll()
    End Sub

    Private Sub UpdateButton_Click(sender As Object, e As EventArgs) Handles UpdateButton.Click
        ' Refreshes ApplicationList so the lookups below see the current registry; if validation
        ' fails, _UpdateValidated stays False and nothing is removed.
        InitApplicatioInfo()
        If Not InstallationValidated() Then Return
        _UpdateValidated = True
        ' Each msiexec /x call uninstalls one product by its code with basic UI and is awaited, so
        ' removals finish before InstallAll starts the new package. GetOutlookVersion decides
        ' which of the two codes is removed here.
        If IsAddInInstalled() AndAlso OutlookApplication IsNot Nothing Then
            If GetOutlookVersion() = OutlookVersion.Old Then
                Process.Start("msiexec", "/x {68CFC44B-4340-497A-B42C-5F5869CA3A54} /qb").WaitForExit()
            Else
                Process.Start("msiexec", "/x {795BC5AB-FC50-4A7C-887A-13777AFC3D32} /qb").WaitForExit()
            End If

        End If
        ' IsGartaNiaInstalled reloads the list after the add-in removal above, so this check
        ' reflects the registry at this point.
        If IsGartaNiaInstalled() AndAlso GartaNiaApplication IsNot Nothing Then
            Process.Start("msiexec", "/x {D1A7FD2D-F2D5-494F-968B-DA1BF38E86B4} /qb").WaitForExit()
        End If
        InstallAll()
    End Sub

    Private Sub InstallAll()
        ' Runs first on both the Install and Update paths, and only when IsAddInInstalled finds no
        ' add-in entry; /q makes this msiexec run fully silent.
        UninstallOldAddIn()
        If _UpdateValidated OrElse InstallationValidated() Then
            Try
                InstallButton.Enabled = False
                UpdateButton.Enabled = False
                ' Two slots, value then text, reused by every ChangeValueAndText call; the array
                ' must exist before the first progress update or the indexing there fails.
                DelegateParams = New Object(1) {}
                CUProgressBar.Visible = True
                CUProgressBar.Value = 0
                InstallGartaNia()
                ChangeValueAndText($"Installation complete!", 100)
                MsgBox("Installation complete!", MsgBoxStyle.OkOnly, "GartaNia setup")
                ' Reached only when InstallGartaNia returns without throwing; a missing package or
                ' a rejected exit code lands in the Catch and leaves the form open.
                Application.Exit()
            Catch ex As Exception
                MsgBox("An error occured while installing GartaNia. Please contact system administrator!" & vbCrLf & ex.ToString(), MsgBoxStyle.Critical, "GartaNia setup")
            End Try
        End If
    End Sub

    Private Sub InstallGartaNia()
        ChangeValueAndText($"Installing GartaNia...", 25)
        Dim gartaniaPath = GartaNiaInstallationPath
        If Not File.Exists(gartaniaPath) Then
            Throw New Exception("GartaNia installation package not found!")
        End If
        ' The folder is quoted so a path with spaces stays one TARGETDIR value; starting the .msi
        ' file directly relies on the shell's association for .msi packages.
        Dim p = Process.Start(gartaniaPath, "/C MSIUSEREALADMINDETECTION=1 TARGETDIR=""" & InstallPath & """ /qb")
        p.WaitForExit()
        ' Exit codes 0, 3010 and 1641 count as success; any other, for example 1603, throws with
        ' that number in the message.
        If p.ExitCode <> 0 AndAlso p.ExitCode <> 3010 AndAlso p.ExitCode <> 1641 Then
            Throw New Exception("GartaNia installation did not complete (exit code " & p.ExitCode & ").")
        End If
    End Sub

    Private Sub UninstallOldAddIn()
        If Not IsAddInInstalled() Then
            Dim p = Process.Start("msiexec", "/x {68CFC44B-4340-497A-B42C-5F5869CA3A54} /q")
            p.WaitForExit()
        End If
    End Sub

    Private Function IsGartaNiaInstalled() As Boolean
        InitApplicatioInfo()
        ' Exact match after lower-casing, so "GartaNia" counts but "GartaNia Outlook Add-in" does
        ' not.
        Return ApplicationList.Any(Function(app) app.DisplayName.ToLower = "gartania")
    End Function

    Private Function IsAddInInstalled() As Boolean
        InitApplicatioInfo()
        ' Because the list only holds names containing "gartania", this finds a GartaNia entry
        ' that also mentions addin, add-in or outlook.
        Return ApplicationList.Any(Function(app) app.DisplayName.ToLower().Contains("addin") Or app.DisplayName.ToLower().Contains("outlook") Or app.DisplayName.ToLower().Contains("add-in"))
    End Function

    Private Function GetOutlookVersion() As OutlookVersion
        ' Entries with no UninstallString are skipped; with no match, including an empty list, the
        ' result is Old.
        If ApplicationList.Any(Function(app) app.UninstallString IsNot Nothing AndAlso app.UninstallString.Contains("795BC5AB-FC50-4A7C-887A-13777AFC3D32")) Then
            Return OutlookVersion.[New]
        Else
            Return OutlookVersion.Old
        End If
    End Function

    Private Function InstallationValidated() As Boolean
        Dim validated = True

        ' Case-insensitive substring test. On a 32-bit process GetFolderPath returns "C:\Program
        ' Files (x86)"; on a 64-bit one it returns "C:\Program Files", which also matches
        ' "C:\Program Files (x86)\GartaNia".
        If InstallPath.ToLower().Contains(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles).ToLower()) Then
            If MsgBox("You are trying to install GartaNia to Program Files. It may lead to update problems in future! Click 'Yes' to proceed or 'No' to change the target directory.",
                      MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.Critical,
                      "GartaNia setup") = MsgBoxResult.Yes Then
                validated = True
            Else
                validated = False
            End If
        End If

        ' Runs even after a Yes above, so an invalid path still fails; a No with a valid path also
        ' returns False.
        If Not ValidatePath(InstallPath) Then
            MsgBox("Installation path is invalid!", MsgBoxStyle.Exclamation, "GartaNia setup")
            validated = False
        End If

        Return validated
    End Function

    Private Sub InitApplicatioInfo()
        ' A fresh list each call discards earlier results, so any later read of ApplicationList
        ' sees only this scan.
        ApplicationList = New List(Of ApplicationInfo)

        ' Search in: installer products of the local system account
        Dim key As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products"
        Using rk As RegistryKey = Registry.LocalMachine.OpenSubKey(key)
            For Each subkey_name As String In rk.GetSubKeyNames
                ' The empty Catch skips a subkey that cannot be opened or read, so one bad entry
                ' does not stop the scan.
                Try
                    Using sk As RegistryKey = rk.OpenSubKey(subkey_name)
                        Using iis_key As RegistryKey = sk.OpenSubKey("InstallProperties")
                            ' Products without an InstallProperties subkey are skipped.
                            If Not iis_key Is Nothing Then
                                Dim displayName As String = iis_key.GetValue("DisplayName")
                                ' empty check 
                                If Not String.IsNullOrEmpty(displayName) Then
                                    ' confirm 
                                    If displayName.ToLower().Contains("gartania") Then
                                        Dim displayVersion As String = iis_key.GetValue("DisplayVersion")
                                        Dim uninstallString As String = iis_key.GetValue("UninstallString")
                                        ApplicationList.Add(New ApplicationInfo() With {.DisplayName = displayName, .DisplayVersion = displayVersion, .UninstallString = uninstallString})
                                    End If
                                End If
                            End If
                        End Using
                    End Using
                Catch
                End Try
            Next
        End Using

        ' Search in: LocalMachine uninstall entries
        key = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
        ' A product listed in both locations is added once from each, giving two entries with the
        ' same name.
        Using rk As RegistryKey = Registry.LocalMachine.OpenSubKey(key)
            For Each subkey_name As String In rk.GetSubKeyNames
                Try
                    Using sk As RegistryKey = rk.OpenSubKey(subkey_name)
                        Dim displayName As String = sk.GetValue("DisplayName")
                        ' empty check 
                        If Not String.IsNullOrEmpty(displayName) Then
                            ' confirm 
                            If displayName.ToLower().Contains("gartania") Then
                                Dim displayVersion As String = sk.GetValue("DisplayVersion")
                                Dim uninstallString As String = sk.GetValue("UninstallString")
                                ApplicationList.Add(New ApplicationInfo() With {.DisplayName = displayName, .DisplayVersion = displayVersion, .UninstallString = uninstallString})
                            End If
                        End If
                    End Using
                Catch
                End Try
            Next
        End Using

    End Sub

    Public Function ValidatePath(path As String) As Boolean
        Try
            ' Only fails when the path has no directory part and does not exist. "GartaNia" fails,
            ' "C:\" passes because it exists, and an empty path or invalid characters make
            ' GetDirectoryName throw, which returns False.
            If String.IsNullOrEmpty(System.IO.Path.GetDirectoryName(path)) AndAlso Not Directory.Exists(path) Then
                Return False
            End If
            Return True
        Catch
            Return False
        End Try
    End Function

#Region "Progress bar and cancel"

    Private Property CurrentProgressBarValue As Integer
        Get
            Return _CurrentProgressBarValue
        End Get
        Set(ByVal value As Integer)
            _CurrentProgressBarValue = value
        End Set
    End Property

    Private Property DelegateParams As Object()
        Get
            Return _DelegateParams
        End Get
        Set(ByVal value As Object())
            _DelegateParams = value
        End Set
    End Property

    Private Property ProgressBarValueAndLabelText As SetProgressBarValueAndLabelText
        Get
            Return _ProgressBarValueAndLabelText
        End Get
        Set(value As SetProgressBarValueAndLabelText)
            _ProgressBarValueAndLabelText = value
        End Set
    End Property

    ''' <summary>
    ''' Receives counter as an absolute value, so it must lie within the bar's Minimum and Maximum
    ''' or the Value assignment throws.
    ''' </summary>
    Private Sub SetValueAndText(ByVal value As Integer, ByVal text As String)
        CUProgressBar.Value = value
        CULabel.Text = text
    End Sub

    ''' <summary>
    ''' counter becomes the bar's new value, while CurrentProgressBarValue adds it up: calls with 25
    ''' then 100 put the bar at 25 then 100 and leave the total at 125.
    ''' </summary>
    Private Sub ChangeValueAndText(ByVal text As String, Optional ByVal counter As Integer = 1)
        DelegateParams(0) = counter
        DelegateParams(1) = text
        ' Invoke runs the delegate on the form's UI thread; called from that thread, as here, it
        ' finishes before returning.
        Invoke(ProgressBarValueAndLabelText, DelegateParams)
        CurrentProgressBarValue += counter
        ' Lets the bar and label repaint before the blocking WaitForExit in InstallGartaNia.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs a command without a shell or console window, blocks until it exits and returns its exit
    ''' code.
    ''' </summary>
    Private Function ShellExecute(ByVal command As String, ByVal arguments As String) As Integer
        Dim proc_PowerShell = Process.Start(New ProcessStartInfo With {
            .FileName = command,
            .CreateNoWindow = True,
            .Arguments = arguments,
            .UseShellExecute = False,
            .WindowStyle = ProcessWindowStyle.Normal
        })
        proc_PowerShell.WaitForExit()
        Return proc_PowerShell.ExitCode

    End Function

#End Region

#Region "Enums and structures"
    ''' <summary>
    ''' Chosen by GetOutlookVersion and used in UpdateButton_Click to pick which product code
    ''' msiexec removes.
    ''' </summary>
    Public Enum OutlookVersion

        Old
        [New]

    End Enum

    ''' <summary>
    ''' Same signature as SetValueAndText, so that method can be stored in
    ''' ProgressBarValueAndLabelText and passed to Invoke.
    ''' </summary>
    Public Delegate Sub SetProgressBarValueAndLabelText(ByVal value As Integer, ByVal text As String)
#End Region


End Class
