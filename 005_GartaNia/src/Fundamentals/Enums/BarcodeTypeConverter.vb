' Maps mail-room barcode types to and from fixed names, using the three constants as the shared
' vocabulary, so converting a known type to text and back returns the same type.
Namespace Fundamentals.Enums
Public Class BarcodeTypeConverter
    Public Const EnvolopeString As String = "Envolope"
    Public Const AttachmentString As String = "Attachment"
    Public Const PaperAttachmentString As String = "PaperAttachment"

    Public Shared Function ConvertBarcodeTypeToString(barcodeType As MailRoomBarcodeType) As String
        Select Case barcodeType
            Case MailRoomBarcodeType.Envelope
                Return EnvolopeString
            Case MailRoomBarcodeType.Attachment
                Return AttachmentString

            Case MailRoomBarcodeType.PaperAttachment
                Return PaperAttachmentString

        End Select

        ' Any other value gives String.Empty, which ConvertStringToBarcode maps back to Envelope.
        Return String.Empty
    End Function


    Public Shared Function ConvertStringToBarcode(barcodeString As String) As MailRoomBarcodeType
        ' Matching ignores case and expects a non-Nothing string; any text starting with the
        ' envelope name, such as "Envolope2", also counts as Envelope.
        If barcodeString.ToLower = EnvolopeString.ToLower OrElse barcodeString.ToLower.StartsWith(EnvolopeString.ToLower) Then
            Return MailRoomBarcodeType.Envelope
        End If

        If barcodeString.ToLower = AttachmentString.ToLower Then
            Return MailRoomBarcodeType.Attachment
        End If

        If barcodeString.ToLower = PaperAttachmentString.ToLower Then
            Return MailRoomBarcodeType.PaperAttachment
        End If

        ' Unmatched text, including an empty string, falls back to Envelope.
        Return MailRoomBarcodeType.Envelope
    End Function
End Class
End Namespace
