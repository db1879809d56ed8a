' Wraps one mail attachment as an importable document and keeps the user's choice of where it
' goes. The document model is built lazily from the parent mail, then given the attachment's name
' and an extension with a leading dot. ActionType and ParentNode select the target. Setting either
' one clears the cached tooltip and calls UpdateDocumentData, which for a new version copies the
' document type of the target found through ParentDocument. ToolTip and ParentDocument are
' computed on first read and cached until those setters reset them.
#Region "Imports"

Imports System.Drawing
Imports GartaNia.Client.Common.ImportOutlookMessages
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports System.IO
Imports Gartania.AsposeFunctions
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.UserInterface.Designer
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.Forms.Sidebar
#End Region


Public Class OutlookDocumentAttachmentClass
    Inherits OutlookDocument

#Region "Fields"

    ''' <summary>
    ''' The attachment is stored in the inherited Data slot, which the Attachment property reads
    ''' back with a cast.
    ''' </summary>
    Public Sub New(ByVal parentItem As OutlookItem, ByVal attachment As MailAttachment)
        MyBase.New(parentItem)
        Me.Attachment = attachment
    End Sub

    ''' <summary>
    ''' Gets the document for the current attachment
    ''' </summary>
    Private _Document As Fundamentals.Model.Document

    Private _Password As String

    Private _IsPasswordProtected As Boolean = False
    Private _ImportAsPasswordProtected As Boolean = False
    Private _DecryptionError As String = String.Empty

    ''' <summary>
    ''' EXIF custom data cached by OutlookDocument, so that extraction runs at most once per
    ''' attachment once it yields a value.
    ''' </summary>
    Private _ExifCustomData As String

    ''' <summary>
    ''' A new attachment starts as AttachToEmail, which ToolTip treats like no action.
    ''' </summary>
    Private _ActionType As AttachmentActionType = AttachmentActionType.AttachToEmail
    Private _ParentNode As GartaNia.Fundamentals.Model.Nodes.NodeBase
    Private _ParentDocument As Fundamentals.Model.Document

#End Region

