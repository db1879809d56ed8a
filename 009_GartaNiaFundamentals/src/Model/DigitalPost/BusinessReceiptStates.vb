' Data holder linking a message UUID to its full JSON data, a CPR value and a document id, all set
' together by the four-argument constructor.
Namespace Model.DigitalPost
Public Class BusinessReceiptStates

	Public FullDataJson As String

	Public MessageUUID As String
	Public CPR As String

	Public DocumentId As Integer
	Public Sub New()

	End Sub
	Public Sub New(messageUUID As String, fullDataJson As String, CPR As String, documentId As Integer)

		Me.MessageUUID = messageUUID
		Me.FullDataJson = fullDataJson
		Me.CPR = CPR
		Me.DocumentId = documentId

	End Sub

End Class

End Namespace
