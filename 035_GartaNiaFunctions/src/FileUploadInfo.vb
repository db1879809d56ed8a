' Carries the state of one local file queued for upload: where it lives, its size, what kind of
' file it is, how the upload went, and which version numbers the resulting document gets. The
' constructor checks that the base folder is a prefix of the file path, derives the relative
' folder from it, then calls UpdateVersions. UpdateVersions reads UpdateVersionType, whose getter
' resolves a type from DocumentVersionUpdateInfo on first use and caches it, and sets MajorVersion
' and MinorVersion from that type and CreateDocumentType. Version numbers are recomputed only when
' UpdateVersions runs, so changing CreateDocumentType or the update info afterwards needs another
' call.
Imports System.IO
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.DocumentImport

Public Class FileUploadInfo
    Private _ParentDictionary As DictFileUploadInfo(Of String, FileUploadInfo)

#Region "Attributes Of FileUploadInfo"

    ''' <summary>
    ''' It is about path of file in user computer that wants to save it to SelveLor.
    ''' </summary>
    Private _FileFullPath As String

    ''' <summary>
    ''' This is path of base folder in user computer that user loads its contents step by step.
    ''' For example user selects a base folder and click on add files to package button each step.
    ''' The base path would be path of base folder.
    ''' </summary>
    Private _BasePath As String

    ''' <summary>
    ''' It is relative path of file in comparison with base path.
    ''' </summary>
    Private _RelativePath As String

    ''' <summary>
    ''' file size in bytes
    ''' </summary>
    Private Const NoManualFileSize As Long = -1
    ''' <summary>
    ''' -1 marks that no manual size is set; any other value, including 0, is reported by FileSize
    ''' and FileSizeString instead of the length of the file on disk.
    ''' </summary>
    Private _ManualFileSize As Long = NoManualFileSize 'file size in bytes
    ''' <summary>
    ''' True = File Uploaded Successful
    ''' Fals= File Upload Fails
    ''' </summary>
    Private _ResultUpload As Boolean = False
    Private _NeedToUpload As Boolean = True


    ''' <summary>
    ''' contains Current Document Model
    ''' </summary>
    Private _Document As GartaNia.Fundamentals.Model.Document

    Private _Status As String = String.Empty

    Private _IsValid As Boolean = True

    ''' <summary>
    ''' Includes any data the developer wants to link to this job
    ''' </summary>
    Private _Tag As Object

    Private _EmailKey As String = ""

    ''' <summary>
    ''' Keeps the enum's default value until a caller sets it, and the constructor's UpdateVersions
    ''' call reads it in that state, so a type set later takes effect only after UpdateVersions runs
    ''' again.
    ''' </summary>
    Private _CreateDocumentType As CreateDocumentType

    ''' <summary>
    ''' This is temporarily variable and is used in WebForm1.aspx for assigning minor version to new document or old document.
    ''' </summary>
    Private _MinorVersion As Integer
    Private _MajorVersion As Integer

    ''' <summary>
    ''' This is error message if upload fails.
    ''' Can contain html
    ''' </summary>
    Private _ErrorMessage As String
    ''' <summary>
    ''' Total information about update version action include info about a existing document.
    ''' </summary>
    Private _DocumentVersionUpdateInfo As DocumentVersionUpdateInfo
    ''' <summary>
    ''' This property determines type of versioning.
    ''' </summary>
    Private _UpdateVersionType As UpdateVersionType
    ''' <summary>
    ''' The Comment that user wants to enter it for new version.
    ''' </summary>
    Private _UpdateVersionComment As String

    Private _ParentFileUploadInfo As FileUploadInfo

#End Region

#Region "Constructors And Finilizers"

    ''' <summary>
    ''' basePath is optional and must be a prefix of fileFullPath, otherwise ArgumentException is
    ''' thrown; when it is Nothing, RelativePath stays Nothing. The update info is stored in the
    ''' field rather than through the property, so the setter's type resolution does not run here;
    ''' the getter does that work when UpdateVersions reads the type.
    ''' </summary>
    Public Sub New(ByVal fileFullPath As String, ByVal parentDictionary As DictFileUploadInfo(Of String, FileUploadInfo), Optional ByVal tag As Object = Nothing, Optional ByVal basePath As String = Nothing, Optional ByVal documentVersionUpdateInfo As DocumentVersionUpdateInfo = Nothing)
        _FileFullPath = fileFullPath
        _Tag = tag
        _UpdateVersionType = GartaNia.Fundamentals.Enums.UpdateVersionType.Unknown
        _DocumentVersionUpdateInfo = documentVersionUpdateInfo
        If basePath IsNot Nothing Then
            ' The comparison ignores case under the current culture, so base "C:\Data" accepts
            ' "c:\data\a.txt".
            If Not fileFullPath.StartsWith(basePath, StringComparison.CurrentCultureIgnoreCase) Then
                Throw New ArgumentException("basePath must be a part of fileFullPath")
            End If
        End If

        _BasePath = basePath
        If _BasePath IsNot Nothing Then
            ' Cuts the base off the file's folder: file "C:\Base\Sub\a.txt" with base "C:\Base"
            ' gives "\Sub", which becomes "Sub" once the separator is dropped. Math.Min keeps
            ' Substring in range when the base extends into the file name, and then the relative
            ' path is empty.
            _RelativePath = Me.DirectoryName.Substring(Math.Min(_BasePath.Length, Me.DirectoryName.Length))
            ' Only one leading separator is removed, and either the primary or the alternate
            ' separator character is accepted.
            If _RelativePath.StartsWith(Path.DirectorySeparatorChar) OrElse _RelativePath.StartsWith(Path.AltDirectorySeparatorChar) Then
                _RelativePath = _RelativePath.Substring(1)
            End If
        End If
        ' Runs last because it needs the update info stored above; with no info the type stays
        ' Unknown and both versions stay 0.
        UpdateVersions()
    End Sub

#End Region

#Region "Methods & Properties"

#Region "FilePath and FileSize and FileExtensions"

    Public Property ParentDictionary As DictFileUploadInfo(Of String, FileUploadInfo)
        Get
            Return _ParentDictionary
        End Get
        Set(value As DictFileUploadInfo(Of String, FileUploadInfo))
            _ParentDictionary = value
        End Set
    End Property

    Public ReadOnly Property FileFullPath As String
        Get
            Return _FileFullPath
        End Get
    End Property

    Public ReadOnly Property FileName As String
        Get
            If Not String.IsNullOrEmpty(_FileFullPath) Then
                Return Path.GetFileName(_FileFullPath)
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Also feeds the relative-path calculation in the constructor; an unset path gives an empty
    ''' string instead of a Path call.
    ''' </summary>
    Public ReadOnly Property DirectoryName As String
        Get
            If Not String.IsNullOrEmpty(_FileFullPath) Then
                Return Path.GetDirectoryName(_FileFullPath)
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Public ReadOnly Property BasePath As String
        Get
            Return _BasePath
        End Get
    End Property

    Public ReadOnly Property RelativePath As String
        Get
            Return _RelativePath
        End Get
    End Property

    Public Property ManualFileSize As Long
        Get
            Return _ManualFileSize
        End Get
        Set(value As Long)
            _ManualFileSize = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same precedence as FileSize: the manual size first, then the file on disk, and "0
    ''' kb" when neither applies. The flag is passed through to FileSize.
    ''' </summary>
    Public ReadOnly Property FileSizeString(Optional ByVal plusSizeOfOnenoteSectionFiles As Boolean = False) As String
        Get
            If ManualFileSize <> NoManualFileSize Then
                Return GartaNia.Fundamentals.Functions.String.FileSizeToString(ManualFileSize)
            ElseIf File.FileExists(_FileFullPath) Then
                Return GartaNia.Fundamentals.Functions.String.FileSizeToString(FileSize(plusSizeOfOnenoteSectionFiles))
            Else
                Return "0 kb"
            End If
        End Get
    End Property

    ''' <summary>
    ''' With the flag set, adds the lengths of every file in the same folder that
    ''' IsOneNoteSectionFile accepts, then this file's own length. Example: a 100-byte file that the
    ''' helper does not flag, next to section files of 50 and 30 bytes, gives 180, and 100 without
    ''' the flag.
    ''' </summary>
    Public ReadOnly Property FileSize(Optional ByVal plusSizeOfOnenoteSectionFiles As Boolean = False) As Long
        Get
            If ManualFileSize <> NoManualFileSize Then
                Return ManualFileSize
            ElseIf File.FileExists(_FileFullPath) Then
                Dim result As Long = 0
                If plusSizeOfOnenoteSectionFiles Then
                    result += Directory.GetFiles(System.IO.Path.GetDirectoryName(_FileFullPath)).Sum(Function(x) If(GartaNia.Fundamentals.Functions.IO.Path.IsOneNoteSectionFile(x), New FileInfo(x).Length, 0L))
                End If

                result += New FileInfo(_FileFullPath).Length

                Return result
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property IsDocumentImage As Boolean
        Get
            Return Gartania.StringHelperFunctions.ExtensionHelper.IsDocumentImage(_FileFullPath)
        End Get
    End Property

    Public ReadOnly Property IsDocumentVideo As Boolean
        Get
            Return Gartania.StringHelperFunctions.ExtensionHelper.IsDocumentVideo(_FileFullPath)
        End Get
    End Property

    Public ReadOnly Property IsDocumentMedia As Boolean
        Get
            ' True when either the image check or the video check accepts the path.
            Return IsDocumentImage OrElse IsDocumentVideo
        End Get
    End Property

    Public ReadOnly Property IsDocumentEmail As Boolean
        Get
            Return Gartania.StringHelperFunctions.ExtensionHelper.IsDocumentEmail(_FileFullPath)
        End Get
    End Property

#End Region

#Region "Update Info"

    Public Property ResultUpload As Boolean
        Get
            Return _ResultUpload
        End Get
        Set(value As Boolean)
            _ResultUpload = value
        End Set
    End Property

    Public Property NeedToUpload As Boolean
        Get
            Return _NeedToUpload
        End Get
        Set(value As Boolean)
            _NeedToUpload = value
        End Set
    End Property

    Public Property Document As GartaNia.Fundamentals.Model.Document
        Get
            Return _Document
        End Get
        Set(value As GartaNia.Fundamentals.Model.Document)
            _Document = value
        End Set
    End Property

    Public Property Status As String
        Get
            Return _Status
        End Get
        Set(value As String)
            _Status = value
        End Set
    End Property

    Public Property IsValid As Boolean
        Get
            Return _IsValid
        End Get
        Set(value As Boolean)
            _IsValid = value
        End Set
    End Property

    Public Property Tag As Object
        Get
            Return _Tag
        End Get
        Set(value As Object)
            _Tag = value
        End Set
    End Property

    Public Property EmailKey As String
        Get
            Return _EmailKey
        End Get
        Set(value As String)
            _EmailKey = value
        End Set
    End Property

    Public Property CreateDocumentType As CreateDocumentType
        Get
            Return _CreateDocumentType
        End Get
        Set(value As CreateDocumentType)
            _CreateDocumentType = value
        End Set
    End Property

    Public Property MinorVersion As Integer
        Get
            Return _MinorVersion
        End Get
        Set(value As Integer)
            _MinorVersion = value
        End Set
    End Property
    Public Property MajorVersion As Integer
        Get
            Return _MajorVersion
        End Get
        Set(value As Integer)
            _MajorVersion = value
        End Set
    End Property


    Public Property ErrorMessage As String
        Get
            Return _ErrorMessage
        End Get
        Set(value As String)
            _ErrorMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Resolves the type only for an existing document whose type is still Unknown: publish
    ''' permission wins over draft permission, and neither gives NewDocument. A Nothing value is
    ''' accepted because IsExistingDocument then reports false. Version numbers are not recomputed
    ''' here.
    ''' </summary>
    Public Property DocumentVersionUpdateInfo As DocumentVersionUpdateInfo
        Get
            Return _DocumentVersionUpdateInfo
        End Get
        Set(value As DocumentVersionUpdateInfo)
            _DocumentVersionUpdateInfo = value
            If IsExistingDocument AndAlso _UpdateVersionType = GartaNia.Fundamentals.Enums.UpdateVersionType.Unknown Then
                If DocumentVersionUpdateInfo.PublishDocumentPermission Then
                    _UpdateVersionType = GartaNia.Fundamentals.Enums.UpdateVersionType.PublishVersion
                ElseIf DocumentVersionUpdateInfo.DraftDocumentPermission Then
                    _UpdateVersionType = GartaNia.Fundamentals.Enums.UpdateVersionType.DraftVersion
                Else
                    _UpdateVersionType = GartaNia.Fundamentals.Enums.UpdateVersionType.NewDocument
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Resolves the type lazily and caches it in the field, so the first read fixes the type until
    ''' the setter changes it. With no update info the type stays Unknown. A document that does not
    ''' exist yet becomes NewDocument, and an existing one follows the same permission order as the
    ''' DocumentVersionUpdateInfo setter.
    ''' </summary>
    Public Property UpdateVersionType As UpdateVersionType
        Get
            If _UpdateVersionType = GartaNia.Fundamentals.Enums.UpdateVersionType.Unknown AndAlso DocumentVersionUpdateInfo IsNot Nothing Then

                If IsExistingDocument Then

                    If DocumentVersionUpdateInfo.PublishDocumentPermission Then
                        _UpdateVersionType = GartaNia.Fundamentals.Enums.UpdateVersionType.PublishVersion
                    ElseIf DocumentVersionUpdateInfo.DraftDocumentPermission Then
                        _UpdateVersionType = GartaNia.Fundamentals.Enums.UpdateVersionType.DraftVersion
                    Else
                        _UpdateVersionType = GartaNia.Fundamentals.Enums.UpdateVersionType.NewDocument
                    End If
                Else
                    _UpdateVersionType = GartaNia.Fundamentals.Enums.UpdateVersionType.NewDocument
                End If
            End If
            Return _UpdateVersionType
        End Get
        Set(value As UpdateVersionType)
            _UpdateVersionType = value
        End Set
    End Property


    Public Property UpdateVersionComment As String
        Get
            Return _UpdateVersionComment
        End Get
        Set(value As String)
            _UpdateVersionComment = value
        End Set
    End Property

    ''' <summary>
    ''' False when no update info is attached, in which case UpdateVersions skips its version-update
    ''' branch.
    ''' </summary>
    Public ReadOnly Property ValidForVersionUpdate As Boolean
        Get
            Return DocumentVersionUpdateInfo IsNot Nothing AndAlso DocumentVersionUpdateInfo.ValidForVersionUpdate
        End Get
    End Property

    Public ReadOnly Property IsExistingDocument As Boolean
        Get
            Return DocumentVersionUpdateInfo IsNot Nothing AndAlso DocumentVersionUpdateInfo.IsExistingDocument
        End Get
    End Property

    Public Property ParentFileUploadInfo As FileUploadInfo
        Get
            Return _ParentFileUploadInfo
        End Get
        Set(value As FileUploadInfo)
            _ParentFileUploadInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Empty for a file that is not an existing document; otherwise the message comes from the
    ''' attached update info.
    ''' </summary>
    Public Function GetExistingDocumentErrorMessage() As String
        If IsExistingDocument Then
            Return DocumentVersionUpdateInfo.GetExistingDocumentErrorMessage()
        Else
            Return ""
        End If
    End Function

    Public Property FileIsTemporaryAndShouldBeDeleted As Boolean

    ''' <summary>
    ''' A new document starts at 0.1 as a draft and 1.0 when published; any other CreateDocumentType
    ''' leaves the numbers unchanged. An update that ValidForVersionUpdate allows builds on the
    ''' stored version, so from 2.3 a draft gives 2.4 and a publish gives 3.0. With the type
    ''' Unknown, nothing changes.
    ''' </summary>
    Public Sub UpdateVersions()
        If UpdateVersionType = GartaNia.Fundamentals.Enums.UpdateVersionType.NewDocument Then
            If CreateDocumentType = GartaNia.Fundamentals.Enums.CreateDocumentType.Draft Then
                MajorVersion = 0
                MinorVersion = 1
            ElseIf CreateDocumentType = GartaNia.Fundamentals.Enums.CreateDocumentType.Publish Then
                MajorVersion = 1
                MinorVersion = 0
            End If
        ElseIf ValidForVersionUpdate Then
            If UpdateVersionType = GartaNia.Fundamentals.Enums.UpdateVersionType.DraftVersion Then
                MajorVersion = DocumentVersionUpdateInfo.MajorVersion
                MinorVersion = DocumentVersionUpdateInfo.MinorVersion + 1
            ElseIf UpdateVersionType = GartaNia.Fundamentals.Enums.UpdateVersionType.PublishVersion Then
                MajorVersion = DocumentVersionUpdateInfo.MajorVersion + 1
                MinorVersion = 0
            End If
        End If
    End Sub

#End Region

#Region "Relations For Tree & Archive"

    Public Property RelatedNode As Object

    Public Property IsDirectory As Boolean

    Public Property IsArchive As Boolean

    Public Property IsInArchive As Boolean

    Public Property ArchiveFileName As String

    Public Property UnzipFolderPath As String

#End Region

#Region "OneDrive"

    Public Property OneDriveiD As String

    Public Property ETag As String

#End Region

#End Region
End Class