#Region "Properties"


    ''' <summary>
    ''' On first read the model comes from CreateDocument with the parent mail, and its title,
    ''' description and extension are then replaced with the attachment's own values. Later reads
    ''' return the same instance.
    ''' </summary>
    Public Overrides Property Document(Optional ByVal fillCustomData As Boolean = False) As Fundamentals.Model.Document
        Get
            If _Document Is Nothing Then
                _Document = CreateDocument(Attachment.Email, fillCustomData)

                _Document.Title = Attachment.Name
                _Document.Description = ""
                _Document.Extension = Attachment.Extension

                'Add a dot to the beginning of extension
                If (Not String.IsNullOrEmpty(_Document.Extension)) AndAlso (Not _Document.Extension.StartsWith(".")) Then
                    _Document.Extension = "." + _Document.Extension
                End If
            End If

            ' Custom data is filled later only when asked for and still empty; the attachment
            ' branch of GetCustomDataAndDateTaken ignores both the mail and the True flag.
            If fillCustomData AndAlso String.IsNullOrEmpty(_Document.CustomData) Then
                GetCustomDataAndDateTaken(Attachment.Email, True, _Document.CustomData, _Document.DateTaken)
            End If

            Return _Document
        End Get
        Set(ByVal Value As Fundamentals.Model.Document)
            _Document = Value
        End Set
    End Property

    Public Property Attachment() As MailAttachment
        Get
            ' Backed by the inherited Data; a value there that is not a MailAttachment makes the
            ' cast throw.
            Return CType(Data, MailAttachment)
        End Get
        Set(ByVal Value As MailAttachment)
            Data = Value
        End Set
    End Property

    ''' <summary>
    ''' Is this attachment going to be imported
    ''' </summary>
    Public Property IsNeedImport() As Boolean
        Get
            Return Attachment.IsNeedImport
        End Get
        Set(ByVal Value As Boolean)
            'If the title is empty, you cannot choose to import document
            If String.IsNullOrEmpty(Title) Then
                If Value Then
                    MyApplication.MsgBox(Label.GetLabel("@Outlook_TitleBlank"), MsgBoxStyle.OkOnly, Label.GetLabel("@general_gartania"), Nothing, "")
                    Attachment.IsNeedImport = False
                    Exit Property
                End If
            End If

            Attachment.IsNeedImport = Value
        End Set
    End Property

    ''' <summary>
    ''' Extension without period
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Property Extension() As String
        Get
            ' Hides the base Extension, reading and writing the attachment rather than the
            ' document model.
            Return Attachment.Extension
        End Get
        Set(ByVal Value As String)
            Attachment.Extension = Value
        End Set
    End Property


    Public ReadOnly Property IsPdf() As Boolean
        Get
            ' True for any extension that contains 'pdf' in any case, with or without the dot.
            Return Extension.ToLower.Contains("pdf")
        End Get
    End Property

    Public Property Password() As String
        Get
            ' A missing password reads as an empty string, and DecryptionError below behaves the
            ' same way.
            If _Password Is Nothing Then
                _Password = String.Empty
            End If
            Return _Password
        End Get
        Set(ByVal value As String)
            _Password = value
        End Set
    End Property

    Public Property IsPasswordProtected() As Boolean
        Get
            Return _IsPasswordProtected
        End Get
        Set(ByVal value As Boolean)
            _IsPasswordProtected = value
        End Set
    End Property

    Public Property ImportAsPasswordProtected() As Boolean
        Get
            Return _ImportAsPasswordProtected
        End Get
        Set(ByVal value As Boolean)
            _ImportAsPasswordProtected = value
        End Set
    End Property


    Public Property DecryptionError() As String
        Get
            If _DecryptionError Is Nothing Then
                _DecryptionError = String.Empty
            End If
            Return _DecryptionError
        End Get
        Set(ByVal value As String)
            _DecryptionError = value
        End Set
    End Property

    Public ReadOnly Property DisplayName() As String
        Get
            ' Joins title and extension with exactly one dot, so 'Report' with 'pdf' or with
            ' '.pdf' both give 'Report.pdf'.
            If Extension.StartsWith(".") Then
                Return Title & Extension
            Else
                Return Title + "." + Extension
            End If
        End Get
    End Property

    Public ReadOnly Property DocumentTypeImage() As Bitmap
        Get
            If String.IsNullOrEmpty(Extension) Then
                Return My.Resources.None_16x16
            End If
            ' Reading the image also rewrites the attachment extension to start with a dot, so
            ' later reads of Extension return the dotted value.
            If Not Extension.StartsWith(".") Then
                Extension = "." & Extension
            End If

            Return Images.GetBitmap(Document.GetImage(Extension, Fundamentals.Enums.DocumentType.Unknown), Extension, Nothing)
        End Get
    End Property

    Public Shadows Property DocumentTypeId() As Integer
        Get
            Return Document.DocumentTypeId
        End Get
        Set(ByVal value As Integer)
            ' Choosing a different type turns SuppressSettingDefaultValues off so the new type's
            ' default values can apply again. The value is written to the model and to the base
            ' DocumentTypeId that OutlookDocument reads.
            If Not Document(False).DocumentTypeId = value Then
                Document(False).SuppressSettingDefaultValues() = False
            End If
            Document(False).DocumentTypeId = value
            MyBase.DocumentTypeId = value
        End Set
    End Property
    'Used to carry over the existent exif data if present when editing the title, description or document type of the attachment file
    ' date will be used as document custom data when the document is created
    Public Property ExifCustomData As String
        Get
            Return _ExifCustomData
        End Get
        Set(value As String)
            _ExifCustomData = value
        End Set
    End Property

    Public Enum AttachmentActionType
        ''' <summary>
        ''' With First and None at -1, the following members count up from 0: AttachToEmail 0,
        ''' SameLocationAsEmail 1, NewVersionToDocument 2, OtherLocation 3, Last 4 and
        ''' CreateNewDocumentInAppDataRO 5, while Ignore equals 0.
        ''' </summary>
        First = -1
        None = -1 ' another name of First: the lower bound, no action chosen
        AttachToEmail
        SameLocationAsEmail
        NewVersionToDocument
        OtherLocation
        Last
        ''' <summary>A composed PDF that becomes a new document in the read-only AppData folder; no choice of the grid.</summary>
        CreateNewDocumentInAppDataRO
        ''' <summary>
        ''' Another name of AttachToEmail (the import reads this name, the grid and the defaults set
        ''' the other): the attachment is kept with the message, as a sub-document of its document.
        ''' </summary>
        Ignore = AttachToEmail
    End Enum

    Public Property ActionType As AttachmentActionType
        Set(value As AttachmentActionType)
            ' Clearing the tooltip makes the next read rebuild it for the new action.
            _ActionType = value
            ToolTip = ""
            UpdateDocumentData()
        End Set
        Get
            Return _ActionType
        End Get
    End Property

    Public Property ParentNode As NodeBase
        Set(value As NodeBase)
            _ParentNode = value
            ' A new node invalidates both the cached parent document and the tooltip.
            _ParentDocument = Nothing
            ToolTip = ""
            UpdateDocumentData()
        End Set
        Get
            Return _ParentNode
        End Get
    End Property
    ''' <summary>
    ''' ParentNode property must be used when the ActionType is new version to document or other location.
    ''' In case ActionType is new version to document, the ParentNode has to be of the type of the Nodes.Document.
    ''' In case ActionType is other location, the ParentNode has to be of the type Nodes.File or Nodes.FileFolder
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ParentNodeIsSet() As Boolean
        Get
            ' Any action other than these two gives False, even when a node is set.
            If ActionType = AttachmentActionType.NewVersionToDocument Then
                If ParentNode Is Nothing OrElse Not (TypeOf ParentNode Is GartaNia.Fundamentals.Model.Nodes.Document) Then
                    Return False
                Else
                    Return True
                End If
            End If
            If ActionType = AttachmentActionType.OtherLocation Then
                If ParentNode IsNot Nothing Then
                    If TypeOf ParentNode Is GartaNia.Fundamentals.Model.Nodes.File OrElse TypeOf ParentNode Is GartaNia.Fundamentals.Model.Nodes.FileFolder Then
                        Return True
                    End If
                End If
            End If
            Return False
        End Get
    End Property

    Public Property ParentDocument As Fundamentals.Model.Document
        Set(value As Fundamentals.Model.Document)
            _ParentDocument = value
        End Set
        Get
            If _ParentDocument Is Nothing Then
                ' Only a new-version action on a Document node triggers the lookup; a failed
                ' lookup returns Nothing without caching, so the next read tries again.
                If ActionType = AttachmentActionType.NewVersionToDocument AndAlso Not ParentNode Is Nothing AndAlso TypeOf ParentNode Is GartaNia.Fundamentals.Model.Nodes.Document Then
                    Dim doc As Fundamentals.Model.Document
                    Try
                        doc = ImportWizardCache.GetTargetDocumentById(ParentNode.Id)
                        _ParentDocument = doc
                    Catch
                        Return Nothing
                    End Try
                End If
            End If
            Return _ParentDocument
        End Get
    End Property

    Public Property ToolTip() As String
        Set(ByVal Value As String)
            _ToolTip = Value
        End Set
        Get
            ' Nothing compared with an enum means 0, so AttachToEmail (and Ignore) return an empty
            ' tooltip here, as does SameLocationAsEmail.
            If ActionType = Nothing Then
                Return String.Empty
            End If
            If ActionType = AttachmentActionType.SameLocationAsEmail Then
                Return String.Empty
            End If

            If ActionType = AttachmentActionType.NewVersionToDocument Then
                ' Only an empty cache is rebuilt, so a tooltip that comes out empty is recomputed
                ' on every read.
                If String.IsNullOrEmpty(_ToolTip) Then
                    If ParentNodeIsSet AndAlso Not ParentDocument Is Nothing AndAlso Not ParentDocument.LatestVersion Is Nothing Then
                        ' Shows the next major version, so a latest major version of 3 gives
                        ' '4.0'.
                        Dim version As String = CType(ParentDocument.LatestVersion.MajorVersion + 1, String) + ".0"
                        _ToolTip = ParentDocument.Title + " " + ParentDocument.Number + " " + Label.GetLabel("@General_NewVersionX", version)

                    Else
                        ' location is selected from default create new document location
                        _ToolTip = ""
                    End If
                End If
                Return _ToolTip
            End If

            If ActionType = AttachmentActionType.OtherLocation Then
                If String.IsNullOrEmpty(_ToolTip) Then
                    If ParentNodeIsSet Then
                        ' Builds the location path of the target node for the tooltip; an empty
                        ' path leaves the tooltip empty.
                        Dim locationPath As String = GartaNia.Fundamentals.Model.PathElement.GetPathString(MyApplication.Provider, ParentNode.Id, ParentNode.NodeType, False, False)
                        If Not String.IsNullOrEmpty(locationPath) Then
                            _ToolTip = Label.GetLabel("@General_ParentLocationX", locationPath)
                        Else
                            _ToolTip = ""
                        End If
                    Else
                        ' location is selected from default create new document location
                        _ToolTip = ""
                    End If
                End If
                Return _ToolTip
            End If
            Return String.Empty
        End Get
    End Property

    Private _ToolTip As String
    Public ReadOnly Property LocationButtonText() As String
        Get
            Return "..."
        End Get
    End Property

#End Region

#Region "Methods"
    Public Sub UpdateDocumentData()
        ' For a new version the attachment takes the target document's type; through the
        ' DocumentTypeId setter, this also turns default suppression off when the type changes.
        If ActionType = AttachmentActionType.NewVersionToDocument AndAlso ParentNodeIsSet AndAlso Not ParentDocument Is Nothing Then
            Me.DocumentTypeId = ParentDocument.DocumentTypeId
        End If
    End Sub

#End Region

End Class
