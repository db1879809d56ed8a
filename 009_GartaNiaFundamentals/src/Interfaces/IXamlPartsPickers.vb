' XAML parts picker: the copy-to-parent setting, a flag for whether the copy is supported, and the
' table id of the parts.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Setting

Namespace Interfaces
Public Interface IXamlPartsPickers
	Property CopyDocumentPartsToParent As SettingDropDownItemNew
	Property SupportCopyPartsToParent As Boolean
	Property PartTableId As TableId

End Interface
End Namespace
