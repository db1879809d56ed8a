Namespace UserInterface.SystemForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LocateServer
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LocateServer))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.RetryButton = New System.Windows.Forms.Button()
        Me.DetailsButton = New System.Windows.Forms.Button()
        Me.DoCancelButton = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ErrorLabel = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ExceptionGroupBox = New System.Windows.Forms.GroupBox()
        Me.ExceptionTextBox = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ExceptionGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 5
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.RetryButton, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.DetailsButton, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.DoCancelButton, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(336, 141)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(320, 33)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'RetryButton
        '
        Me.RetryButton.AutoSize = True
        Me.RetryButton.Location = New System.Drawing.Point(3, 3)
        Me.RetryButton.Name = "RetryButton"
        Me.RetryButton.Size = New System.Drawing.Size(87, 27)
        Me.RetryButton.TabIndex = 0
        Me.RetryButton.Text = "Retry"
        Me.RetryButton.UseVisualStyleBackColor = True
        '
        'DetailsButton
        '
        Me.DetailsButton.AutoSize = True
        Me.DetailsButton.Location = New System.Drawing.Point(200, 3)
        Me.DetailsButton.Name = "DetailsButton"
        Me.DetailsButton.Size = New System.Drawing.Size(117, 27)
        Me.DetailsButton.TabIndex = 4
        Me.DetailsButton.Text = "Details >>"
        Me.DetailsButton.UseVisualStyleBackColor = True
        '
        'DoCancelButton
        '
        Me.DoCancelButton.AutoSize = True
        Me.DoCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.DoCancelButton.Location = New System.Drawing.Point(96, 3)
        Me.DoCancelButton.Name = "DoCancelButton"
        Me.DoCancelButton.Size = New System.Drawing.Size(98, 27)
        Me.DoCancelButton.TabIndex = 1
        Me.DoCancelButton.Text = "Exit Studio"
        Me.DoCancelButton.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Computer.ico")
        '
        'ErrorLabel
        '
        Me.ErrorLabel.AutoEllipsis = True
        Me.ErrorLabel.Location = New System.Drawing.Point(100, 10)
        Me.ErrorLabel.Name = "ErrorLabel"
        Me.ErrorLabel.Size = New System.Drawing.Size(556, 128)
        Me.ErrorLabel.TabIndex = 2
        Me.ErrorLabel.Text = "GartaNia Workflow Studio cannot reach your company's GartaNia server due to netwo" & _
            "rk problems. Typical causes: " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "•" & Global.Microsoft.VisualBasic.vbTab & "You're not connec" & _
            "ted to WiFi or network cable anymore " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "•" & Global.Microsoft.VisualBasic.vbTab & "You've lost the VP" & _
            "N connection to your company " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "•" & Global.Microsoft.VisualBasic.vbTab & "Internet provider pr" & _
            "oblems " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "•" & Global.Microsoft.VisualBasic.vbTab & "Other network related connection problems   " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Correct the probl" & _
            "em and 'Retry'. Contact your company's IT or network administrator if the problem" & _
            " persists"
        '
        'PictureBox1
        '
        Me.PictureBox1.ErrorImage = My.Resources.Resources.Gear_32x32
        Me.PictureBox1.Image = My.Resources.Resources.Gear_32x32
        Me.PictureBox1.InitialImage = Nothing
        Me.PictureBox1.Location = New System.Drawing.Point(22, 10)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(59, 57)
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'ExceptionGroupBox
        '
        Me.ExceptionGroupBox.Controls.Add(Me.ExceptionTextBox)
        Me.ExceptionGroupBox.Location = New System.Drawing.Point(22, 180)
        Me.ExceptionGroupBox.Name = "ExceptionGroupBox"
        Me.ExceptionGroupBox.Size = New System.Drawing.Size(637, 153)
        Me.ExceptionGroupBox.TabIndex = 4
        Me.ExceptionGroupBox.TabStop = False
        Me.ExceptionGroupBox.Text = "Exception message"
        '
        'ExceptionTextBox
        '
        Me.ExceptionTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExceptionTextBox.Location = New System.Drawing.Point(3, 19)
        Me.ExceptionTextBox.Multiline = True
        Me.ExceptionTextBox.Name = "ExceptionTextBox"
        Me.ExceptionTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ExceptionTextBox.Size = New System.Drawing.Size(631, 131)
        Me.ExceptionTextBox.TabIndex = 2
        '
        'LocateServer
        '
        Me.AcceptButton = Me.RetryButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(675, 335)
        Me.Controls.Add(Me.ExceptionGroupBox)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ErrorLabel)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LocateServer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "GartaNia Server not available"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ExceptionGroupBox.ResumeLayout(False)
        Me.ExceptionGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents RetryButton As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents DoCancelButton As System.Windows.Forms.Button
    Friend WithEvents ErrorLabel As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ExceptionGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ExceptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DetailsButton As System.Windows.Forms.Button
End Class
End Namespace
