Imports System.Runtime.InteropServices

''' <summary>
''' Hides and shows the Windows taskbar (the Shell_TrayWnd window), so a maximized slide show
''' covers the whole screen. Where there is no Windows taskbar (no user32, e.g. under Mono on
''' Linux) both calls do nothing.
''' </summary>
Public Class HandleTaskBar

    Private Const SW_HIDE As Integer = 0
    Private Const SW_SHOW As Integer = 5

    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function FindWindow(className As String, windowName As String) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Private Shared Function ShowWindow(hWnd As IntPtr, nCmdShow As Integer) As Boolean
    End Function

    Public Shared Sub HideTaskBar()
        SetTaskBarState(SW_HIDE)
    End Sub

    Public Shared Sub ShowTaskBar()
        SetTaskBarState(SW_SHOW)
    End Sub

    Private Shared Sub SetTaskBarState(command As Integer)
        Try
            Dim taskBar As IntPtr = FindWindow("Shell_TrayWnd", Nothing)
            If taskBar <> IntPtr.Zero Then ShowWindow(taskBar, command)
        Catch ex As DllNotFoundException
        Catch ex As EntryPointNotFoundException
        End Try
    End Sub

End Class
