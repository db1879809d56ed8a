Namespace UserInterface.SystemForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LocateServer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"", "Default server", "http://localhost/gartania/", "The default GartaNia Server for this GartaNia client"}, 0)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LocateServer))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.RetryButton = New System.Windows.Forms.Button()
        Me.MoreButton = New System.Windows.Forms.Button()
        Me.DetailsButton = New System.Windows.Forms.Button()
        Me.DoCancelButton = New System.Windows.Forms.Button()
        Me.OfflineButton = New System.Windows.Forms.Button()
        Me.ServerGroupBox = New System.Windows.Forms.GroupBox()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ErrorLabel = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ExceptionGroupBox = New System.Windows.Forms.GroupBox()
        Me.ExceptionTextBox = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.ServerGroupBox.SuspendLayout()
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
        Me.TableLayoutPanel1.Controls.Add(Me.MoreButton, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.DetailsButton, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.DoCancelButton, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OfflineButton, 4, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(392, 123)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(449, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'RetryButton
        '
        Me.RetryButton.AutoSize = True
        Me.RetryButton.Location = New System.Drawing.Point(3, 3)
        Me.RetryButton.Name = "RetryButton"
        Me.RetryButton.Size = New System.Drawing.Size(75, 23)
        Me.RetryButton.TabIndex = 0
        Me.RetryButton.Text = "Retry"
        Me.RetryButton.UseVisualStyleBackColor = True
        '
        'MoreButton
        '
        Me.MoreButton.AutoSize = True
        Me.MoreButton.Location = New System.Drawing.Point(280, 3)
        Me.MoreButton.Name = "MoreButton"
        Me.MoreButton.Size = New System.Drawing.Size(100, 23)
        Me.MoreButton.TabIndex = 2
        Me.MoreButton.Text = "Choose server >>"
        Me.MoreButton.UseVisualStyleBackColor = True
        Me.MoreButton.Visible = False
        '
        'DetailsButton
        '
        Me.DetailsButton.AutoSize = True
        Me.DetailsButton.Location = New System.Drawing.Point(174, 3)
        Me.DetailsButton.Name = "DetailsButton"
        Me.DetailsButton.Size = New System.Drawing.Size(100, 23)
        Me.DetailsButton.TabIndex = 4
        Me.DetailsButton.Text = "Details >>"
        Me.DetailsButton.UseVisualStyleBackColor = True
        '
        'DoCancelButton
        '
        Me.DoCancelButton.AutoSize = True
        Me.DoCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.DoCancelButton.Location = New System.Drawing.Point(84, 3)
        Me.DoCancelButton.Name = "DoCancelButton"
        Me.DoCancelButton.Size = New System.Drawing.Size(84, 23)
        Me.DoCancelButton.TabIndex = 1
        Me.DoCancelButton.Text = "Exit Gartania"
        Me.DoCancelButton.UseVisualStyleBackColor = True
        '
        'OfflineButton
        '
        Me.OfflineButton.Location = New System.Drawing.Point(386, 3)
        Me.OfflineButton.Name = "OfflineButton"
        Me.OfflineButton.Size = New System.Drawing.Size(60, 23)
        Me.OfflineButton.TabIndex = 5
        Me.OfflineButton.Text = "Offline"
        Me.OfflineButton.UseVisualStyleBackColor = True
        Me.OfflineButton.Visible = False
        '
        'ServerGroupBox
        '
        Me.ServerGroupBox.Controls.Add(Me.ListView1)
        Me.ServerGroupBox.Location = New System.Drawing.Point(12, 154)
        Me.ServerGroupBox.Name = "ServerGroupBox"
        Me.ServerGroupBox.Size = New System.Drawing.Size(662, 39)
        Me.ServerGroupBox.TabIndex = 1
        Me.ServerGroupBox.TabStop = False
        Me.ServerGroupBox.Text = "GartaNia servers"
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        ListViewItem1.StateImageIndex = 0
        Me.ListView1.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1})
        Me.ListView1.Location = New System.Drawing.Point(7, 19)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(657, 109)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Name = "ColumnHeader1"
        Me.ColumnHeader1.Text = ""
        Me.ColumnHeader1.Width = 22
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Name = "ColumnHeader2"
        Me.ColumnHeader2.Text = "Name"
        Me.ColumnHeader2.Width = 150
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Name = "ColumnHeader3"
        Me.ColumnHeader3.Text = "URL"
        Me.ColumnHeader3.Width = 200
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Name = "ColumnHeader4"
        Me.ColumnHeader4.Text = "Description"
        Me.ColumnHeader4.Width = 500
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
        Me.ErrorLabel.Location = New System.Drawing.Point(86, 9)
        Me.ErrorLabel.Name = "ErrorLabel"
        Me.ErrorLabel.Size = New System.Drawing.Size(585, 111)
        Me.ErrorLabel.TabIndex = 2
        Me.ErrorLabel.Text = resources.GetString("ErrorLabel.Text")
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Find_Server
        Me.PictureBox1.InitialImage = Nothing
        Me.PictureBox1.Location = New System.Drawing.Point(19, 9)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(51, 49)
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'ExceptionGroupBox
        '
        Me.ExceptionGroupBox.Controls.Add(Me.ExceptionTextBox)
        Me.ExceptionGroupBox.Location = New System.Drawing.Point(12, 199)
        Me.ExceptionGroupBox.Name = "ExceptionGroupBox"
        Me.ExceptionGroupBox.Size = New System.Drawing.Size(662, 133)
        Me.ExceptionGroupBox.TabIndex = 4
        Me.ExceptionGroupBox.TabStop = False
        Me.ExceptionGroupBox.Text = "Exception message"
        '
        'ExceptionTextBox
        '
        Me.ExceptionTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExceptionTextBox.Location = New System.Drawing.Point(3, 16)
        Me.ExceptionTextBox.Multiline = True
        Me.ExceptionTextBox.Name = "ExceptionTextBox"
        Me.ExceptionTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ExceptionTextBox.Size = New System.Drawing.Size(656, 114)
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
        Me.Controls.Add(Me.ServerGroupBox)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "LocateServer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "GartaNia Server not available"
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ServerGroupBox.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ExceptionGroupBox.ResumeLayout(False)
        Me.ExceptionGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents RetryButton As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents MoreButton As System.Windows.Forms.Button
    Friend WithEvents ServerGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents DoCancelButton As System.Windows.Forms.Button
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ErrorLabel As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ExceptionGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ExceptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DetailsButton As System.Windows.Forms.Button
    Friend WithEvents OfflineButton As System.Windows.Forms.Button

End Class
End Namespace
