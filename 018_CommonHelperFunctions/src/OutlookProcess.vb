' Starts Outlook when no running process has a main module path containing "outlook.exe". The
' executable path comes from the App Paths registry entry under HKEY_LOCAL_MACHINE. Registry and
' start failures are swallowed, so a missing entry or failed launch leaves Outlook unstarted
' without any error.
Imports Microsoft.Win32

Public Class OutlookProcess
    Public Shared Sub StartOutlookProcessIfNotStarted()
        If IsOutlookRunning() = False Then
            StartOutlookProcess()
        End If
    End Sub
    Public Shared Function IsOutlookRunning() As Boolean
        Dim outlookProcess As Process
        ' Matches by case-insensitive substring of each process's main module path, as
        ' SystemProcesses does.
        outlookProcess = SystemProcesses.GetProcessByName("outlook.exe")
        If outlookProcess Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Shared Sub StartOutlookProcess()
        Dim info = New ProcessStartInfo()
        Dim outlookAppPath = GetOutlookApplicationPath()
        info.FileName = outlookAppPath
        ' Shell execution launches the path taken from the registry, and WindowStyle asks for a
        ' maximized window.
        info.UseShellExecute = True
        info.WindowStyle = ProcessWindowStyle.Maximized
        Try
            ' Disposing the Process component releases only this object; the launched Outlook
            ' keeps running. An empty path makes Start throw, which the empty Catch absorbs.
            Using p = New Process()
                p.StartInfo = info
                p.Start()
            End Using
        Catch ex As Exception

        End Try
    End Sub
    Friend Shared Function GetOutlookApplicationPath() As String
        ' Incorporate both legal possibilities in the registry.
        Dim outlookShortcutKey As String = "SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\App Paths\\OUTLOOK.EXE"
        ' Is this a 64-bit environment?
        Dim is64Bit As Boolean = False
        Dim regOutlook As RegistryKey = Nothing
        Try
            ' If the key opens without an exception, is64Bit is set when it exists. A retry with a
            ' "\\" prefix happens only when the first attempt threw.
            Using plainKey = Registry.LocalMachine.OpenSubKey(outlookShortcutKey)
                If Not plainKey Is Nothing Then
                    is64Bit = True
                End If
            End Using
        Catch ex As Exception
            Try
                If Not Registry.LocalMachine.OpenSubKey("\\" & outlookShortcutKey) Is Nothing Then
                    is64Bit = True
                End If
            Catch ex2 As Exception
            End Try
        End Try

        If String.IsNullOrEmpty(outlookShortcutKey) Then
            Return String.Empty
        Else
            If is64Bit = False Then
                ' When the plain key was not found, the Wow6432Node view of the same App Paths
                ' entry is tried instead.
                outlookShortcutKey = outlookShortcutKey.Replace("SOFTWARE\\Microsoft\\", "SOFTWARE\\Wow6432Node\\Microsoft\\")
            End If

            Try
                regOutlook = Registry.LocalMachine.OpenSubKey(outlookShortcutKey)
            Catch ex As Exception
                Try
                    regOutlook = Registry.LocalMachine.OpenSubKey("\\" & outlookShortcutKey)
                Catch ex2 As Exception
                End Try
            End Try

            If regOutlook Is Nothing Then
                Return String.Empty
            Else
                Using regOutlook
                    ' The key's default value, read with the empty name, holds the executable
                    ' path. Using closes the key after the read.
                    Return regOutlook.GetValue("").ToString()
                End Using
            End If
        End If
    End Function
End Class
