' The main window's tray icon, written from its callers in this part.
Namespace UserInterface.Forms

    ''' <summary>
    ''' The tray icon of a main window: shows short balloon messages with the program's icon.
    ''' </summary>
    Public Class GartaNiaNotifyIcon
        Inherits System.ComponentModel.Component

        Private ReadOnly _NotifyIcon As NotifyIcon

        Public Sub New(container As System.ComponentModel.IContainer)
            _NotifyIcon = New NotifyIcon()
            _NotifyIcon.Icon = Common.MyApplication.GetGartaNiaIcon()
            _NotifyIcon.Text = "GartaNia"
            If container IsNot Nothing Then
                container.Add(Me)
            End If
        End Sub

        ''' <summary>
        ''' Shows text in a balloon for timeoutSeconds seconds.
        ''' </summary>
        Public Sub ShowBalloonTip(timeoutSeconds As Integer, text As String)
            _NotifyIcon.Visible = True
            _NotifyIcon.BalloonTipTitle = "GartaNia"
            _NotifyIcon.BalloonTipText = text
            _NotifyIcon.ShowBalloonTip(timeoutSeconds * 1000)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                _NotifyIcon.Visible = False
                _NotifyIcon.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
