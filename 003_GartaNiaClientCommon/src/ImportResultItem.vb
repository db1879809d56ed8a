' Holds the result of archiving one mail, attachment or composed PDF output item as a display row:
' what was imported, where it went, and whether it succeeded, with a localised text and icon for
' each. The two constructors fill the object fields from the source item and target node, and
' ImportResult and its message are set later, directly or through SetErrorMessage. The getters
' never return null: strings fall back to empty and bitmaps to the small Spacer image. Clone
' produces a detached copy of the row's data.
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums

Public Class ImportResultItem
    Public Property ImportResult As OutlookDocument.ImportResult
    Public ReadOnly Property ImportResultString As String
        Get
            Dim result As String = Nothing
            ' Any ImportResult value not listed here gives an empty string rather than null.
            Select Case ImportResult
                Case OutlookDocument.ImportResult.Failure : result = Label.GetLabel("@General_ArchivingFailed")
                Case OutlookDocument.ImportResult.Success : result = Label.GetLabel("@General_ArchivingFinishedSuccessfully")
                Case OutlookDocument.ImportResult.Warning : result = Label.GetLabel("@General_ArchivingFinishedWithWarnings")
            End Select
            If result Is Nothing Then result = String.Empty
            Return result
        End Get
    End Property
    Public ReadOnly Property ImportResultImage As System.Drawing.Bitmap
        Get
            Dim result As System.Drawing.Bitmap = Nothing
            Select Case ImportResult
                Case OutlookDocument.ImportResult.Success : result = Images.GetBitmap(Enums.Images.ApplyChanges, Enums.ImageResolution.Small)
                Case OutlookDocument.ImportResult.Failure : result = Images.GetBitmap(Enums.Images.CloseTab, Enums.ImageResolution.Small)
                Case OutlookDocument.ImportResult.Warning : result = Images.GetBitmap(Enums.Images.SmallWarning, Enums.ImageResolution.Small)
            End Select
            ' The Spacer fallback keeps the image column filled when the result is none of the
            ' three listed values.
            If result Is Nothing Then result = Images.GetBitmap(Enums.Images.Spacer, Enums.ImageResolution.Small)
            Return result
        End Get
    End Property
    Private _ImportResultMessage As String
    Public Property ImportResultMessage As String
        Get
            If _ImportResultMessage Is Nothing Then _ImportResultMessage = String.Empty
            Return _ImportResultMessage
        End Get
        Set(value As String)
            _ImportResultMessage = value
        End Set
    End Property
    Public Enum OutlookObjectType
        [Email]
        [Attachment]
        [ComposePdfOutputItem]
    End Enum
    Private _ObjectType As OutlookObjectType
    Public Property ObjectType As OutlookObjectType
        Get
            Return _ObjectType
        End Get
        Set(value As OutlookObjectType)
            _ObjectType = value
        End Set
    End Property
    Private _ObjectName As String
    Public Property ObjectName As String
        Get
            If _ObjectName Is Nothing Then _ObjectName = String.Empty
            Return _ObjectName
        End Get
        Set(value As String)
            _ObjectName = value
        End Set
    End Property
    ''' <summary>
    ''' Spacer is the default, so rows whose source supplies no image still get a blank icon of the
    ''' right size.
    ''' </summary>
    Private _ObjectImage As Enums.Images = Enums.Images.Spacer
    Public Property ObjectImage As Enums.Images
        Get
            Return _ObjectImage
        End Get
        Set(value As Enums.Images)
            _ObjectImage = value
        End Set
    End Property
    Public ReadOnly Property ObjectBitmap As System.Drawing.Bitmap
        Get
            Dim result As System.Drawing.Bitmap = Nothing
            ' Any exception from looking up the chosen image is swallowed, and the Spacer fallback
            ' below is used instead.
            Try
                result = Images.GetBitmap(ObjectImage, Enums.ImageResolution.Small)
            Catch : End Try
            If result Is Nothing Then result = Images.GetBitmap(Enums.Images.Spacer, Enums.ImageResolution.Small)
            Return result
        End Get
    End Property
    Private _ImportLocation As NodeBase
    Public Property ImportLocation As NodeBase
        Get
            Return _ImportLocation
        End Get
        Set(value As NodeBase)
            _ImportLocation = value
        End Set
    End Property

    Public Sub New()
        'Do not remove this constructor! Is needed for the dataset in the preview.
    End Sub
    Public Sub New(ByVal outlookDocument As OutlookDocument, ByVal selectedNode As NodeBase)
        Me.New()
        ' Only attachments are told apart; every other OutlookDocument is recorded as an Email and
        ' named by its Title rather than a DisplayName.
        If (TypeOf (outlookDocument) Is OutlookDocumentAttachmentClass) Then
            ObjectType = ImportResultItem.OutlookObjectType.Attachment
            ObjectName = CType(outlookDocument, OutlookDocumentAttachmentClass).DisplayName
        Else
            ObjectType = ImportResultItem.OutlookObjectType.Email
            ObjectName = outlookDocument.Title
        End If
        ' When outlookDocument(False) returns nothing, ObjectImage keeps its Spacer default.
        If (outlookDocument(False) IsNot Nothing) Then ObjectImage = outlookDocument(False).Image

        ImportLocation = selectedNode
    End Sub
    Public Sub New(ByVal pdfOutputItem As ComposePdf.ComposePdfOutputItem, ByVal selectedNode As NodeBase)
        Me.New()
        ObjectType = ImportResultItem.OutlookObjectType.ComposePdfOutputItem
        ObjectName = pdfOutputItem.Title
        ' As with Outlook documents, the image is taken only when Document(False) returns an
        ' object.
        If (pdfOutputItem.Document(False) IsNot Nothing) Then ObjectImage = pdfOutputItem.Document(False).Image
        ImportLocation = selectedNode
    End Sub

    ''' <summary>
    ''' Marks the row as failed together with its reason, so callers need one call instead of
    ''' setting two properties.
    ''' </summary>
    Public Sub SetErrorMessage(ByVal errorString As String)
        ImportResult = OutlookDocument.ImportResult.Failure
        ImportResultMessage = errorString
    End Sub

    ''' <summary>
    ''' ObjectImage is not among the copied properties, so the copy shows the Spacer icon.
    ''' ImportLocation is shared by reference with the original.
    ''' </summary>
    Public Function Clone() As ImportResultItem
        Return New ImportResultItem() With {
            .ObjectType = ObjectType,
            .ObjectName = ObjectName,
            .ImportResult = ImportResult,
            .ImportResultMessage = ImportResultMessage,
            .ImportLocation = ImportLocation
            }
    End Function
End Class
