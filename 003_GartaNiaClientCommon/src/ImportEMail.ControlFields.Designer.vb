Imports DevComponents.DotNetBar
Partial Class ImportEMail
    Inherits GartaNia.Client.UserInterface.BaseClasses.SimpleFormBase

    Friend WithEvents DocumentBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents AttachmentBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents EncryptionBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ErrorLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents OrganizationItemCreateToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents DataGridViewCheckBoxColumn1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents TreeControl As ImportWizardTreeControl
    Friend WithEvents MainTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents MainWizard As DevComponents.DotNetBar.Wizard
    Friend WithEvents WizardPage1 As DevComponents.DotNetBar.WizardPage
    Friend WithEvents WizardPage2 As DevComponents.DotNetBar.WizardPage
    Friend WithEvents Page2TableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Private WithEvents SaveMessageCheckBox As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents ImportAttachmentsCheckBox As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents DocumentTypeLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents EmailDataGrid As GartaNia.Client.UI.Controls.DataGridViewX
    Friend WithEvents EmailTypeColumn As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents DisplayNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents DocumentEditButton As DevComponents.DotNetBar.ButtonItem
    Private WithEvents DocumentEditAllButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents LockCheckBox As DevComponents.DotNetBar.Controls.CheckBoxX
    Private WithEvents DocumentDirectionLabelX As DevComponents.DotNetBar.LabelX
    Private WithEvents DocumentDirectionComboBoxEx As Client.UI.Controls.ComboBox
    Private WithEvents DocumentTypeComboBox As Client.UI.Controls.ComboBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents ShowDocumentBarButton As ButtonItem
    Private WithEvents AttachmentEditButton As DevComponents.DotNetBar.ButtonItem
    Private WithEvents AttachmentEditAllButton As DevComponents.DotNetBar.ButtonItem
    Private WithEvents ComposePdfButton As ButtonItem
    Friend WithEvents AttachmentsDataGrid As GridWithOneCheckBoxHeader
    Private WithEvents ResizeImageCheckBox As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents EmailGroupBox As DevComponents.DotNetBar.PanelEx
    Friend WithEvents EditEmailsBarBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents AttachmentGroupBox As DevComponents.DotNetBar.PanelEx
    Friend WithEvents EditAttachmentsBar As DevComponents.DotNetBar.RibbonBar
End Class
