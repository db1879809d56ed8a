Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetMetaFormFields
    Inherits GartaNia.SharedControls.UITypeEditors.ActivityDesigner.AtomicActivityPropertiesBaseForm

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
        Me.SetMetaFormFieldListEditor = New GartaNia.SharedControls.SetMetaFormFieldListEditor
        Me.SuspendLayout()
        '
        'SetMetaFormFieldListEditor
        '
        Me.SetMetaFormFieldListEditor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SetMetaFormFieldListEditor.Location = New System.Drawing.Point(9, 73)
        Me.SetMetaFormFieldListEditor.Name = "SetMetaFormFieldListEditor"
        Me.SetMetaFormFieldListEditor.Size = New System.Drawing.Size(436, 301)
        Me.SetMetaFormFieldListEditor.TabIndex = 1
        Me.SetMetaFormFieldListEditor.TableId = GartaNia.Fundamentals.Enums.TableId.CorrespondenceTemplate
        Me.SetMetaFormFieldListEditor.TabStop = False
        '
        'SetMetaFormFields
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(454, 551)
        Me.Controls.Add(Me.SetMetaFormFieldListEditor)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "SetMetaFormFields"
        Me.Controls.SetChildIndex(Me.SetMetaFormFieldListEditor, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SetMetaFormFieldListEditor As GartaNia.SharedControls.SetMetaFormFieldListEditor

End Class
End Namespace
