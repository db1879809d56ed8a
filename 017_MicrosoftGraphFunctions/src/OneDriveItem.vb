' Wraps a Microsoft Graph DriveItem for display, deriving name, extension, dates, size and folder
' flag from it, with empty strings or default values when no item is set. Next to those, the class
' holds presentation state that callers fill in themselves: bitmaps, status enums, size text and
' update results. The constructor keeps the Graph client and assigns the item through the
' SourceItem setter, so the change hook also runs at construction.
Imports GartaNia.Fundamentals.Enums
Imports Microsoft.Graph
Imports Microsoft.Graph.Models
Imports System.Drawing
Imports System.Net
Imports System.IO

Public Class OneDriveItem
#Region "Private Fields"
    Private _SourceItem As DriveItem
    Private GraphClient As GraphServiceClient
    Private _ItemType As String
    Private _FileSizeString As String

#End Region
#Region "Public properties"
    ''' <summary>
    ''' Every assignment, the constructor's included, runs SourceItemChanged afterwards; the derived
    ''' read-only properties read the field live and need no refresh.
    ''' </summary>
    Public Property SourceItem As DriveItem
    Get
        Return _SourceItem
    End Get
    Set(value As DriveItem)
        _SourceItem = value
        SourceItemChanged()
    End Set
End Property

    ''' <summary>
    ''' Empty for folders; for report.docx this returns the whole name, while Name gives report and
    ''' Extension gives .docx.
    ''' </summary>
    Public ReadOnly Property FileName As String
        Get
            If Not SourceItem Is Nothing AndAlso Not IsFolder Then
                Return SourceItem.Name
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Folders keep their full name, so a folder called v1.2 is not cut to v1.
    ''' </summary>
    Public ReadOnly Property Name As String
        Get
            If Not SourceItem Is Nothing Then
                If IsFolder Then Return SourceItem.Name
                Return System.IO.Path.GetFileNameWithoutExtension(SourceItem.Name)
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Path.GetExtension includes the leading dot and gives an empty string for names without one.
    ''' </summary>
    Public ReadOnly Property Extension As String
        Get
            If Not SourceItem Is Nothing Then
                If IsFolder Then Return String.Empty
                Return System.IO.Path.GetExtension(SourceItem.Name)
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            If Not SourceItem Is Nothing Then Return SourceItem.Description
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property Id As String
        Get
            If Not SourceItem Is Nothing Then Return SourceItem.Id
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property ETag As String
        Get
            If Not SourceItem Is Nothing Then Return SourceItem.ETag
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property IsFolder As Boolean
        Get
            ' A folder is recognised by a non-null Folder facet; with no item the getter falls
            ' through and returns False.
            If Not SourceItem Is Nothing Then Return Not SourceItem.Folder Is Nothing
        End Get
    End Property

    Public ReadOnly Property CreatedDate As DateTime
        Get
            ' Missing item or timestamp returns Nothing, which for DateTime means
            ' DateTime.MinValue, not null.
            If Not SourceItem Is Nothing AndAlso SourceItem.CreatedDateTime.HasValue Then Return SourceItem.CreatedDateTime.Value.LocalDateTime
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property LastEditedDate As DateTime
        Get
            If Not SourceItem Is Nothing AndAlso SourceItem.LastModifiedDateTime.HasValue Then Return SourceItem.LastModifiedDateTime.Value.LocalDateTime
            Return Nothing
        End Get
    End Property

    Public Property ItemType As String
        Get
            Return _ItemType
        End Get
        Set
            _ItemType = Value
        End Set
    End Property

    Public ReadOnly Property Size As Long?
        Get
            ' Nullable, so an absent item or unreported size gives Nothing rather than zero.
            If Not SourceItem Is Nothing Then Return SourceItem.Size
            Return Nothing
        End Get
    End Property

    Public Property FileSizeString As String
        Get
            Return _FileSizeString
        End Get
        Set
            _FileSizeString = Value
        End Set
    End Property

    Public Property Image_32x32 As Bitmap
    Public Property Image_16x16 As Bitmap
    Public Property DocumentId As Integer
    Public Property OneDriveStatus As OneDriveDocumentStatus = OneDriveDocumentStatus.Unknown
    Public Property OneDriveDocumentEditingStatus As OneDriveDocumentEditingStatus = OneDriveDocumentEditingStatus.NotEdited
    Public Property OneDriveStatusImage As Bitmap
    Public Property OneDriveEditingStatusImage As Bitmap
    Public Property UpdateResult As ImportResult
    Public Property OneDriveUpdateStatusImage As Bitmap
    Public Property UpdateError As String
    Public Property SmallThumbnail As System.Drawing.Image
#End Region
    Sub New(graphClient As GraphServiceClient, sourceItem As DriveItem)
        Me.GraphClient = graphClient
        Me.SourceItem = sourceItem
    End Sub
    Private Sub SourceItemChanged()

    End Sub

    ''' <summary>
    ''' Performs a synchronous GET and decodes the body as a Bitmap; an empty URL or any failure
    ''' while requesting or decoding returns Nothing, because the exception is caught and dropped.
    ''' </summary>
    Public Function GetImageFromURL(url As String) As Bitmap
        Dim image As Bitmap
        If Not String.IsNullOrEmpty(url) Then
            Try
                Dim request As HttpWebRequest = WebRequest.Create(url)
                request.Method = "GET"
                Using response As HttpWebResponse = request.GetResponse()
                    ' Copying into memory lets the bitmap's data outlive the response closed by
                    ' Using; rewinding to zero makes decoding start at the first byte.
                    Dim buffer As New MemoryStream()
                    response.GetResponseStream().CopyTo(buffer)
                    buffer.Position = 0
                    image = New Bitmap(buffer)
                End Using
            Catch ex As Exception
            End Try
        End If
        Return image
    End Function
    Private Async Sub LoadSmallThumbnail()

    End Sub
End Class
