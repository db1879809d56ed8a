' Window functions of user32 that the add-in calls through WinAPI and DPIAwareAPI, which the first
' commit lacks. Where user32 is absent (not Windows), they answer as for "no window": a zero handle,
' and the thread's DPI awareness is left as it is.

''' <summary>The active window of the calling thread's message queue.</summary>
Public NotInheritable Class WinAPI

    Private Sub New()
    End Sub

    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="GetActiveWindow")>
    Private Shared Function NativeGetActiveWindow() As IntPtr
    End Function

    ''' <summary>The handle of the active window, or IntPtr.Zero when there is none.</summary>
    Public Shared Function GetActiveWindow() As IntPtr
        Try
            Return NativeGetActiveWindow()
        Catch ex As DllNotFoundException
            Return IntPtr.Zero
        Catch ex As EntryPointNotFoundException
            Return IntPtr.Zero
        End Try
    End Function

End Class

''' <summary>
''' Makes the calling thread use the DPI awareness of a window before the add-in opens a dialog
''' over it, so that the dialog is scaled like the Office window.
''' </summary>
Public NotInheritable Class DPIAwareAPI

    Private Sub New()
    End Sub

    <System.Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function GetWindowDpiAwarenessContext(ByVal hwnd As IntPtr) As IntPtr
    End Function

    <System.Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function SetThreadDpiAwarenessContext(ByVal dpiContext As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Gives the thread the DPI awareness context of the window; returns the thread's previous
    ''' context, or IntPtr.Zero when nothing was changed (no window, or no such function here).
    ''' </summary>
    Public Shared Function SetThreadDPIContext(ByVal windowHandle As IntPtr) As IntPtr
        If windowHandle = IntPtr.Zero Then Return IntPtr.Zero
        Try
            Dim context As IntPtr = GetWindowDpiAwarenessContext(windowHandle)
            If context = IntPtr.Zero Then Return IntPtr.Zero
            Return SetThreadDpiAwarenessContext(context)
        Catch ex As DllNotFoundException
            Return IntPtr.Zero
        Catch ex As EntryPointNotFoundException
            Return IntPtr.Zero
        End Try
    End Function

End Class
