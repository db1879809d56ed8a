' Describes one file attached to an imported mail, or the mail itself when it is imported as a
' file. It holds the name, extension, storage locations and import flags. For a real Outlook
' attachment it also holds the MIME type and attach method, read from the attachment's MAPI
' properties at construction. Media and email checks compare the extension with lists fetched
' through Label.GetLabel. The instance holds the Outlook attachment COM object and releases it on
' Dispose, which Mail calls for every entry of its Attachments list.
Imports Microsoft.Office.Interop.Outlook
Imports Gartania.StringHelperFunctions


Namespace ImportOutlookMessages
    Public Class MailAttachment
        Implements IDisposable
        Implements ICloneable

        ''' <summary>
        ''' Label key whose text IsImageAttachment searches for the extension.
        ''' </summary>
        Friend Const SupportedImagesFormat As String = "@General_extensions"

        Private _OutlookAttachment As Attachment
        Private _Email As Mail
        Public ReadOnly Property OutlookAttachment() As Microsoft.Office.Interop.Outlook.Attachment
            Get
                Return _OutlookAttachment
            End Get
        End Property
        Public ReadOnly Property Email() As Mail
            Get
                Return _Email
            End Get
        End Property


        Private _Name As String
        Private _Extension As String
        Private _FileLocation As String
        Private _ArchiveFileLocation As String
        ''' <summary>
        ''' Starts False; Mail.CountNeedImport counts the attachments on which it has been set.
        ''' </summary>
        Private _IsNeedImport As Boolean = False
        Private _IsEmbedded As Boolean
        Private _IsPartOfArchive As Boolean
        Private _GUID As String = ""
        Private _IsMainMessageForComposer As Boolean = False
        Private _MIME As String = Nothing
        ''' <summary>
        ''' Stays Unknown when no Outlook attachment is given or its attach method cannot be read or
        ''' mapped.
        ''' </summary>
        Private _AttachMethod As OutlookAttachMethod = OutlookAttachMethod.Unknown
        Public ReadOnly Property GetFullFileName() As String
            Get
                ' Dots are trimmed from the end of Name and the start of Extension so exactly one
                ' dot separates them. Name "report." with Extension ".pdf" gives "report.pdf", a
                ' blank Extension gives just "report", and a Nothing Name with ".pdf" gives
                ' ".pdf".
                Dim fileName As String = If(Me.Name, String.Empty).TrimEnd("."c)
                Dim fileExtension As String = If(Extension, String.Empty).TrimStart("."c)
                If fileExtension = "" Then
                    Return fileName
                Else
                    Return String.Format("{0}.{1}", fileName, fileExtension)
                End If
            End Get
        End Property
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal Value As String)
                _Name = Value
            End Set
        End Property


        Public Property Extension() As String
            Get

                Return _Extension
            End Get
            Set(ByVal value As String)
                ' Nothing, empty or whitespace-only values are stored unchanged, without trimming.
                If String.IsNullOrWhiteSpace(value) Then
                    _Extension = value
                    Return
                End If

                ' Any other value is trimmed and given a leading dot, so " pdf " and ".pdf" both
                ' store ".pdf". This gives IsExtensionInList and GetFullFileName a single form to
                ' work with.
                Dim trimmedExt As String = value.Trim()
                If Not trimmedExt.StartsWith(".") Then
                    trimmedExt = "." & trimmedExt
                End If

                _Extension = trimmedExt
            End Set
        End Property


        Public Property FileLocation() As String
            Get
                Return _FileLocation
            End Get
            Set(ByVal Value As String)
                _FileLocation = Value
            End Set
        End Property
        Public Property ArchiveFileLocation() As String
            Get
                Return _ArchiveFileLocation
            End Get
            Set(ByVal Value As String)
                _ArchiveFileLocation = Value
            End Set
        End Property
        Public Property IsNeedImport() As Boolean
            Get
                Return _IsNeedImport
            End Get
            Set(ByVal Value As Boolean)
                _IsNeedImport = Value
            End Set
        End Property
        Public ReadOnly Property IsMediaAttachment() As Boolean
            Get
                Return IsImageAttachment OrElse IsVideoAttachment
            End Get
        End Property


        Public ReadOnly Property IsImageAttachment() As Boolean
            Get
                If String.IsNullOrWhiteSpace(Me.Extension) Then Return False
                ' Unlike the video and email checks, this is a case-insensitive substring search
                ' over the whole label text. An extension matches whenever its text appears
                ' anywhere in that string, not only as a full entry.
                Return GartaNia.Client.Label.GetLabel(SupportedImagesFormat).IndexOf(Me.Extension, StringComparison.OrdinalIgnoreCase) > -1
            End Get
        End Property


        Public ReadOnly Property IsVideoAttachment() As Boolean
            Get
                ' The list passed through Label.GetLabel is split on ";" and each entry is
                ' compared case-insensitively, so ".MP4" matches "*.mp4".
                Return IsExtensionInList(GartaNia.Client.Label.GetLabel("*.3g2;*.3gp;*.asf;*.asx;*.avi;*.flv;*.mov;*.mp4;*.mpg;*.rm;*.swf;*.vob;*.wmv;*.m4v"), Me.Extension)
            End Get
        End Property
        Public ReadOnly Property IsEmailAttachment() As Boolean
            Get
                ' Matches ".msg" or ".eml" in any case, as whole entries of the list returned by
                ' GetLabel.
                Return IsExtensionInList(GartaNia.Client.Label.GetLabel("*.msg;*.eml"), Me.Extension)
            End Get
        End Property

        Private Shared Function IsExtensionInList(ByVal list As String, ByVal extension As String) As Boolean
            If String.IsNullOrWhiteSpace(extension) Then Return False
            ' Each entry is trimmed and compared with "*" plus the trimmed extension, ignoring
            ' case, so ".MP4" matches "*.mp4". An empty entry never matches, and a blank extension
            ' returns False before the list is split.
            For Each item As String In list.Split(";"c)
                If String.Equals(item.Trim(), "*" & extension.Trim(), StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function
        Public Property IsEmbedded() As Boolean
            Get
                Return _IsEmbedded
            End Get
            Set(ByVal Value As Boolean)
                _IsEmbedded = Value
            End Set
        End Property
        Public Property IsPartOfArchive() As Boolean
            Get
                Return _IsPartOfArchive
            End Get
            Set(ByVal Value As Boolean)
                _IsPartOfArchive = Value
            End Set
        End Property

        Public Property GUID() As String
            Get
                Return _GUID
            End Get
            Set(ByVal Value As String)
                _GUID = Value
            End Set
        End Property
        Public Property IsMainMessageForComposer() As Boolean
            Get
                Return _IsMainMessageForComposer
            End Get
            Set(ByVal Value As Boolean)
                _IsMainMessageForComposer = Value
            End Set
        End Property
        ''' <summary>
        ''' Internet-style MIME Content-Type header for the linked file.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property MIME() As String
            Get
                Return _MIME
            End Get
            Set(ByVal Value As String)
                _MIME = Value
            End Set
        End Property

        ''' <summary>
        ''' Method which is used for the attachment.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AttachMethod() As OutlookAttachMethod
            Get
                Return _AttachMethod
            End Get
            Set(ByVal Value As OutlookAttachMethod)
                _AttachMethod = Value
            End Set
        End Property

        Public Sub New(ByVal email As Mail, ByVal outlookAttachment As Attachment)
            _Email = email
            _OutlookAttachment = outlookAttachment
            ' MAPI properties are read only for a real Outlook attachment. With Nothing, as
            ' Mail.ConvertToAttachmentObject passes, MIME stays Nothing and AttachMethod stays
            ' Unknown.
            If OutlookAttachment IsNot Nothing Then SetPropertiesByOutlookAttachment()
        End Sub

#Region "IDisposable Support"


        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' Same once-only pattern as Mail: failures in ClearMemory are swallowed and the
            ' instance is still marked disposed.
            If Not Me.disposedValue Then
                Try
                    Me.ClearMemory()
                Catch
                End Try

            End If
            Me.disposedValue = True
        End Sub


        Protected Overridable Sub ClearMemory()
            If OutlookAttachment IsNot Nothing Then
                ' Releases only the Outlook attachment. The Email back-reference is left alone,
                ' because the Mail releases its own item in its ClearMemory.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(OutlookAttachment)
            End If
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' MemberwiseClone is shallow. The copy shares the same OutlookAttachment and Email
            ' references, so disposing either instance releases the COM object the other still
            ' holds.
            Return Me.MemberwiseClone()
        End Function

        Private Sub SetPropertiesByOutlookAttachment()

            If Me.OutlookAttachment Is Nothing Then Return

            'MIME
            Try
                ' A value that is not a String leaves MIME Nothing, while an exception sets
                ' String.Empty, so the two outcomes stay distinguishable.
                Dim value As Object = Me.OutlookAttachment.PropertyAccessor.GetProperty("http://schemas.microsoft.com/mapi/proptag/0x370E001E")
                MIME = TryCast(value, String)
                If MIME IsNot Nothing Then
                    MIME = MIME.Trim()
                End If
            Catch
                MIME = String.Empty
            End Try

            'Attach Method
            'See PropTagAttachMethod in the the following article -
            'http://msdn.microsoft.com/en-us/library/gg771889(v=EXCHG.80).aspx
            Dim attachMethodValue As Integer
            Try
                ' The value may arrive as Integer, Long, Short or another convertible type, and
                ' each is brought to Integer. A Nothing value leaves attachMethodValue at its
                ' default of 0.
                Dim value As Object = Me.OutlookAttachment.PropertyAccessor.GetProperty("http://schemas.microsoft.com/mapi/proptag/0x37050003")
                If TypeOf value Is Integer Then
                    attachMethodValue = DirectCast(value, Integer)
                ElseIf TypeOf value Is Long Then
                    attachMethodValue = CInt(DirectCast(value, Long))
                ElseIf TypeOf value Is Short Then
                    attachMethodValue = DirectCast(value, Short)
                ElseIf value IsNot Nothing Then
                    attachMethodValue = Convert.ToInt32(value, System.Globalization.CultureInfo.InvariantCulture)
                End If
            Catch
                ' Any failure falls back to 0. This includes an OverflowException from CInt on a
                ' Long outside the Integer range.
                attachMethodValue = 0
            End Try
            ' Only values defined in the enum are kept. For example, 5 becomes
            ' AttachEmbeddedMessage, while 0 or an undefined value such as 9 becomes Unknown.
            If System.Enum.IsDefined(GetType(OutlookAttachMethod), attachMethodValue) Then
                Me.AttachMethod = DirectCast(attachMethodValue, OutlookAttachMethod)
            Else
                Me.AttachMethod = OutlookAttachMethod.Unknown
            End If

        End Sub

        ''' <summary>
        ''' Member values must match the raw integers read in SetPropertiesByOutlookAttachment,
        ''' because the mapping is a direct cast checked with Enum.IsDefined. Unknown (0) is both
        ''' the default and the fallback.
        ''' </summary>
        Public Enum OutlookAttachMethod
            ''' <summary>
            ''' 0
            ''' </summary>
            Unknown = 0
            ''' <summary>
            ''' 1
            ''' </summary>
            AttachByValue = 1
            ''' <summary>
            ''' 2
            ''' </summary>
            AttachByReference = 2
            ''' <summary>
            ''' 3 (Embedded bitmap image, does not appear in file list.)
            ''' </summary>
            AttachByRefResolve = 3
            ''' <summary>
            ''' 4
            ''' </summary>
            AttachByRefOnly = 4
            ''' <summary>
            ''' 5
            ''' </summary>
            AttachEmbeddedMessage = 5
            ''' <summary>
            ''' 6
            ''' </summary>
            AttachOle = 6
        End Enum
    End Class

End Namespace
