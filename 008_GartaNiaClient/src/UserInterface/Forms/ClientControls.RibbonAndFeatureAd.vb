' Members of the ribbon controls and of the server feature ad that the main window
' (GartaNiaExplorer.Properties/.BasicSettings.vb) uses, written from those callers.
Imports System.Runtime.CompilerServices

Namespace UserInterface.Forms
    Public Module RibbonExtensions
        ''' <summary>The colour scheme the ribbon shows: the user's chosen one (Black, else Blue).</summary>
        <Extension()>
        Public Function Office2007ColorTable(ribbon As DevComponents.DotNetBar.RibbonControl) As DevComponents.DotNetBar.Rendering.eOffice2007ColorScheme
            Dim preferences As Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences = Global.GartaNia.Client.Common.MyApplication.ApplicationUserPreferences
            If preferences IsNot Nothing AndAlso preferences.ColorScheme = Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences.ColorSchemes.Black Then
                Return DevComponents.DotNetBar.Rendering.eOffice2007ColorScheme.Black
            End If
            Return DevComponents.DotNetBar.Rendering.eOffice2007ColorScheme.Blue
        End Function

        ''' <summary>Lays the bar out again after its items changed (shown or hidden).</summary>
        <Extension()>
        Public Sub RecalcSize(bar As DevComponents.DotNetBar.Bar)
            If bar Is Nothing Then Return
            bar.PerformLayout()
            bar.Invalidate()
        End Sub
    End Module
End Namespace

Namespace UserInterface.Feature
    Partial Public Class ServerFeatureAd
        ''' <summary>Raised with the feature code when the user closes the message.</summary>
        Public Event CloseMessage(feature As Integer)

        Private WithEvents _CloseLink As New System.Windows.Forms.LinkLabel With {.Dock = System.Windows.Forms.DockStyle.Bottom, .TextAlign = System.Drawing.ContentAlignment.MiddleRight,
            .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Close")}

        Protected Overrides Sub OnCreateControl()
            If Not Controls.Contains(_CloseLink) Then Controls.Add(_CloseLink)
            MyBase.OnCreateControl()
        End Sub

        Private Sub CloseLink_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _CloseLink.LinkClicked
            RaiseEvent CloseMessage(FeatureCode)
        End Sub
    End Class
End Namespace

Namespace UserInterface.Forms
    Public Module WindowStateExtensions
        ''' <summary>The form's window state as the preferences store it (the model's own conversion).</summary>
        <Extension()>
        Public Function ToFundamentalsState(state As System.Windows.Forms.FormWindowState) As Global.GartaNia.Fundamentals.Enums.FormWindowState
            Return Global.GartaNia.Fundamentals.Enums.FormWindowStateExtensions.ToFundamentalsState(state)
        End Function
    End Module
End Namespace
