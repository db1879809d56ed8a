<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SimpleHtmlTextSelector
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.BottomPanel = New DevComponents.DotNetBar.PanelEx()
        Me.ButtonOk = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonCancel = New DevComponents.DotNetBar.ButtonX()
        Me.RtfHtmlTextEditor = New RtfHtmlTextEditorControl()
        Me.BottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BottomPanel
        '
        Me.BottomPanel.CanvasColor = System.Drawing.SystemColors.Control
        Me.BottomPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.BottomPanel.Controls.Add(Me.ButtonOk)
        Me.BottomPanel.Controls.Add(Me.ButtonCancel)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 291)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(453, 39)
        '
        '
        '
        Me.BottomPanel.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.BottomPanel.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.BottomPanel.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        Me.BottomPanel.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.BottomPanel.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.BottomPanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.BottomPanel.Style.GradientAngle = 90
        Me.BottomPanel.TabIndex = 1
        '
        'ButtonOk
        '
        Me.ButtonOk.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOk.ColorTable = DevComponents.DotNetBar.eButtonColor.Flat
        Me.ButtonOk.Location = New System.Drawing.Point(272, 7)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOk.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ButtonOk.TabIndex = 0
        Me.ButtonOk.Text = "!Ok"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.Flat
        Me.ButtonCancel.Location = New System.Drawing.Point(363, 7)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ButtonCancel.TabIndex = 1
        Me.ButtonCancel.Text = "!Cancel"
        '
        'RtfHtmlTextEditor
        '
        Me.RtfHtmlTextEditor.DefaultFontSize = 10!
        Me.RtfHtmlTextEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RtfHtmlTextEditor.DocumentChanged = True
        Me.RtfHtmlTextEditor.EnableEvents = True
        Me.RtfHtmlTextEditor.Html = ""
        Me.RtfHtmlTextEditor.Location = New System.Drawing.Point(0, 0)
        Me.RtfHtmlTextEditor.Name = "RtfHtmlTextEditor"
        Me.RtfHtmlTextEditor.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1030{\fonttbl{\f0\fnil\fcharset0 Microsoft San" & _
            "s Serif;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs20\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.RtfHtmlTextEditor.ShowStatusPanel = False
        Me.RtfHtmlTextEditor.SimpleText = ""
        Me.RtfHtmlTextEditor.SimpleTextMode = True
        Me.RtfHtmlTextEditor.Size = New System.Drawing.Size(453, 291)
        Me.RtfHtmlTextEditor.TabIndex = 2
        Me.RtfHtmlTextEditor.TextBoxContextMenu = Nothing
        Me.RtfHtmlTextEditor.UseOwnContextMenu = True
        '
        'SimpleHtmlTextSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.RtfHtmlTextEditor)
        Me.Controls.Add(Me.BottomPanel)
        Me.Name = "SimpleHtmlTextSelector"
        Me.Size = New System.Drawing.Size(453, 330)
        Me.BottomPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RtfHtmlTextEditor As RtfHtmlTextEditorControl
    Friend WithEvents BottomPanel As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ButtonOk As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonCancel As DevComponents.DotNetBar.ButtonX

End Class
