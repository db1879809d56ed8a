<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SlideShow
    Inherits DevComponents.DotNetBar.Office2007Form

    Friend WithEvents NavigateLeftButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents NavigateBeginningButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents NavigateRightButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents NavigateEndButtonX As DevComponents.DotNetBar.ButtonX

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PlayButtonX As DevComponents.DotNetBar.ButtonX

    Friend WithEvents SlideShowTimer As System.Windows.Forms.Timer
    Friend WithEvents AnimationControl As AnimationControl

    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SlideShow))
        Me.NavigateLeftButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.NavigateBeginningButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.NavigateRightButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.NavigateEndButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.PlayButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.SlideShowTimer = New System.Windows.Forms.Timer(Me.components)
        Me.AnimationControl = New GartaNia.Client.SlideShow.AnimationControl()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'NavigateLeftButtonX
        '
        Me.NavigateLeftButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.NavigateLeftButtonX.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.NavigateLeftButtonX.AutoSize = True
        Me.NavigateLeftButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.NavigateLeftButtonX.Image = Global.GartaNia.Client.SlideShow.My.Resources.Resources.navigate_left_16x16
        Me.NavigateLeftButtonX.Location = New System.Drawing.Point(101, 3)
        Me.NavigateLeftButtonX.Name = "NavigateLeftButtonX"
        Me.NavigateLeftButtonX.Size = New System.Drawing.Size(37, 23)
        Me.NavigateLeftButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.NavigateLeftButtonX.TabIndex = 1
        '
        'NavigateBeginningButtonX
        '
        Me.NavigateBeginningButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.NavigateBeginningButtonX.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.NavigateBeginningButtonX.AutoSize = True
        Me.NavigateBeginningButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.NavigateBeginningButtonX.Image = Global.GartaNia.Client.SlideShow.My.Resources.Resources.navigate_beginning_16x16
        Me.NavigateBeginningButtonX.Location = New System.Drawing.Point(54, 3)
        Me.NavigateBeginningButtonX.Name = "NavigateBeginningButtonX"
        Me.NavigateBeginningButtonX.Size = New System.Drawing.Size(41, 23)
        Me.NavigateBeginningButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.NavigateBeginningButtonX.TabIndex = 0
        '
        'NavigateRightButtonX
        '
        Me.NavigateRightButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.NavigateRightButtonX.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.NavigateRightButtonX.AutoSize = True
        Me.NavigateRightButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.NavigateRightButtonX.Image = Global.GartaNia.Client.SlideShow.My.Resources.Resources.navigate_right_16x16
        Me.NavigateRightButtonX.Location = New System.Drawing.Point(183, 3)
        Me.NavigateRightButtonX.Name = "NavigateRightButtonX"
        Me.NavigateRightButtonX.Size = New System.Drawing.Size(37, 23)
        Me.NavigateRightButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.NavigateRightButtonX.TabIndex = 3
        '
        'NavigateEndButtonX
        '
        Me.NavigateEndButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.NavigateEndButtonX.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.NavigateEndButtonX.AutoSize = True
        Me.NavigateEndButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.NavigateEndButtonX.Image = Global.GartaNia.Client.SlideShow.My.Resources.Resources.navigate_end_16x16
        Me.NavigateEndButtonX.Location = New System.Drawing.Point(226, 3)
        Me.NavigateEndButtonX.Name = "NavigateEndButtonX"
        Me.NavigateEndButtonX.Size = New System.Drawing.Size(41, 23)
        Me.NavigateEndButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.NavigateEndButtonX.TabIndex = 4
        '
        'PlayButtonX
        '
        Me.PlayButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.PlayButtonX.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PlayButtonX.AutoSize = True
        Me.PlayButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.PlayButtonX.Image = Global.GartaNia.Client.SlideShow.My.Resources.Resources.Media_Play_16x16
        Me.PlayButtonX.Location = New System.Drawing.Point(144, 3)
        Me.PlayButtonX.Name = "PlayButtonX"
        Me.PlayButtonX.Size = New System.Drawing.Size(33, 23)
        Me.PlayButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PlayButtonX.TabIndex = 2
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.AnimationControl, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.PanelEx1, 1, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(390, 342)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'PanelEx1
        '
        Me.PanelEx1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx1.Controls.Add(Me.NavigateLeftButtonX)
        Me.PanelEx1.Controls.Add(Me.PlayButtonX)
        Me.PanelEx1.Controls.Add(Me.NavigateBeginningButtonX)
        Me.PanelEx1.Controls.Add(Me.NavigateEndButtonX)
        Me.PanelEx1.Controls.Add(Me.NavigateRightButtonX)
        Me.PanelEx1.Location = New System.Drawing.Point(33, 309)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(324, 30)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor2.Color = System.Drawing.Color.Transparent
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.None
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 2
        '
        'SlideShowTimer
        '
        '
        'AnimationControl
        '
        Me.AnimationControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AnimationControl.Location = New System.Drawing.Point(33, 33)
        Me.AnimationControl.Name = "AnimationControl"
        Me.AnimationControl.Size = New System.Drawing.Size(324, 270)
        Me.AnimationControl.TabIndex = 0
        '
        'SlideShow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(390, 342)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(390, 342)
        Me.Name = "SlideShow"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.PanelEx1.ResumeLayout(False)
        Me.PanelEx1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
