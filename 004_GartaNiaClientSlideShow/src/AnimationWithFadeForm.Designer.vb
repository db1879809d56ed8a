<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnimationWithFadeForm
    Inherits System.Windows.Forms.Form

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
        Me.components = New System.ComponentModel.Container
        Me.BackgroundWorkerSlideShow = New System.ComponentModel.BackgroundWorker
        Me.TimerFade = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.LastButton = New System.Windows.Forms.Button
        Me.NextButton = New System.Windows.Forms.Button
        Me.StartButton = New System.Windows.Forms.Button
        Me.PrevButton = New System.Windows.Forms.Button
        Me.FirstButton = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BackgroundWorkerSlideShow
        '
        Me.BackgroundWorkerSlideShow.WorkerSupportsCancellation = True
        '
        'TimerFade
        '
        Me.TimerFade.Interval = 5
        '
        'Panel1
        '
        Me.Panel1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Panel1.Controls.Add(Me.LastButton)
        Me.Panel1.Controls.Add(Me.NextButton)
        Me.Panel1.Controls.Add(Me.StartButton)
        Me.Panel1.Controls.Add(Me.PrevButton)
        Me.Panel1.Controls.Add(Me.FirstButton)
        Me.Panel1.Location = New System.Drawing.Point(278, 616)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(258, 48)
        Me.Panel1.TabIndex = 0
        '
        'LastButton
        '
        Me.LastButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LastButton.Image = My.Resources.Resources.navigate_end_16x16
        Me.LastButton.Location = New System.Drawing.Point(201, 13)
        Me.LastButton.Name = "LastButton"
        Me.LastButton.Size = New System.Drawing.Size(41, 23)
        Me.LastButton.TabIndex = 4
        Me.LastButton.UseVisualStyleBackColor = True
        '
        'NextButton
        '
        Me.NextButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.NextButton.Image = My.Resources.Resources.navigate_right_16x16
        Me.NextButton.Location = New System.Drawing.Point(154, 13)
        Me.NextButton.Name = "NextButton"
        Me.NextButton.Size = New System.Drawing.Size(41, 23)
        Me.NextButton.TabIndex = 3
        Me.NextButton.UseVisualStyleBackColor = True
        '
        'StartButton
        '
        Me.StartButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.StartButton.Image = My.Resources.Resources.Media_Play_16x16
        Me.StartButton.Location = New System.Drawing.Point(107, 13)
        Me.StartButton.Name = "StartButton"
        Me.StartButton.Size = New System.Drawing.Size(41, 23)
        Me.StartButton.TabIndex = 2
        Me.StartButton.UseVisualStyleBackColor = True
        '
        'PrevButton
        '
        Me.PrevButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.PrevButton.Image = My.Resources.Resources.navigate_left_16x16
        Me.PrevButton.Location = New System.Drawing.Point(60, 13)
        Me.PrevButton.Name = "PrevButton"
        Me.PrevButton.Size = New System.Drawing.Size(41, 23)
        Me.PrevButton.TabIndex = 1
        Me.PrevButton.UseVisualStyleBackColor = True
        '
        'FirstButton
        '
        Me.FirstButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.FirstButton.Image = My.Resources.Resources.navigate_beginning_16x16
        Me.FirstButton.Location = New System.Drawing.Point(13, 13)
        Me.FirstButton.Name = "FirstButton"
        Me.FirstButton.Size = New System.Drawing.Size(41, 23)
        Me.FirstButton.TabIndex = 0
        Me.FirstButton.UseVisualStyleBackColor = True
        '
        'AnimationWithFadeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(837, 667)
        Me.Controls.Add(Me.Panel1)
        Me.KeyPreview = True
        Me.Name = "AnimationWithFadeForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ""
        Me.TopMost = True
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TimerFade As System.Windows.Forms.Timer
    Friend WithEvents BackgroundWorkerSlideShow As System.ComponentModel.BackgroundWorker
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents FirstButton As System.Windows.Forms.Button
    Friend WithEvents LastButton As System.Windows.Forms.Button
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents StartButton As System.Windows.Forms.Button
    Friend WithEvents PrevButton As System.Windows.Forms.Button

End Class
