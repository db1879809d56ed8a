Namespace Enums
''' <summary>
''' Explicit values 0 to 5; None = 0 is the unset default.
''' </summary>
Public Enum SourceOfCallTheMethod
	None = 0
	OUTree_AfterNodeSelect = 1
	Tab_CheckedChanged = 2
	OrganizationButtonItem_Click = 3
	Action_AfterExectute = 4
	OUTree_GotFocus = 5
    ' Further members that callers use, numbered after the last value in order of first use.
    GartaNiaExplorerForm_GridVersions_SelectionChanged = 6
    RibbonTabChanged = Tab_CheckedChanged
    Ribbon = 8
    OrganizationButtonClick = OrganizationButtonItem_Click
    TreeNodeSelect = OUTree_AfterNodeSelect
End Enum
End Namespace
