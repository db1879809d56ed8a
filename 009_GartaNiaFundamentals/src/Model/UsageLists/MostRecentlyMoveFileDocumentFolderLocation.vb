' MostRecentlyMoveFileDocumentFolderLocation holds the data for one most-recently-used entry that
' points at a file or folder location. That data is the table id, display name, description,
' folder type, file id and several flags. It adds no behaviour beyond storing the values. Its
' provider goes to MostRecentlyUsedBaseItem, and its constructor is Friend, so only code in this
' assembly creates entries.
Option Strict On
Option Explicit On
Option Infer Off

Imports GartaNia.Fundamentals.Enums


Namespace Model.UsageLists

  Public Class MostRecentlyMoveFileDocumentFolderLocation
    Inherits MostRecentlyUsedBaseItem

#Region "Private"


#End Region

#Region "Private Parameters"

#End Region

#Region "Public Properties"

    Private _TableId As TableId
    Public Property TableId As TableId
      Get
        Return _TableId
      End Get
      Set(ByVal value As TableId)
        _TableId = value
      End Set
    End Property
    Private _DisplayName As String
    Public Property DisplayName As String
      Get
        ' VB identifiers are case-insensitive, so _displayName here is the same field as
        ' _DisplayName declared above.
        Return _displayName
      End Get
      Friend Set(ByVal value As String)
        _displayName = value
      End Set
    End Property
    Private _Description As String
    Public Property Description As String
      Get
        Return _Description
      End Get
      Set(ByVal value As String)
        _Description = value
      End Set
    End Property
    ''' <summary>
    ''' The type is the FolderTypes enum nested in FileFolder, so valid values are whatever that
    ''' enum defines.
    ''' </summary>
    Private _FolderType As FileFolder.FolderTypes
    Public Property FolderType As FileFolder.FolderTypes
      Get
        Return _FolderType
      End Get
      Set(ByVal value As FileFolder.FolderTypes)
        _FolderType = value
      End Set
    End Property
    ''' <summary>
    ''' Nothing here links FileId to TableId or checks it, so whoever fills the entry must keep them
    ''' consistent.
    ''' </summary>
    Private _FileId As Integer
    Public Property FileId As Integer
      Get
        Return _FileId
      End Get
      Set(ByVal value As Integer)
        _FileId = value
      End Set
    End Property
    Private _HasChildDocuments As Boolean
    Public Property HasChildDocuments As Boolean
      Get
        Return _HasChildDocuments
      End Get
      Set(ByVal value As Boolean)
        _HasChildDocuments = value
      End Set
    End Property
    Private _HasWebPage As Boolean
    Public Property HasWebPage As Boolean
      Get
        Return _HasWebPage
      End Get
      Set(ByVal value As Boolean)
        _HasWebPage = value
      End Set
    End Property
    Private _Locked As Boolean
    Public Property Locked As Boolean
      Get
        Return _Locked
      End Get
      Set(value As Boolean)
        _Locked = value
      End Set
    End Property
    ''' <summary>
    ''' This flag is stored independently of Locked, and neither value is derived from the other in
    ''' this class.
    ''' </summary>
    Private _ParentFileIsLocked As Boolean
    Public Property ParentFileIsLocked As Boolean
      Get
        Return _ParentFileIsLocked
      End Get
      Set(value As Boolean)
        _ParentFileIsLocked = value
      End Set
    End Property
#End Region


    ''' <summary>
    ''' The provider is passed to the base class, which keeps it for the entry.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.new(provider)
    End Sub

  End Class

End Namespace
