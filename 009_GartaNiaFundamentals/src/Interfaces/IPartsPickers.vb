' Exposes the setting for copying document parts to the parent.
Imports GartaNia.Fundamentals.Model.Setting

Namespace Interfaces
Public Interface IPartsPickers
	Property CopyDocumentPartsToParent As SettingDropDownItemNew
End Interface
End Namespace
