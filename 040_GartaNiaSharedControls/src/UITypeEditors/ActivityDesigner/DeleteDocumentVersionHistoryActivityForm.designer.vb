Imports DevComponents.DotNetBar
Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeleteDocumentVersionHistoryActivityForm
	Inherits UITypeEditors.ActivityDesigner.AtomicActivityPropertiesBaseForm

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
		Me.MajorVersionCheckBox = New DevComponents.DotNetBar.Controls.CheckBoxX()
		Me.MinorVersionCheckBox = New DevComponents.DotNetBar.Controls.CheckBoxX()
		Me.SelectVersionLabel = New DevComponents.DotNetBar.LabelX()
		Me.SuspendLayout()
		'
		'MajorVersionCheckBox
		'
		'
		'
		'
		Me.MajorVersionCheckBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.MajorVersionCheckBox.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
		Me.MajorVersionCheckBox.Checked = True
		Me.MajorVersionCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
		Me.MajorVersionCheckBox.CheckValue = "Y"
		Me.MajorVersionCheckBox.Location = New System.Drawing.Point(12, 144)
		Me.MajorVersionCheckBox.Name = "MajorVersionCheckBox"
		Me.MajorVersionCheckBox.Size = New System.Drawing.Size(312, 23)
		Me.MajorVersionCheckBox.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.MajorVersionCheckBox.TabIndex = 21
		Me.MajorVersionCheckBox.Text = "1.0 Major version (publish)"
		'
		'MinorVersionCheckBox
		'
		'
		'
		'
		Me.MinorVersionCheckBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.MinorVersionCheckBox.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
		Me.MinorVersionCheckBox.Location = New System.Drawing.Point(12, 115)
		Me.MinorVersionCheckBox.Name = "MinorVersionCheckBox"
		Me.MinorVersionCheckBox.Size = New System.Drawing.Size(312, 23)
		Me.MinorVersionCheckBox.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.MinorVersionCheckBox.TabIndex = 20
		Me.MinorVersionCheckBox.TabStop = False
		Me.MinorVersionCheckBox.Text = "0.1 Minor version (draft)"
		'
		'SelectVersionLabel
		'
		'
		'
		'
		Me.SelectVersionLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.SelectVersionLabel.Location = New System.Drawing.Point(12, 86)
		Me.SelectVersionLabel.Name = "SelectVersionLabel"
		Me.SelectVersionLabel.Size = New System.Drawing.Size(312, 23)
		Me.SelectVersionLabel.TabIndex = 22
		Me.SelectVersionLabel.Text = "What kind of version would you like to check in?"
		'
		'DeleteDocumentVersionHistoryActivityForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.ClientSize = New System.Drawing.Size(454, 517)
		Me.Controls.Add(Me.MajorVersionCheckBox)
		Me.Controls.Add(Me.MinorVersionCheckBox)
		Me.Controls.Add(Me.SelectVersionLabel)
		Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Name = "DeleteDocumentVersionHistoryActivityForm"
		Me.Text = "StartWorkflow"
		Me.Controls.SetChildIndex(Me.SelectVersionLabel, 0)
		Me.Controls.SetChildIndex(Me.MinorVersionCheckBox, 0)
		Me.Controls.SetChildIndex(Me.MajorVersionCheckBox, 0)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents MajorVersionCheckBox As Controls.CheckBoxX
	Friend WithEvents MinorVersionCheckBox As Controls.CheckBoxX
	Friend WithEvents SelectVersionLabel As LabelX
End Class
End Namespace
