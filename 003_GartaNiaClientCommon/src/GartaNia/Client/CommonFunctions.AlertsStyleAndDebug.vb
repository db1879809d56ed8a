' Helpers the client's main window (008 GartaNiaExplorer.*.vb) calls on CommonFunctions, written from
' those callers: the template explorer window, the desktop alerts, the style conversion and two
' debugging aids (Ctrl+Shift+Alt+R and the resource list).

Namespace Global.GartaNia.Client
    Partial Public NotInheritable Class CommonFunctions

        ''' <summary>The open template explorer window of the main window (Nothing when none is open).</summary>
        Public Shared ReadOnly Property TemplateExplorer As System.Windows.Forms.Form
            Get
                Dim manager As Object = Global.GartaNia.Client.Common.MyApplication.ExplorerManager
                If manager Is Nothing Then Return Nothing
                Return TryCast(manager.TemplateExplorer, System.Windows.Forms.Form)
            End Get
        End Property

        ''' <summary>True when the system setting shows desktop alerts.</summary>
        Public Shared Function NeedToShowDesktopAlerts() As Boolean
            Dim setting As Global.GartaNia.Fundamentals.Model.Setting.Setting = Nothing
            If Global.GartaNia.Fundamentals.Model.Settings.IsAllSettingsEmpty Then Return False
            setting = Global.GartaNia.Fundamentals.Model.Settings.AllSettings(Global.GartaNia.Fundamentals.Model.Setting.SettingEnum.AlertSystem_ShowDesktopAlerts)
            Dim dropDown As Global.GartaNia.Fundamentals.Model.Setting.DropDownValueNew = TryCast(setting?.Value, Global.GartaNia.Fundamentals.Model.Setting.DropDownValueNew)
            If dropDown Is Nothing Then Return False
            Return dropDown(Global.GartaNia.Fundamentals.Model.Setting.TypeSetting.UserSetting) <> Global.GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.No
        End Function

        ''' <summary>Shows text in a small window at the bottom right of the screen for timeoutSeconds.</summary>
        Public Shared Sub DesktopAlertShow(text As String, title As String, image As System.Drawing.Image, timeoutSeconds As Integer)
            Dim alertForm As New System.Windows.Forms.Form() With {.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow, .Text = title, .ShowInTaskbar = False,
                .TopMost = True, .StartPosition = System.Windows.Forms.FormStartPosition.Manual, .Size = New System.Drawing.Size(320, 110)}
            If image IsNot Nothing Then alertForm.Controls.Add(New System.Windows.Forms.PictureBox() With {.Image = image, .Dock = System.Windows.Forms.DockStyle.Left, .Width = 48, .SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage})
            Dim textLabel As New System.Windows.Forms.Label() With {.Text = text, .Dock = System.Windows.Forms.DockStyle.Fill, .Padding = New System.Windows.Forms.Padding(6)}
            alertForm.Controls.Add(textLabel)
            textLabel.BringToFront()
            Dim area As System.Drawing.Rectangle = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
            alertForm.Location = New System.Drawing.Point(area.Right - alertForm.Width - 8, area.Bottom - alertForm.Height - 8)
            Dim timer As New System.Windows.Forms.Timer() With {.Interval = Math.Max(1, timeoutSeconds) * 1000}
            AddHandler timer.Tick, Sub(sender As Object, e As EventArgs)
                                       timer.Dispose()
                                       alertForm.Close()
                                   End Sub
            AddHandler alertForm.Click, Sub(sender As Object, e As EventArgs) alertForm.Close()
            alertForm.Show()
            timer.Start()
        End Sub

        ''' <summary>The user preference style of the DevComponents style (by name; Office2016 for the styles it has no name for).</summary>
        Public Shared Function ConvertDevComponentsStyleToStyleTo(style As DevComponents.DotNetBar.eStyle) As Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences.OfficeStyle
            Dim result As Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences.OfficeStyle
            If [Enum].TryParse(style.ToString(), result) Then Return result
            Return Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences.OfficeStyle.Office2016
        End Function

        ''' <summary>Shows the controls of form and the tabs of its ribbon (debugging aid, Ctrl+Shift+Alt+R).</summary>
        Public Shared Sub HotKeyDown_GetDebugInfo(form As System.Windows.Forms.Form, ribbon As DevComponents.DotNetBar.RibbonControl, e As System.Windows.Forms.KeyEventArgs)
            Dim text As New System.Text.StringBuilder()
            text.AppendLine(form.GetType().FullName & " """ & form.Text & """")
            Dim addControls As Action(Of System.Windows.Forms.Control, Integer) = Nothing
            addControls = Sub(parent As System.Windows.Forms.Control, level As Integer)
                              For Each child As System.Windows.Forms.Control In parent.Controls
                                  text.AppendLine(New String(" "c, level * 2) & child.GetType().Name & " " & child.Name & If(child.Visible, "", " (hidden)"))
                                  addControls(child, level + 1)
                              Next
                          End Sub
            addControls(form, 1)
            If ribbon IsNot Nothing AndAlso ribbon.SelectedRibbonTabItem IsNot Nothing Then text.AppendLine("Ribbon tab: " & ribbon.SelectedRibbonTabItem.Text)
            Using viewer As New System.Windows.Forms.Form() With {.Text = "Debug info", .Size = New System.Drawing.Size(600, 500), .StartPosition = System.Windows.Forms.FormStartPosition.CenterParent}
                viewer.Controls.Add(New System.Windows.Forms.TextBox() With {.Multiline = True, .ReadOnly = True, .ScrollBars = System.Windows.Forms.ScrollBars.Both, .Dock = System.Windows.Forms.DockStyle.Fill, .Text = text.ToString()})
                viewer.ShowDialog(form)
            End Using
            If e IsNot Nothing Then e.Handled = True
        End Sub

        ''' <summary>Writes the names and types of the resources to ResourceMethods.txt in path (debugging aid).</summary>
        Public Shared Sub DebugGetResourceMethods(resourceSet As System.Resources.ResourceSet, path As String)
            If resourceSet Is Nothing Then Return
            Dim lines As New List(Of String)
            For Each entry As System.Collections.DictionaryEntry In resourceSet
                lines.Add(entry.Key.ToString() & vbTab & If(entry.Value Is Nothing, "", entry.Value.GetType().Name))
            Next
            lines.Sort()
            IO.Directory.CreateDirectory(path)
            IO.File.WriteAllLines(IO.Path.Combine(path, "ResourceMethods.txt"), lines)
        End Sub
    End Class
