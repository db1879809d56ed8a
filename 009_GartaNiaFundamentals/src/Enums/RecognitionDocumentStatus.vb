Namespace Enums
''' <summary>
''' Values run 1 to 6, so zero, the unset default, names no status; compare by value.
''' </summary>
Public Enum RecognitionDocumentStatus
	Imported = 1	'(Scanned PDF exists in InboundNote Server "Data" folder and the Content is not extracted.)
	Recognized = 2	'(Document content is extracted and it could be edited in "Document Validation Form".
	Validated = 3	'(Content is validated by User and ready to export to excel file.
	History = 4		'(Document is processed and moved to Processed subfolder in InboundNote Server Folder.
	Failed = 5		'(Document import is failed)
	InProgress = 6	'(Document content is being extracted)
End Enum
End Namespace
