Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PublishDocument
    Inherits GartaNia.SharedControls.UITypeEditors.ActivityDesigner.AtomicActivityPropertiesBaseForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PublisherSelector = New GartaNia.SharedControls.UserInterface.Controls.PublisherSelector()
        Me.SuspendLayout()
        '
        'PublisherSelector
        '
        Me.PublisherSelector.AllowNoneItem = False
        Me.PublisherSelector.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PublisherSelector.LabelText = "Get publisher as"
        Me.PublisherSelector.Location = New System.Drawing.Point(12, 73)
        Me.PublisherSelector.Name = "PublisherSelector"
        Me.PublisherSelector.Size = New System.Drawing.Size(413, 64)
        Me.PublisherSelector.TabIndex = 1
        Me.PublisherSelector.TypeOpenParentForm = GartaNia.Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.FormFactory
        Me.PublisherSelector.UserShouldHavePrimaryEmail = False
        '
        'PublishDocument
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(454, 517)
        Me.Controls.Add(Me.PublisherSelector)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "PublishDocument"
        Me.Text = "Document publisher"
        Me.Controls.SetChildIndex(Me.PublisherSelector, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PublisherSelector As GartaNia.SharedControls.UserInterface.Controls.PublisherSelector
End Class
End Namespace
