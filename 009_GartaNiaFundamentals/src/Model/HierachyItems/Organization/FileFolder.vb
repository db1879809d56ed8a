' A folder node in the organization hierarchy that carries file data, offline flags, discarding
' state and permission roots, and copies itself to and from XML attributes. ToXml always writes
' fileId, fileTitle, fileNumber and hasChilds, and writes the rest only when they differ from
' their defaults. FromXml sets those other properties only when their attribute is present, so
' anything missing keeps the default from the property initializer. Two properties load related
' data through the provider on first read and cache it: cpa loads the full folder record by Id,
' and FileStatus loads the status by FileStatusId. DisplayName is rewritten on read according to
' FileFolderType.
Imports System.Xml

Namespace Model.HierachyItems.Organization
    Public NotInheritable Class FileFolder
        Inherits OrganizationItem
        Implements Interfaces.IObjectWithPermissions
        Implements Interfaces.IObjectWithOffline

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' The constructor is Friend, so callers outside the assembly create instances here, and a
        ''' Nothing provider is rejected before any object exists.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As FileFolder
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New FileFolder(provider)
        End Function

        Public Property AutomaticDiscardingCodeId As Integer = 0
        Public Property AutomaticDiscardingCodeName As String = ""
        ''' <summary>
        ''' Held in UTC, and Date.MinValue means no date is set; ToXml skips the attribute in that
        ''' case.
        ''' </summary>
        Public Property AutomaticDiscardedDate As Date = Date.MinValue
        ''' <summary>
        ''' Converts on every access rather than keeping a second value, so setting 10:00 local in a
        ''' UTC+1 zone stores 09:00 UTC, and reading it back gives 10:00 again.
        ''' </summary>
        Public Property AutomaticDiscardedDate_LocalTime As Date
            Get
                Return AutomaticDiscardedDate.ToLocalTime
            End Get
            Set(value As Date)
                AutomaticDiscardedDate = value.ToUniversalTime
            End Set
        End Property
        ''' <summary>
        ''' Assigning Nothing gives the enum's zero value, and ToXml writes the state only when it
        ''' differs from that zero value.
        ''' </summary>
        Public Property AutomaticDiscardingState As Enums.DiscardingState = Nothing
        Public Property AutomaticDiscardingConflict As Boolean
        Public Property HasSubFiles As Boolean

        Private _FileFolder As Model.FileFolder
        ''' <summary>
        ''' On the first read while the backing field is Nothing, the full record is loaded by Id. A
        ''' Nothing result is not cached, so the next read tries the load again. The Friend setter
        ''' lets loaders fill the field in advance so that no load is needed.
        ''' </summary>
        Public Property cpa As Model.FileFolder
            Get
                If _FileFolder Is Nothing Then
                    _FileFolder = Me.Provider.FileFolder.LoadById(Id, True)
                End If
                Return _FileFolder
            End Get
            Friend Set(value As Model.FileFolder)
                _FileFolder = value
            End Set
        End Property

        Public ReadOnly Property Discarded As Boolean
            Get
                ' True only for the Final and Scheduled states; every other value, including the
                ' zero default, counts as not discarded.
                Return (AutomaticDiscardingState = Enums.DiscardingState.Final OrElse AutomaticDiscardingState = Enums.DiscardingState.Scheduled)
            End Get
        End Property

        Public Property FileId As Integer

        Public Property IsOffline As Boolean = False Implements Interfaces.IObjectWithOffline.IsOffline
        Public Property OfflineState As Enums.OfflineState = Enums.OfflineState.Unknown Implements Interfaces.IObjectWithOffline.OfflineState

        Public Property FolderType As Model.FileFolder.FolderTypes = Model.FileFolder.FolderTypes.Regular

        Public Property Description As String

        ''' <summary>
        ''' The audit overrides hand back the base class's local-time and name values unchanged.
        ''' </summary>
        Public Overrides ReadOnly Property Created_Time As Date
            Get
                Return Me.Created_LocalTime
            End Get
        End Property
        Public Overrides ReadOnly Property Created_Name As String
            Get
                Return Me.CreatedBy_Name
            End Get
        End Property
        Public Overrides ReadOnly Property LastEdited_Time As Date
            Get
                Return Me.LastEdited_LocalTime
            End Get
        End Property
        Public Overrides ReadOnly Property LastEdited_Name As String
            Get
                Return Me.LastEditedBy_Name
            End Get
        End Property

        Public Property FileStatusId As Integer = 0
        Private _FileStatus As FileStatus
        Public ReadOnly Property FileStatus As FileStatus
            Get
                ' Loads only when nothing is cached and the id is positive, so an id of 0 returns
                ' Nothing without calling the provider. Changing FileStatusId after the first load
                ' does not refresh the cached status.
                If _FileStatus Is Nothing AndAlso FileStatusId > 0 Then
                    _FileStatus = Model.FileStatus.LoadById(Me.Provider, FileStatusId)
                End If
                Return _FileStatus
            End Get
        End Property

        ''' <summary>
        ''' Fieldname in filestore table = FileId.
        ''' </summary>
        Public Property FileFileId As Integer = 0

        ''' <summary>
        ''' Fieldname in filestore table = FileNumber.
        ''' </summary>
        Public Property FileNumber As String

        ''' <summary>
        ''' Fieldname in filestore table = FileTitle.
        ''' This field is only avalaible when the FileFolder is loaded by LoadAllFoldersAndSubFoldersByFileId.
        ''' </summary>
        Public Property FileTitle As String
        Public Property HasChildDocuments As Boolean = False
        Public Property HasChildFolders As Boolean = False

        Public Property FileFolderType As Enums.FileFolderType = Enums.FileFolderType.Folder

        Public Overloads Overrides Property DisplayName As String
            Get
                ' The stored base name and FileFolderType go through GetSpecialName on each read,
                ' while the setter stores the raw text, so a read can return text different from
                ' what was written.
                Return Model.FileFolder.GetSpecialName(Me.Provider, MyBase.DisplayName, Me.FileFolderType)
            End Get
            Set(value As String)
                MyBase.DisplayName = value
            End Set
        End Property

        Public Overrides Property PermissionRootRecordId As Integer Implements Interfaces.IObjectWithPermissions.PermissionRootRecordId
        Public Overrides Property PermissionRootTableId As Enums.TableId Implements Interfaces.IObjectWithPermissions.PermissionRootTableId
        Public Overrides Property PermissionsDisconnected As Boolean Implements Interfaces.IObjectWithPermissions.PermissionsDisconnected

        Public Property IsParentFileGeneralArchive As Boolean = False
        Public Property ParentFileIsLocked As Boolean = False
        Public Property PACReferenceId As Integer = 0

        Private _Summary As String

        Public Property Summary As String
            Get
                ' Unset or Nothing is turned into String.Empty and stored, so this getter never
                ' returns Nothing and ToXml's empty check skips it.
                If _Summary Is Nothing Then _Summary = String.Empty
                Return _Summary
            End Get
            Set(value As String)
                _Summary = value
            End Set
        End Property

        Public Property ETag As String

        ''' <summary>
        ''' Writes attributes through the inherited SetAttribute helper. The attribute names must
        ''' match those read in FromXml, or the values are lost on the way back. Omitting default
        ''' values keeps the element small, and FromXml restores those defaults by leaving the
        ''' properties untouched.
        ''' </summary>
        Friend Overloads Sub ToXml(ByRef currentElement As XmlElement)
            Me.SetAttribute(currentElement, "fileId", Me.FileId)
            If Me.IsOffline Then Me.SetAttribute(currentElement, "isOffline", Me.IsOffline)
            If Not Me.OfflineState = Enums.OfflineState.Unknown Then Me.SetAttribute(currentElement, "offlineState", CInt(Me.OfflineState))

            If Not Me.FolderType = Model.FileFolder.FolderTypes.Regular Then Me.SetAttribute(currentElement, "folderType", CInt(Me.FolderType))
            If Not String.IsNullOrEmpty(Me.Description) Then Me.SetAttribute(currentElement, "description", Me.Description)

            If Me.FileStatusId > 0 Then Me.SetAttribute(currentElement, "fileStatusId", Me.FileStatusId)
            If Me.HasChildDocuments Then Me.SetAttribute(currentElement, "hasChildDocuments", Me.HasChildDocuments)
            ' The short name "hasChF" is the one FromXml looks for, so the two must be renamed
            ' together.
            If Me.HasChildFolders Then Me.SetAttribute(currentElement, "hasChF", Me.HasChildFolders)
            If Me.FileFileId > 0 Then Me.SetAttribute(currentElement, "fileFileId", Me.FileFileId)
            ' These three attributes are written even when their value is empty or Nothing, which
            ' matches FromXml reading fileTitle and fileNumber without a presence check.
            Me.SetAttribute(currentElement, "fileTitle", Me.FileTitle)
            Me.SetAttribute(currentElement, "fileNumber", Me.FileNumber)
            Me.SetAttribute(currentElement, "hasChilds", Me.HasChilds)

            If Me.FileFolderType <> Enums.FileFolderType.Folder Then Me.SetAttribute(currentElement, "fileFolderType", CInt(Me.FileFolderType))
            If Me.IsParentFileGeneralArchive Then Me.SetAttribute(currentElement, "isParentFileGeneralArchive", Me.IsParentFileGeneralArchive)
            If Me.PACReferenceId > 0 Then Me.SetAttribute(currentElement, "pacReferenceId", Me.PACReferenceId)
            If Me.ParentFileIsLocked Then Me.SetAttribute(currentElement, "parentFileIsLocked", Me.ParentFileIsLocked)

            If Me.AutomaticDiscardingCodeId > 0 Then Me.SetAttribute(currentElement, "automaticDiscardingCodeId", Me.AutomaticDiscardingCodeId)
            If Not String.IsNullOrEmpty(Me.AutomaticDiscardingCodeName) Then Me.SetAttribute(currentElement, "automaticDiscardingCodeName", Me.AutomaticDiscardingCodeName)
            ' Writes the stored UTC value, not the local-time view.
            If Me.AutomaticDiscardedDate > Date.MinValue Then Me.SetAttribute(currentElement, "automaticDiscardedDate", Me.AutomaticDiscardedDate)
            If Me.AutomaticDiscardingState <> Nothing Then Me.SetAttribute(currentElement, "automaticDiscardingState", CInt(Me.AutomaticDiscardingState))
            If Me.AutomaticDiscardingConflict Then Me.SetAttribute(currentElement, "automaticDiscardingConflict", Me.AutomaticDiscardingConflict)
            If Me.HasSubFiles Then Me.SetAttribute(currentElement, "hasSubFiles", Me.HasSubFiles)

            If Not String.IsNullOrEmpty(Me.Summary) Then Me.SetAttribute(currentElement, "summary", Me.Summary)
            If Not String.IsNullOrEmpty(Me.ETag) Then Me.SetAttribute(currentElement, "eTag", Me.ETag)
        End Sub
        ''' <summary>
        ''' Mirrors ToXml. Each optional attribute is read only when it exists, so on a fresh
        ''' instance a missing attribute leaves the initializer default, such as FolderType Regular
        ''' or FileFolderType Folder.
        ''' </summary>
        Friend Overloads Sub FromXml(ByVal currentElement As XmlElement)
            Me.FileId = Me.GetInteger(currentElement, "fileId")
            If currentElement.HasAttribute("isOffline") Then Me.IsOffline = Me.GetBoolean(currentElement, "isOffline")
            If currentElement.HasAttribute("offlineState") Then Me.OfflineState = CType(Me.GetInteger(currentElement, "offlineState"), Enums.OfflineState)

            ' Old image folder vs. folder type in one ####################
            If Not currentElement.Attributes("isImageFolder") Is Nothing Then
                ' When both attributes exist, the older "isImageFolder" wins over "folderType".
                ' Its integer is cast straight to FolderTypes, so a value of 1 becomes FolderTypes
                ' member 1.
                Me.FolderType = CType(Me.GetInteger(currentElement, "isImageFolder"), Model.FileFolder.FolderTypes)
            ElseIf Not currentElement.Attributes("folderType") Is Nothing Then
                Me.FolderType = CType(Me.GetInteger(currentElement, "folderType"), Model.FileFolder.FolderTypes)
            End If
            '###########################################################

            If currentElement.HasAttribute("description") Then Me.Description = Me.GetString(currentElement, "description")
            If currentElement.HasAttribute("fileStatusId") Then Me.FileStatusId = Me.GetInteger(currentElement, "fileStatusId")
            If Not currentElement.Attributes("hasChildDocuments") Is Nothing Then Me.HasChildDocuments = Me.GetBoolean(currentElement, "hasChildDocuments")
            If currentElement.HasAttribute("hasChF") Then Me.HasChildFolders = Me.GetBoolean(currentElement, "hasChF")
            If currentElement.HasAttribute("fileFileId") Then Me.FileFileId = Me.GetInteger(currentElement, "fileFileId")
            ' Read without a presence check, because ToXml always writes these two.
            Me.FileTitle = Me.GetString(currentElement, "fileTitle")
            Me.FileNumber = Me.GetString(currentElement, "fileNumber")
            If Not currentElement.Attributes("fileFolderType") Is Nothing Then Me.FileFolderType = CType(Me.GetInteger(currentElement, "fileFolderType"), Enums.FileFolderType)
            If Not currentElement.Attributes("isParentFileGeneralArchive") Is Nothing Then Me.IsParentFileGeneralArchive = Me.GetBoolean(currentElement, "isParentFileGeneralArchive")
            If Not currentElement.Attributes("pacReferenceId") Is Nothing Then Me.PACReferenceId = Me.GetInteger(currentElement, "pacReferenceId")
            If Not currentElement.Attributes("parentFileIsLocked") Is Nothing Then Me.ParentFileIsLocked = Me.GetBoolean(currentElement, "parentFileIsLocked")

            If Not currentElement.Attributes("automaticDiscardingCodeId") Is Nothing Then Me.AutomaticDiscardingCodeId = Me.GetInteger(currentElement, "automaticDiscardingCodeId")
            If Not currentElement.Attributes("automaticDiscardingCodeName") Is Nothing Then Me.AutomaticDiscardingCodeName = Me.GetString(currentElement, "automaticDiscardingCodeName")
            ' Restores the UTC value that ToXml wrote, so AutomaticDiscardedDate_LocalTime derives
            ' the local time from it afterwards.
            If Not currentElement.Attributes("automaticDiscardedDate") Is Nothing Then Me.AutomaticDiscardedDate = Me.GetDate(currentElement, "automaticDiscardedDate")
            If Not currentElement.Attributes("automaticDiscardingState") Is Nothing Then Me.AutomaticDiscardingState = CType(Me.GetInteger(currentElement, "automaticDiscardingState"), Enums.DiscardingState)
            If currentElement.HasAttribute("automaticDiscardingConflict") Then Me.AutomaticDiscardingConflict = Me.GetBoolean(currentElement, "automaticDiscardingConflict")

            If currentElement.HasAttribute("hasSubFiles") Then Me.HasSubFiles = Me.GetBoolean(currentElement, "hasSubFiles")
            ' HasChilds comes from the base class, and it is the one base flag copied here.
            If currentElement.HasAttribute("hasChilds") Then Me.HasChilds = Me.GetBoolean(currentElement, "hasChilds")
            If currentElement.HasAttribute("summary") Then Me.Summary = Me.GetString(currentElement, "summary")
            If currentElement.HasAttribute("eTag") Then Me.ETag = Me.GetString(currentElement, "eTag")
        End Sub

    End Class
End Namespace
