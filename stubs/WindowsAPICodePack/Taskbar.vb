' Stand-in for Microsoft.WindowsAPICodePack.Taskbar (the Windows 7 taskbar of the Windows API Code
' Pack): no Windows taskbar here, so the platform reports itself as not supported and an overlay icon
' is only kept.
Imports System.Drawing

Namespace Microsoft.WindowsAPICodePack.Taskbar

    Public Class TaskbarManager

        Private Shared ReadOnly _Instance As New TaskbarManager

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Instance As TaskbarManager
            Get
                Return _Instance
            End Get
        End Property

        ''' <summary>True only on Windows 7 or later, where the taskbar overlay exists.</summary>
        Public Shared ReadOnly Property IsPlatformSupported As Boolean
            Get
                Return Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version >= New Version(6, 1)
            End Get
        End Property

        Friend OverlayIcon As Icon
        Friend OverlayAccessibilityText As String

        Public Sub SetOverlayIcon(ByVal icon As Icon, ByVal accessibilityText As String)
            OverlayIcon = icon
            OverlayAccessibilityText = accessibilityText
        End Sub

    End Class

End Namespace
