Namespace Fundamentals.Enums
    ''' <summary>
    ''' Kind of barcode sheet met in the mail room. No explicit values in the callers, so Envelope is
    ''' 0, the default that an exception record and an unknown barcode text both fall back to.
    ''' </summary>
    Public Enum MailRoomBarcodeType
        Envelope = 0
        Attachment = 1
        PaperAttachment = 2
    End Enum
End Namespace
