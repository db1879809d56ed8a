Namespace Model.WebHook
''' <summary>
''' <para>Enumeration of types of web hook events.</para>
''' 
''' <para>Warning: Need add new ones always to end alphabetically else break db webhook events!</para>
''' 
''' <para>Warning: When hide or show webhook must have possibility show old webhook events for followed webhook events and when hide only not use for register!</para>
''' </summary>
Public Enum WebHookEventType
	''' <summary>
	''' This value lies outside every event block.
	''' </summary>
	None = -1

	''' <summary>
	''' Each entity owns a block of 1000 values that count up from its First marker. For example,
	''' OnCaseCreated = 1, OnDocumentPropertiesCreated = 1001 and OnFormSigned = 1008. New members
	''' go before the block's Last marker.
	''' </summary>
	OnCaseFirst = 0
	OnCaseCreated
	OnCaseUpdated
	OnCaseDiscarded
	OnCaseArchived
	OnCaseUnarchived
	OnCaseLast = 999

	OnDocumentFirst = 1000
	OnDocumentPropertiesCreated
	OnDocumentPropertiesUpdated
	OnDocumentDraftVersionCreated
	OnDocumentPublishedVersionCreated
	OnDocumentCreated
	OnDocumentDiscarded
	OnDocumentTrashed
	OnFormSigned
	OnDocumentArchived
	OnDocumentUnarchived
	OnDocumentVersionCreated
	OnDocumentVersionModified
	OnDocumentCheckedOut
	OnDocumentCheckedIn
	OnDocumentLast = 1999

	OnPersonFirst = 2000
	OnPersonCreated
	OnPersonUpdated
	OnPersonLast = 2999

	OnCompanyFirst = 3000
	OnCompanyCreated
	OnCompanyUpdated
	OnCompanyLast = 3999

	OnCaseConversationFirst = 4000
	OnCaseConversationCreated
	OnCaseConversationUpdated
	OnCaseConversationDeleted
	OnCaseConversationLast = 4999
End Enum
End Namespace
