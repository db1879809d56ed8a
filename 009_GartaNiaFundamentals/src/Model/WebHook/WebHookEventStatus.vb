Namespace Model.WebHook
''' <summary>
''' Enumeration of statuses of web hook events.
''' </summary>
Public Enum WebHookEventStatus
	''' <summary>
	''' Values follow position, from NotStarted = 0 to Aborted = 4, so reordering changes them.
	''' </summary>
	NotStarted

	Running

	Succeeded

	Failed

	Aborted
End Enum
End Namespace
