' String-only data holder for one business receipt: its transmission and message identifiers,
' error code and message, timestamp and status.
Namespace Model.DigitalPost
Public Class BusinessReceipt

	Public Property TransmissionId As String
	Public Property MessageUUId As String
	Public Property MessageId As String
	Public Property ErrorCode As String
	Public Property ErrorMessage As String
	Public Property TimeStamp As String
	Public Property ReceiptStatus As String


End Class
End Namespace
