Namespace UserInterface.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DebugForm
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
        Me.components = New System.ComponentModel.Container()
        Me.MessageListBox = New System.Windows.Forms.ListView()
        Me.Job = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Length = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ServiceLength = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ServerLength = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Network = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Params = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ClearButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ServiceTraceTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ParamsTextBox = New GartaNia.Client.Controls.TextBoxTrim()
        Me.MarkButton = New System.Windows.Forms.Button()
        Me.ErrorMessageLabel = New System.Windows.Forms.Label()
        Me.ErrorMessageTextBox = New GartaNia.Client.Controls.TextBoxTrim()
        Me.SuspendLayout()
        '
        'MessageListBox
        '
        Me.MessageListBox.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Job, Me.Length, Me.ServiceLength, Me.ServerLength, Me.Network, Me.Params})
        Me.MessageListBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.MessageListBox.FullRowSelect = True
        Me.MessageListBox.Location = New System.Drawing.Point(0, 0)
        Me.MessageListBox.MultiSelect = False
        Me.MessageListBox.Name = "MessageListBox"
        Me.MessageListBox.ShowItemToolTips = True
        Me.MessageListBox.Size = New System.Drawing.Size(762, 270)
        Me.MessageListBox.TabIndex = 0
        Me.MessageListBox.UseCompatibleStateImageBehavior = False
        Me.MessageListBox.View = System.Windows.Forms.View.Details
        '
        'Job
        '
        Me.Job.Text = "Job"
        Me.Job.Width = 200
        '
        'Length
        '
        Me.Length.Text = "Length"
        Me.Length.Width = 50
        '
        'ServiceLength
        '
        Me.ServiceLength.Text = "Service duration(ms)"
        Me.ServiceLength.Width = 100
        '
        'ServerLength
        '
        Me.ServerLength.Text = "Server duration (ms)"
        Me.ServerLength.Width = 100
        '
        'Network
        '
        Me.Network.Text = "Network"
        '
        'Params
        '
        Me.Params.Text = "Params"
        Me.Params.Width = 244
        '
        'ClearButton
        '
        Me.ClearButton.Location = New System.Drawing.Point(828, 109)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(75, 23)
        Me.ClearButton.TabIndex = 1
        Me.ClearButton.Text = "Clear"
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(828, 138)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 2
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'ServiceTraceTimer
        '
        Me.ServiceTraceTimer.Interval = 500
        '
        'ParamsTextBox
        '
        '
        '
        '
        Me.ParamsTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ParamsTextBox.ErrorProviderControl = Me.ParamsTextBox
        Me.ParamsTextBox.Location = New System.Drawing.Point(770, 2)
        Me.ParamsTextBox.Multiline = True
        Me.ParamsTextBox.Name = "ParamsTextBox"
        Me.ParamsTextBox.ReadOnly = True
        Me.ParamsTextBox.Size = New System.Drawing.Size(135, 66)
        Me.ParamsTextBox.TabIndex = 3
        Me.ParamsTextBox.TrimTextAtLostFocus = True
        Me.ParamsTextBox.UserFriendlyName = ""
        '
        'MarkButton
        '
        Me.MarkButton.Location = New System.Drawing.Point(828, 80)
        Me.MarkButton.Name = "MarkButton"
        Me.MarkButton.Size = New System.Drawing.Size(75, 23)
        Me.MarkButton.TabIndex = 4
        Me.MarkButton.Text = "Mark"
        Me.MarkButton.UseVisualStyleBackColor = True
        '
        'ErrorMessageLabel
        '
        Me.ErrorMessageLabel.AutoSize = True
        Me.ErrorMessageLabel.Location = New System.Drawing.Point(777, 167)
        Me.ErrorMessageLabel.Name = "ErrorMessageLabel"
        Me.ErrorMessageLabel.Size = New System.Drawing.Size(74, 13)
        Me.ErrorMessageLabel.TabIndex = 5
        Me.ErrorMessageLabel.Text = "Error message"
        '
        'ErrorMessageTextBox
        '
        '
        '
        '
        Me.ErrorMessageTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ErrorMessageTextBox.ErrorProviderControl = Me.ErrorMessageTextBox
        Me.ErrorMessageTextBox.Location = New System.Drawing.Point(780, 183)
        Me.ErrorMessageTextBox.Multiline = True
        Me.ErrorMessageTextBox.Name = "ErrorMessageTextBox"
        Me.ErrorMessageTextBox.Size = New System.Drawing.Size(125, 75)
        Me.ErrorMessageTextBox.TabIndex = 6
        Me.ErrorMessageTextBox.TrimTextAtLostFocus = True
        Me.ErrorMessageTextBox.UserFriendlyName = ""
        '
        'DebugForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(917, 270)
        Me.Controls.Add(Me.ErrorMessageTextBox)
        Me.Controls.Add(Me.ErrorMessageLabel)
        Me.Controls.Add(Me.MarkButton)
        Me.Controls.Add(Me.ParamsTextBox)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.ClearButton)
        Me.Controls.Add(Me.MessageListBox)
        Me.Name = "DebugForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DebugForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MessageListBox As System.Windows.Forms.ListView
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ServiceTraceTimer As System.Windows.Forms.Timer
    Friend WithEvents Job As System.Windows.Forms.ColumnHeader
    Friend WithEvents Length As System.Windows.Forms.ColumnHeader
    Friend WithEvents ServiceLength As System.Windows.Forms.ColumnHeader
    Friend WithEvents ServerLength As System.Windows.Forms.ColumnHeader
    Friend WithEvents Params As System.Windows.Forms.ColumnHeader
    Friend WithEvents ParamsTextBox As GartaNia.Client.Controls.TextBoxTrim
    Friend WithEvents Network As System.Windows.Forms.ColumnHeader
    Friend WithEvents MarkButton As System.Windows.Forms.Button
    Friend WithEvents ErrorMessageLabel As System.Windows.Forms.Label
    Friend WithEvents ErrorMessageTextBox As GartaNia.Client.Controls.TextBoxTrim
End Class
End Namespace
