Imports DevComponents.DotNetBar
Imports GartaNia.Client.UserControls
Imports GartaNia.Client.UserInterface.BaseClasses

Namespace UserInterface.Forms
Partial Public Class MetaFormsExplorerForm
    Inherits GartaNiaOffice2007RibbonForm
    Implements IHotKeysDefinable


    Friend WithEvents MainRibbon As RibbonControl
    Friend WithEvents FormDesignRibbonPanel As RibbonPanel
    Friend WithEvents FormDesignActionRibbonBar As RibbonBar
    Friend WithEvents PropertiesButtonItem As ButtonItem
    Friend WithEvents DeleteButtonItem As ButtonItem
    Friend WithEvents RefreshButtonItem As ButtonItem
    Friend WithEvents FormDesignCreateRibbonBar As RibbonBar
    Friend WithEvents NewFileDesignButton As ButtonItem
    Friend WithEvents NewTemplateDesignButton As ButtonItem
    Friend WithEvents NewDocumentDesignButton As ButtonItem
    Friend WithEvents NewDocumentCheckInDesignButton As ButtonItem
    Friend WithEvents FormDesignRibbonTabItem As RibbonTabItem
    Friend WithEvents SmallImageList As System.Windows.Forms.ImageList
    Friend WithEvents FieldDesignRibbonPanel As RibbonPanel
    Friend WithEvents FieldDesignActionRibbonBar As RibbonBar
    Friend WithEvents FieldPropertyButtonItem As ButtonItem
    Friend WithEvents FieldDeleteButtonItem As ButtonItem
    Friend WithEvents FieldRefreshButtonItem As ButtonItem
    Friend WithEvents AddStateArchiveFieldsButtonItem As ButtonItem
    Friend WithEvents AddMailRoomFieldsButtonItem As ButtonItem
    Friend WithEvents FieldDesignCreateRibbonBar As RibbonBar
    Friend WithEvents FieldDesignRibbonTabItem As RibbonTabItem
    Friend WithEvents CheckBoxDesignButtonItem As ButtonItem
    Friend WithEvents ComboBoxDesignButtonItem As ButtonItem
    Friend WithEvents DateDesignButtonItem As ButtonItem
    Friend WithEvents DoubleDesignButtonItem As ButtonItem
    Friend WithEvents IntegerDesignButtonItem As ButtonItem
    Friend WithEvents MultiLineTextBoxButtonItem As ButtonItem
    Friend WithEvents RadioButtonDesignButtonItem As ButtonItem
    Friend WithEvents TextBoxDesignButtonItem As ButtonItem
    Friend WithEvents MainNavigationPane As BorderlessNavigationPane
    Friend WithEvents FieldDesignerPanel As NavigationPanePanel
    Friend WithEvents FieldDesignerButtonItem As ButtonItem
    Friend WithEvents ExpandableSplitter1 As TransparentSplitter
    Friend WithEvents DocumentAreaTableLayoutPanel As Global.System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ExplorerTreeViewPathSelector As CrumbBar
    Public WithEvents FormDesignerTree As Global.GartaNia.Client.UI.GartaniaTreeView.Forms
    Private WithEvents FieldDesignerTree As Global.GartaNia.Client.UI.GartaniaTreeView.Fields
    Friend WithEvents LevelListView As System.Windows.Forms.ListView
    Friend WithEvents Version As System.Windows.Forms.ColumnHeader
    Friend WithEvents Created As System.Windows.Forms.ColumnHeader
    Friend WithEvents CreatedBy As System.Windows.Forms.ColumnHeader
    Friend WithEvents FormDesignerPanel As NavigationPanePanel
End Class
End Namespace
