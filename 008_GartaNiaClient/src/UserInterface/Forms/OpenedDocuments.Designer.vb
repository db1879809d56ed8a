Namespace UserInterface.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OpenedDocuments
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
        Me.MainLabelX = New DevComponents.DotNetBar.LabelX()
        Me.OpenedDocumentListViewEx = New DevComponents.DotNetBar.Controls.ListViewEx()
        Me.OpenedDocumentImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ExitButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.CancelButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.SuspendLayout()
        '
        'MainLabelX
        '
        Me.MainLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainLabelX.Location = New System.Drawing.Point(12, 12)
        Me.MainLabelX.Name = "MainLabelX"
        Me.MainLabelX.Size = New System.Drawing.Size(553, 70)
        Me.MainLabelX.TabIndex = 0
        Me.MainLabelX.Text = "LabelX1"
        Me.MainLabelX.WordWrap = True
        '
        'OpenedDocumentListViewEx
        '
        Me.OpenedDocumentListViewEx.BackColor = System.Drawing.Color.White
        Me.OpenedDocumentListViewEx.Border.Class = "ListViewBorder"
        Me.OpenedDocumentListViewEx.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OpenedDocumentListViewEx.DisabledBackColor = System.Drawing.Color.Empty
        Me.OpenedDocumentListViewEx.ForeColor = System.Drawing.Color.Black
        Me.OpenedDocumentListViewEx.Location = New System.Drawing.Point(12, 88)
        Me.OpenedDocumentListViewEx.Name = "OpenedDocumentListViewEx"
        Me.OpenedDocumentListViewEx.Size = New System.Drawing.Size(553, 152)
        Me.OpenedDocumentListViewEx.SmallImageList = Me.OpenedDocumentImageList
        Me.OpenedDocumentListViewEx.TabIndex = 1
        Me.OpenedDocumentListViewEx.UseCompatibleStateImageBehavior = False
        Me.OpenedDocumentListViewEx.View = System.Windows.Forms.View.List
        '
        'OpenedDocumentImageList
        '
        Me.OpenedDocumentImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.OpenedDocumentImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.OpenedDocumentImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'ExitButtonX
        '
        Me.ExitButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ExitButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ExitButtonX.Location = New System.Drawing.Point(409, 246)
        Me.ExitButtonX.Name = "ExitButtonX"
        Me.ExitButtonX.Size = New System.Drawing.Size(75, 23)
        Me.ExitButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ExitButtonX.TabIndex = 2
        Me.ExitButtonX.Text = "Exit"
        '
        'CancelButtonX
        '
        Me.CancelButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CancelButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.CancelButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButtonX.Location = New System.Drawing.Point(490, 246)
        Me.CancelButtonX.Name = "CancelButtonX"
        Me.CancelButtonX.Size = New System.Drawing.Size(75, 23)
        Me.CancelButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.CancelButtonX.TabIndex = 3
        Me.CancelButtonX.Text = "Cancel"
        '
        'OpenedDocuments
        '
        Me.AcceptButton = Me.ExitButtonX
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CancelButtonX
        Me.ClientSize = New System.Drawing.Size(577, 280)
        Me.Controls.Add(Me.CancelButtonX)
        Me.Controls.Add(Me.ExitButtonX)
        Me.Controls.Add(Me.OpenedDocumentListViewEx)
        Me.Controls.Add(Me.MainLabelX)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OpenedDocuments"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "OpenedDocuments"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents OpenedDocumentListViewEx As DevComponents.DotNetBar.Controls.ListViewEx
    Friend WithEvents ExitButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents CancelButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents OpenedDocumentImageList As System.Windows.Forms.ImageList
End Class
End Namespace
