Namespace UserInterface.Forms.PerfomanceTest
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PerformanceEvaluation
    Inherits BaseClasses.GartaNiaBaseForm

    'Form overrides dispose to clean up the component list.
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
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ToolStrip1 = New DevComponents.DotNetBar.RibbonBar()
        Me.CloseToolStripButton = New DevComponents.DotNetBar.ButtonItem()
        Me.SelectAllCheckBoxItem = New DevComponents.DotNetBar.CheckBoxItem()
        Me.RunTestButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.StopButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.HelpButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.DebugCycleRunButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.RunOnlyOnceCheckBoxItem = New DevComponents.DotNetBar.CheckBoxItem()
        Me.PerformanceEvaluationControl1 = New GartaNia.Client.UserInterface.Forms.PerfomanceTest.PerformanceEvaluationControl()
        Me.SuspendLayout()
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(-1, -1)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(0, 0)
        Me.CloseButton.TabIndex = 1
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AutoOverflowEnabled = True
        '
        '
        '
        Me.ToolStrip1.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ToolStrip1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ToolStrip1.ContainerControlProcessDialogKey = True
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolStrip1.DragDropSupport = True
        Me.ToolStrip1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.CloseToolStripButton, Me.SelectAllCheckBoxItem, Me.RunTestButtonItem, Me.StopButtonItem, Me.HelpButtonItem, Me.DebugCycleRunButtonItem, Me.RunOnlyOnceCheckBoxItem})
        Me.ToolStrip1.LicenseKey = "<DOTNETBAR-LICENSE-KEY>"
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(892, 27)
        Me.ToolStrip1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "RibbonBar1"
        '
        '
        '
        Me.ToolStrip1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ToolStrip1.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ToolStrip1.TitleVisible = False
        '
        'CloseToolStripButton
        '
        Me.CloseToolStripButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.CloseToolStripButton.Name = "CloseToolStripButton"
        Me.CloseToolStripButton.Text = "Cancel"
        '
        'SelectAllCheckBoxItem
        '
        Me.SelectAllCheckBoxItem.Name = "SelectAllCheckBoxItem"
        Me.SelectAllCheckBoxItem.Text = "Select all"
        '
        'RunTestButtonItem
        '
        Me.RunTestButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RunTestButtonItem.Name = "RunTestButtonItem"
        Me.RunTestButtonItem.Text = "Run"
        '
        'StopButtonItem
        '
        Me.StopButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.StopButtonItem.Name = "StopButtonItem"
        Me.StopButtonItem.Text = "Stop"
        '
        'HelpButtonItem
        '
        Me.HelpButtonItem.ButtonDescription = Nothing
        Me.HelpButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.HelpButtonItem.HelpPath = "ActiveUsers"
        Me.HelpButtonItem.Name = "HelpButtonItem"
        Me.HelpButtonItem.PseudoHotKeys = ""
        Me.HelpButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        Me.HelpButtonItem.Text = "Help (only for Ukraine team)"
        Me.HelpButtonItem.Visible = False
        '
        'DebugCycleRunButtonItem
        '
        Me.DebugCycleRunButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DebugCycleRunButtonItem.Name = "DebugCycleRunButtonItem"
        Me.DebugCycleRunButtonItem.SubItemsExpandWidth = 14
        Me.DebugCycleRunButtonItem.Text = "CycleRun(Debug)"
        '
        'RunOnlyOnceCheckBoxItem
        '
        Me.RunOnlyOnceCheckBoxItem.Name = "RunOnlyOnceCheckBoxItem"
        Me.RunOnlyOnceCheckBoxItem.Text = "Run only once each test"
        '
        'PerformanceEvaluationControl1
        '
        Me.PerformanceEvaluationControl1.CurrentRunTestInfoList = Nothing
        Me.PerformanceEvaluationControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PerformanceEvaluationControl1.Location = New System.Drawing.Point(0, 27)
        Me.PerformanceEvaluationControl1.Name = "PerformanceEvaluationControl1"
        Me.PerformanceEvaluationControl1.ResultOfValidateAll = ResultOfValidate.AllValid
        Me.PerformanceEvaluationControl1.Size = New System.Drawing.Size(892, 398)
        Me.PerformanceEvaluationControl1.TabIndex = 2
        '
        'PerformanceEvaluation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(892, 425)
        Me.Controls.Add(Me.PerformanceEvaluationControl1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.CloseButton)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(620, 392)
        Me.Name = "PerformanceEvaluation"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Performance evaluation"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents PerformanceEvaluationControl1 As GartaNia.Client.UserInterface.Forms.PerfomanceTest.PerformanceEvaluationControl
    Private WithEvents ToolStrip1 As DevComponents.DotNetBar.RibbonBar
    Private WithEvents CloseToolStripButton As DevComponents.DotNetBar.ButtonItem
    Private WithEvents HelpButtonItem As Client.GartaNiaRibbonButton
    Private WithEvents RunTestButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents SelectAllCheckBoxItem As DevComponents.DotNetBar.CheckBoxItem
    Private WithEvents StopButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents DebugCycleRunButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents RunOnlyOnceCheckBoxItem As DevComponents.DotNetBar.CheckBoxItem
End Class
End Namespace
