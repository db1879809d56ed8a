Namespace UserInterface.Forms
Partial Class MetaFormsExplorerForm
    Inherits GartaNia.Client.UserInterface.BaseClasses.GartaNiaOffice2007RibbonForm

    Friend WithEvents FormDesignerButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents CopyFormButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents CopyFormToWebButtonItem As DevComponents.DotNetBar.ButtonItem

    Friend WithEvents GartaNiaButtonItem As DevComponents.DotNetBar.Office2007StartButton
    Friend WithEvents ItemContainer1 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents NewTaskDesignButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem1 As DevComponents.DotNetBar.Office2007StartButton
    Friend WithEvents MainContextMenuBar As DevComponents.DotNetBar.ContextMenuBar
    Friend WithEvents MainRibbonContextButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents MinimizeRibbonButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents UserPickerDesignButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents GroupPickerDesignButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents PartPickerDesignButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents LinkDesignButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SimpleGridDesignButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents NewCompanyDesignButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents NewPersonDesignButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents NewFormDataDesignButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ContactSelectorDesignerButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemSelectorDesignerButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer6 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ItemContainer7 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ItemContainer8 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ItemContainer9 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ItemContainer10 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ItemContainer11 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents NewUserDesignButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents TemplatesRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents SetAsDefaultButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents FormulaButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents WorkflowFormRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ExportButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ImportButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents NewLetterMailingDesignButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents VersionsRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ItemContainer12 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents RemoveHistoryButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RemoveOldDesignerVersionsButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents PreviewSelectedVersionButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer13 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents RollbackToSelectedVersionButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents VersionCounter As System.Windows.Forms.ColumnHeader
    Friend WithEvents IsNewDesign As System.Windows.Forms.ColumnHeader
    Friend WithEvents RulesDesignerRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents RulesDesignerButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SkinManagerRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents SkinManagerButtonItem As DevComponents.DotNetBar.ButtonItem
End Class
End Namespace
