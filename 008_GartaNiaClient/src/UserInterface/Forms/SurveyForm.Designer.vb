Namespace UserInterface.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SurveyForm
    Inherits GartaNia.Client.UserInterface.BaseClasses.GartaNiaBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MainTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.CaptionLabelX = New DevComponents.DotNetBar.LabelX()
        Me.AcceptButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.DeclineButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.LaterButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SurveyTextLabelX = New DevComponents.DotNetBar.LabelX()
        Me.MainTableLayoutPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainTableLayoutPanel
        '
        Me.MainTableLayoutPanel.ColumnCount = 3
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 34.0!))
        Me.MainTableLayoutPanel.Controls.Add(Me.CaptionLabelX, 0, 0)
        Me.MainTableLayoutPanel.Controls.Add(Me.AcceptButtonX, 0, 2)
        Me.MainTableLayoutPanel.Controls.Add(Me.DeclineButtonX, 1, 2)
        Me.MainTableLayoutPanel.Controls.Add(Me.LaterButtonX, 2, 2)
        Me.MainTableLayoutPanel.Controls.Add(Me.Panel1, 0, 1)
        Me.MainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainTableLayoutPanel.Margin = New System.Windows.Forms.Padding(4, 12, 4, 4)
        Me.MainTableLayoutPanel.Name = "MainTableLayoutPanel"
        Me.MainTableLayoutPanel.RowCount = 3
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 62.0!))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 89.0!))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.MainTableLayoutPanel.Size = New System.Drawing.Size(796, 401)
        Me.MainTableLayoutPanel.TabIndex = 0
        '
        'CaptionLabelX
        '
        '
        '
        '
        Me.CaptionLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainTableLayoutPanel.SetColumnSpan(Me.CaptionLabelX, 3)
        Me.CaptionLabelX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CaptionLabelX.Font = New System.Drawing.Font("Segoe UI", 13.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionLabelX.FontBold = True
        Me.CaptionLabelX.Location = New System.Drawing.Point(27, 16)
        Me.CaptionLabelX.Margin = New System.Windows.Forms.Padding(27, 16, 11, 4)
        Me.CaptionLabelX.Name = "CaptionLabelX"
        Me.CaptionLabelX.Size = New System.Drawing.Size(758, 42)
        Me.CaptionLabelX.TabIndex = 0
        Me.CaptionLabelX.Text = "LabelX1"
        '
        'AcceptButtonX
        '
        Me.AcceptButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.AcceptButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.AcceptButtonX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AcceptButtonX.FocusCuesEnabled = False
        Me.AcceptButtonX.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AcceptButtonX.Location = New System.Drawing.Point(13, 337)
        Me.AcceptButtonX.Margin = New System.Windows.Forms.Padding(13, 25, 13, 25)
        Me.AcceptButtonX.Name = "AcceptButtonX"
        Me.AcceptButtonX.Size = New System.Drawing.Size(236, 39)
        Me.AcceptButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.AcceptButtonX.TabIndex = 0
        Me.AcceptButtonX.Text = "Accept"
        '
        'DeclineButtonX
        '
        Me.DeclineButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.DeclineButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.DeclineButtonX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DeclineButtonX.FocusCuesEnabled = False
        Me.DeclineButtonX.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DeclineButtonX.Location = New System.Drawing.Point(275, 337)
        Me.DeclineButtonX.Margin = New System.Windows.Forms.Padding(13, 25, 13, 25)
        Me.DeclineButtonX.Name = "DeclineButtonX"
        Me.DeclineButtonX.Size = New System.Drawing.Size(236, 39)
        Me.DeclineButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.DeclineButtonX.TabIndex = 1
        Me.DeclineButtonX.Text = "Decline"
        '
        'LaterButtonX
        '
        Me.LaterButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.LaterButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.LaterButtonX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LaterButtonX.FocusCuesEnabled = False
        Me.LaterButtonX.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LaterButtonX.Location = New System.Drawing.Point(537, 337)
        Me.LaterButtonX.Margin = New System.Windows.Forms.Padding(13, 25, 13, 25)
        Me.LaterButtonX.Name = "LaterButtonX"
        Me.LaterButtonX.Size = New System.Drawing.Size(246, 39)
        Me.LaterButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.LaterButtonX.TabIndex = 2
        Me.LaterButtonX.Text = "Later"
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.MainTableLayoutPanel.SetColumnSpan(Me.Panel1, 3)
        Me.Panel1.Controls.Add(Me.SurveyTextLabelX)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(27, 62)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(27, 0, 0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(769, 250)
        Me.Panel1.TabIndex = 4
        '
        'SurveyTextLabelX
        '
        Me.SurveyTextLabelX.AutoSize = True
        '
        '
        '
        Me.SurveyTextLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SurveyTextLabelX.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SurveyTextLabelX.Location = New System.Drawing.Point(0, 0)
        Me.SurveyTextLabelX.Margin = New System.Windows.Forms.Padding(0)
        Me.SurveyTextLabelX.MaximumSize = New System.Drawing.Size(730, 0)
        Me.SurveyTextLabelX.Name = "SurveyTextLabelX"
        Me.SurveyTextLabelX.Size = New System.Drawing.Size(100, 82)
        Me.SurveyTextLabelX.TabIndex = 4
        Me.SurveyTextLabelX.Text = "Nice" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Multiline" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Survey text"
        Me.SurveyTextLabelX.TextLineAlignment = System.Drawing.StringAlignment.Near
        Me.SurveyTextLabelX.WordWrap = True
        '
        'SurveyForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(796, 401)
        Me.ControlBox = False
        Me.Controls.Add(Me.MainTableLayoutPanel)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SurveyForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "SurveyForm"
        Me.MainTableLayoutPanel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents AcceptButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents DeclineButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents LaterButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents CaptionLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SurveyTextLabelX As DevComponents.DotNetBar.LabelX
End Class
End Namespace
