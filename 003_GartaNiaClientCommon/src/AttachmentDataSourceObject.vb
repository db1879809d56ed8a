' Presents either an Outlook document attachment or a composed-PDF output item through one shared
' set of properties, so callers can handle both kinds alike. The constructor stores whichever
' object it is given in a single field. Each member checks for the Outlook attachment first, then
' the PDF output item, and otherwise returns a fixed default such as an empty string, Nothing,
' False, 0 or a placeholder image. Setters forward the value to whichever object is present and do
' nothing when neither is. The archive, image, video, daily-mail and email-attachment flags are
' worked out only for Outlook attachments and are False for PDF items, and disposal releases only
' a wrapped PDF output item.
Imports GartaNia.Fundamentals.ExternalObjects
Imports GartaNia.Fundamentals.Model.DocumentImport
Imports GartaNia.Client.Common.ComposePdf
Imports GartaNia.Client.Common.ImportOutlookMessages

Public Class AttachmentDataSourceObject
    Implements IDisposable

#Region "Init"

    ''' <summary>
    ''' Holds the wrapped object, set only by the public constructors and cleared only by
    ''' ClearMemory. The two typed accessors below recover it by type test, so at most one of them
    ''' is non-Nothing at any time.
    ''' </summary>
    Private _Item As Object
    Private Property Item As Object
        Get
            Return _Item
        End Get
        Set(ByVal value As Object)
            _Item = value
        End Set
    End Property
    Public ReadOnly Property OutlookDocumentAttachment As OutlookDocumentAttachmentClass
        Get
            ' Yields the item only when it is an OutlookDocumentAttachmentClass and Nothing
            ' otherwise. Every forwarding member tests this result first to choose its branch.
            If Item IsNot Nothing AndAlso TypeOf (Item) Is OutlookDocumentAttachmentClass Then
                Return Item
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property ComposePdfOutputItem As ComposePdfOutputItem
        Get
            ' Yields the item only when it is the PDF output item type. Members fall through to
            ' this branch when the Outlook test has already failed.
            If Item IsNot Nothing AndAlso TypeOf (Item) Is ComposePdfOutputItem Then
                Return Item
            Else
                Return Nothing
            End If
        End Get
    End Property


    ''' <summary>
    ''' Kept private so that outside code can only build a wrapper around one of the two supported
    ''' item types.
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal outlookDocumentAttachment As OutlookDocumentAttachmentClass)
        MyBase.New()
        Item = outlookDocumentAttachment
    End Sub

    Public Sub New(ByVal composePdfOutputItem As ComposePdfOutputItem)
        MyBase.New()
        Item = composePdfOutputItem
    End Sub

    ''' <summary>
    ''' Delegates to the wrapped item's own Edit and passes its result back. It returns False when
    ''' nothing is wrapped, which includes the case where ClearMemory has already dropped a PDF
    ''' item.
    ''' </summary>
    Public Function Edit() As Boolean
        If OutlookDocumentAttachment IsNot Nothing Then
            Return OutlookDocumentAttachment.Edit()
        ElseIf ComposePdfOutputItem IsNot Nothing Then
            Return ComposePdfOutputItem.Edit()
        End If
        Return False
    End Function
    ''' <summary>
    ''' Set after the first Dispose so that ClearMemory runs at most once.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The disposing argument is not consulted, so cleanup is the same however Dispose is
        ' reached. Any exception from ClearMemory is swallowed, so disposal never throws and the
        ' flag is still set.
        If Not Me.disposedValue Then
            Try
                Me.ClearMemory()
            Catch
            End Try
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Only a PDF output item is disposed and dropped. An Outlook attachment stays in Item, so
    ''' after Dispose the wrapper keeps answering from it, whereas a cleared PDF wrapper falls back
    ''' to every default.
    ''' </summary>
    Protected Overridable Sub ClearMemory()
        If ComposePdfOutputItem IsNot Nothing Then
            ComposePdfOutputItem.Dispose()
            Item = Nothing
        End If
    End Sub
#End Region

