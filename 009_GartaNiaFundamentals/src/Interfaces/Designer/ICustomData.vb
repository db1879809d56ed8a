' Object with a custom data string, saved globally or per user.
Namespace Interfaces.Designer
Public Interface ICustomData
	Property CustomData As String
	Sub CustomDataObjectSave()
	Sub CustomDataObjectSaveByUserId(userId As Integer)
End Interface
End Namespace