End Namespace

Namespace Global.GartaNia.Client
    Partial Public NotInheritable Class CommonFunctions
        ''' <summary>As CheckSelectedNodeShortCutManagePermissions(tree node), for the node's model.</summary>
        Public Shared Function CheckSelectedNodeShortCutManagePermissions(node As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase) As Boolean
            If node Is Nothing Then Return False
            Return CheckSelectedNodeShortCutManagePermissions(New DevComponents.AdvTree.Node() With {.Tag = node})
        End Function
    End Class
End Namespace

Namespace Global.GartaNia.Client.Icons
    Partial Public Class DocumentImageParams
        Public Sub New()
        End Sub

        ''' <summary>The parameters of a document picture showing image.</summary>
        Public Sub New(image As Global.GartaNia.Fundamentals.Enums.Images)
            ImageEnum = image
        End Sub
    End Class

    ''' <summary>The pictures of files (cases).</summary>
    Public NotInheritable Class FileImages
        Private Sub New()
        End Sub

        ''' <summary>The picture of the file node in the given size.</summary>
        Public Shared Function GetBitmapForFile_ByFileNode(file As Global.GartaNia.Fundamentals.Model.Nodes.File, resolution As Global.GartaNia.Fundamentals.Enums.ImageResolution) As System.Drawing.Bitmap
            Return Global.GartaNia.Client.Images.GetBitmap(file.Image, resolution)
        End Function
    End Class
End Namespace