#Region "Properties"
    Public Property Title() As String
        Get
            If OutlookDocumentAttachment IsNot Nothing Then
                Return OutlookDocumentAttachment.Title
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                Return ComposePdfOutputItem.Title
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            If OutlookDocumentAttachment IsNot Nothing Then
                OutlookDocumentAttachment.Title = value
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                ComposePdfOutputItem.Title = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter reads from either item type, but the setter writes only to an Outlook attachment.
    ''' Setting an extension on a wrapped PDF item is ignored, and the getter keeps returning that
    ''' item's own value.
    ''' </summary>
    Public Property Extension() As String
        Get
            If OutlookDocumentAttachment IsNot Nothing Then
                Return OutlookDocumentAttachment.Extension
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                Return ComposePdfOutputItem.Extension
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            If OutlookDocumentAttachment IsNot Nothing Then
                OutlookDocumentAttachment.Extension = value
            End If
        End Set
    End Property

    Public ReadOnly Property DisplayName() As String
        Get
            If OutlookDocumentAttachment IsNot Nothing Then
                Return OutlookDocumentAttachment.DisplayName
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                Return ComposePdfOutputItem.DisplayName
            Else
                Return String.Empty
            End If
        End Get
    End Property
    Public Property Document() As Fundamentals.Model.Document
        Get
            If OutlookDocumentAttachment IsNot Nothing Then
                Return OutlookDocumentAttachment.Document()
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                Return ComposePdfOutputItem.Document()
            Else
                Return Nothing
            End If
        End Get

        Set(ByVal value As Fundamentals.Model.Document)
            If OutlookDocumentAttachment IsNot Nothing Then
                OutlookDocumentAttachment.Document() = value
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                ComposePdfOutputItem.Document() = value
            End If

        End Set
    End Property


    ''' <summary>
    ''' Returning Nothing from an Integer property yields 0, so an empty wrapper reports document
    ''' type 0.
    ''' </summary>
    Public Property DocumentTypeId As Integer
        Get
            If OutlookDocumentAttachment IsNot Nothing Then
                Return OutlookDocumentAttachment.DocumentTypeId
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                Return ComposePdfOutputItem.DocumentTypeId
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Integer)
            If OutlookDocumentAttachment IsNot Nothing Then
                OutlookDocumentAttachment.DocumentTypeId = value
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                ComposePdfOutputItem.DocumentTypeId = value
            End If
        End Set
    End Property

    Public ReadOnly Property DocumentTypeImage() As Drawing.Bitmap
        Get
            If OutlookDocumentAttachment IsNot Nothing Then
                Return OutlookDocumentAttachment.DocumentTypeImage
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                Return ComposePdfOutputItem.DocumentTypeImage
            Else
                ' Shows the placeholder resource icon when no item is wrapped.
                Return My.Resources.None_16x16
            End If

        End Get
    End Property

    Public Property ActionType() As OutlookDocumentAttachmentClass.AttachmentActionType
        Get
            If OutlookDocumentAttachment IsNot Nothing Then
                Return OutlookDocumentAttachment.ActionType
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                Return ComposePdfOutputItem.ActionType
            Else
                ' Falls back to AttachToEmail, the same value a new PDF output item starts with.
                Return OutlookDocumentAttachmentClass.AttachmentActionType.AttachToEmail
            End If
        End Get
        Set(ByVal value As OutlookDocumentAttachmentClass.AttachmentActionType)
            If OutlookDocumentAttachment IsNot Nothing Then
                OutlookDocumentAttachment.ActionType = value
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                ComposePdfOutputItem.ActionType = value
            End If
        End Set
    End Property

    Public Property ParentNode() As Fundamentals.Model.Nodes.NodeBase
        Get
            If OutlookDocumentAttachment IsNot Nothing Then
                Return OutlookDocumentAttachment.ParentNode
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                Return ComposePdfOutputItem.ParentNode
            Else
                Return Nothing

            End If
        End Get
        Set(ByVal value As Fundamentals.Model.Nodes.NodeBase)
            If OutlookDocumentAttachment IsNot Nothing Then
                OutlookDocumentAttachment.ParentNode = value
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                ComposePdfOutputItem.ParentNode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read-only here, so it reflects whatever the wrapped item reports after ParentNode has been
    ''' assigned.
    ''' </summary>
    Public ReadOnly Property ParentNodeIsSet() As Boolean
        Get
            If OutlookDocumentAttachment IsNot Nothing Then
                Return OutlookDocumentAttachment.ParentNodeIsSet
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                Return ComposePdfOutputItem.ParentNodeIsSet
            Else
                Return False
            End If
        End Get
    End Property


    Public Property ParentDocument() As Fundamentals.Model.Document
        Get
            If OutlookDocumentAttachment IsNot Nothing Then
                Return OutlookDocumentAttachment.ParentDocument
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                Return ComposePdfOutputItem.ParentDocument
            Else
                Return Nothing

            End If
        End Get
        Set(ByVal value As Fundamentals.Model.Document)
            If OutlookDocumentAttachment IsNot Nothing Then
                OutlookDocumentAttachment.ParentDocument = value
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                ComposePdfOutputItem.ParentDocument = value
            End If
        End Set
    End Property
    Public Property ToolTip() As String
        Get
            If OutlookDocumentAttachment IsNot Nothing Then
                Return OutlookDocumentAttachment.ToolTip
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                Return ComposePdfOutputItem.ToolTip
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            If OutlookDocumentAttachment IsNot Nothing Then
                OutlookDocumentAttachment.ToolTip = value
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                ComposePdfOutputItem.ToolTip = value
            End If
        End Set
    End Property


    Public ReadOnly Property LocationButtonText() As String
        Get
            ' A fixed caption for a location button that is the same for every item.
            Return "..."
        End Get
    End Property

#End Region
    ''' <summary>
    ''' Reads the flag from the Outlook attachment's underlying mail attachment. PDF output items
    ''' always report False.
    ''' </summary>
    Public ReadOnly Property IsPartOfArchive() As Boolean
        Get
            If OutlookDocumentAttachment IsNot Nothing Then
                Return OutlookDocumentAttachment.Attachment.IsPartOfArchive
            Else
                Return False
            End If
        End Get
    End Property


    Public ReadOnly Property IsDocumentMedia() As Boolean
        Get
            ' True when the attachment's file name is recognised as either an image or a video.
            ' Both checks return False for PDF items, so this does too.
            Return IsDocumentImage OrElse IsDocumentVideo
        End Get
    End Property
    Public ReadOnly Property IsDocumentImage() As Boolean
        Get
            If OutlookDocumentAttachment IsNot Nothing Then
                Return StringHelperFunctions.ExtensionHelper.IsDocumentImage(OutlookDocumentAttachment.Attachment.GetFullFileName())
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property IsDocumentVideo() As Boolean
        Get
            If OutlookDocumentAttachment IsNot Nothing Then
                Return StringHelperFunctions.ExtensionHelper.IsDocumentVideo(OutlookDocumentAttachment.Attachment.GetFullFileName())
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property IsDocumentDailyMail() As Boolean
        Get
            If OutlookDocumentAttachment IsNot Nothing Then
                ' Decided from the extension of the attachment's Document, not from the
                ' attachment's file name as the image and video checks are.
                Return Fundamentals.Model.Document.IsExtensionSupportedForDailyMail(OutlookDocumentAttachment.Document().Extension)
            Else
                Return False
            End If
        End Get
    End Property


    Public ReadOnly Property IsEmailAttachment() As Boolean
        Get
            If OutlookDocumentAttachment IsNot Nothing Then
                Return OutlookDocumentAttachment.Attachment.IsEmailAttachment
            Else
                Return False
            End If
        End Get
    End Property

    Public Property IsNeedImport() As Boolean
        Get
            If OutlookDocumentAttachment IsNot Nothing Then
                Return OutlookDocumentAttachment.IsNeedImport
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                Return ComposePdfOutputItem.IsNeedImport
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            ' A blank title combined with a request to import only triggers a warning box and does
            ' not block the change. For example, with Title "" and value True, the message appears
            ' and IsNeedImport still becomes True. Clearing the flag, or setting it while a title
            ' is present, skips the warning.
            If String.IsNullOrEmpty(Title) AndAlso value = True Then
                MyApplication.MsgBox(GetLabel("@Outlook_TitleBlank"), , GetLabel("@general_gartania"))
                If OutlookDocumentAttachment IsNot Nothing Then
                    OutlookDocumentAttachment.IsNeedImport = value
                ElseIf ComposePdfOutputItem IsNot Nothing Then
                    ComposePdfOutputItem.IsNeedImport = value
                End If
            Else
                If OutlookDocumentAttachment IsNot Nothing Then
                    OutlookDocumentAttachment.IsNeedImport = value
                ElseIf ComposePdfOutputItem IsNot Nothing Then
                    ComposePdfOutputItem.IsNeedImport = value
                End If
            End If
        End Set
    End Property


    Public Property ObjectIsModified() As Boolean
        Get
            If OutlookDocumentAttachment IsNot Nothing Then
                Return OutlookDocumentAttachment.ObjectIsModified
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                Return ComposePdfOutputItem.ObjectIsModified
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If OutlookDocumentAttachment IsNot Nothing Then
                OutlookDocumentAttachment.ObjectIsModified = value
            ElseIf ComposePdfOutputItem IsNot Nothing Then
                ComposePdfOutputItem.ObjectIsModified = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored on the wrapper itself rather than forwarded, so it is independent of the wrapped item
    ''' and survives ClearMemory.
    ''' </summary>
    Private _DocumentVersionUpdateInfo As DocumentVersionUpdateInfo
    Public Property DocumentVersionUpdateInfo As DocumentVersionUpdateInfo
        Get
            Return _DocumentVersionUpdateInfo
        End Get
        Set(value As DocumentVersionUpdateInfo)
            _DocumentVersionUpdateInfo = value
        End Set
    End Property

#Region "IDisposable Support"
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' Once Dispose has run explicitly, the garbage collector is told no finalization is needed
        ' for this object.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
