' Represents one file as an item in the organization hierarchy, separate from the full file record
' that it can be built from and turned back into. One constructor fills it from a tree node and
' another from a full record. ConvertToFile maps its values onto a new record, and ToXml and
' FromXml carry them across an XML element. File, FileStatus and ShowFileNameInGreyTone load from
' the Provider on first read and keep the result in private fields, so they reflect the data at
' first access. The automatic discard date is stored in UTC and exposed in local time through a
' paired property.
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.HierachyItems.Organization

    Partial Public Class File
        Inherits OrganizationItem
        Implements IObjectWithPermissions
        Implements IObjectWithOffline

        ''' <summary>
        ''' Zero means no automatic discarding code is set, and ToXml writes the attribute only when
        ''' the value is above zero.
        ''' </summary>
        Public Property AutomaticDiscardingCodeId As Integer = 0
        Public Property AutomaticDiscardingCodeName As String
        ''' <summary>
        ''' Held in universal time. Date.MinValue means no discard date, and ToXml skips the
        ''' attribute in that case.
        ''' </summary>
        Public Property AutomaticDiscardedDate As Date = Date.MinValue
        ''' <summary>
        ''' Converts on every access instead of storing a second value, so the two properties cannot
        ''' drift apart. The setter goes through ToUniversalTime, which treats a Date of Unspecified
        ''' kind as local time, so give it a local or UTC date.
        ''' </summary>
        Public Property AutomaticDiscardedDate_LocalTime As Date
            Get
                Return Me.AutomaticDiscardedDate.ToLocalTime
            End Get
            Set(ByVal Value As Date)
                Me.AutomaticDiscardedDate = Value.ToUniversalTime
            End Set
        End Property
        ''' <summary>
        ''' NotDiscarded is the default that ToXml omits; Discarded reads this value, and only the
        ''' Discarded state makes it return True.
        ''' </summary>
        Public Property AutomaticDiscardingState As DiscardingState = DiscardingState.NotDiscarded
        Public Property AutomaticDiscardingConflict As Boolean

        ''' <summary>
        ''' Set in this class only from the hasSubFiles attribute in FromXml; neither constructor
        ''' fills it.
        ''' </summary>
        Public Property HasSubFiles As Boolean

        ''' <summary>
        ''' Cache for the full record. It stays Nothing until the first read of File or until code
        ''' in the same assembly sets it through the Friend setter.
        ''' </summary>
        Private _File As GartaNia.Fundamentals.Model.File
        Public Property File As GartaNia.Fundamentals.Model.File
            Get
                ' Loads only when nothing is cached. If LoadById returns Nothing, the next read
                ' tries again. The constructor that takes a full record does not fill this cache,
                ' so even then the first read goes to the Provider.
                If _File Is Nothing Then
                    _File = Me.Provider.File.LoadById(Me.Id, True, False, True, True, False, False)
                End If
                Return _File
            End Get
            Friend Set(ByVal value As GartaNia.Fundamentals.Model.File)
                _File = value
            End Set
        End Property

        ''' <summary>
        ''' Callers must check this limit, because nothing in this class shortens or rejects a
        ''' longer Title.
        ''' </summary>
        Public Const TitleMaxLength As Integer = 255
        Public Property Title As String = String.Empty
        Public Property DisplayNamePattern As String = String.Empty
        Public Property IsShortCut As Boolean
        Public Property ShortCutId As Integer
        Public Property ShortCutParentId As Integer
        Public Property ShortCutParentType As NodeType = NodeType.NotSet
        ''' <summary>
        ''' The getter turns Nothing into an empty string and stores it, so readers never get
        ''' Nothing; ToXml therefore only has to test for empty.
        ''' </summary>
        Public Overloads Property Summary As String
            Get
                If _Summary Is Nothing Then
                    _Summary = String.Empty
                End If
                Return _Summary
            End Get
            Set(ByVal value As String)
                _Summary = value
            End Set
        End Property
        Private _Summary As String
        Public Property IsInDNWECasesFolder As Boolean
        ''' <summary>
        ''' False and Unknown are the defaults; ToXml writes isOffline only when True and
        ''' offlineState only when it is not Unknown.
        ''' </summary>
        Public Property IsOffline As Boolean = False Implements IObjectWithOffline.IsOffline
        Public Property OfflineState As OfflineState = OfflineState.Unknown Implements IObjectWithOffline.OfflineState
        ' Additional fields form client side
        Public Property TypeName As String
        ''' <summary>
        ''' Zero means no file type is set. It is written to XML on every call and maps to TypeId in
        ''' ConvertToFile.
        ''' </summary>
        Public Property FileTypeId As Integer = 0
        ''' <summary>
        ''' These four overrides forward to base members, the times to their local-time versions and
        ''' the names to the creator and editor names, so callers of the base API get display-ready
        ''' values.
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
        Public Property StatusId As Integer

        ''' <summary>
        ''' Cache filled on the first read of FileStatus that has a positive StatusId.
        ''' </summary>
        Private _FileStatus As FileStatus
        Public ReadOnly Property FileStatus As FileStatus
            Get
                ' Loads only for a positive StatusId; for zero or less the property returns
                ' Nothing without calling the Provider. Once a status is cached it is kept even if
                ' StatusId changes later. A load that returns Nothing is tried again on the next
                ' read.
                If _FileStatus Is Nothing AndAlso StatusId > 0 Then
                    _FileStatus = FileStatus.LoadById(Provider, StatusId)
                End If
                Return _FileStatus
            End Get
        End Property

        Public Property Locked As Boolean
        Public Property SynchronizeSource As Integer
        Public Property Number As String
        Public Property Status As String
        Public Property CustomData As String
        ''' <summary>
        ''' Nothing means not computed yet; the getter fills it exactly once.
        ''' </summary>
        Private _ShowFileNameInGreyTone As Boolean? = Nothing
        Public ReadOnly Property ShowFileNameInGreyTone As Boolean
            Get
                ' Computed on first read and then kept. It starts False and becomes the opposite
                ' of Locked only when a status is found for StatusId. For example, StatusId 4 with
                ' a status found gives True when Locked is False and False when Locked is True,
                ' and no status found gives False whatever Locked is. Unlike FileStatus, this load
                ' runs even for a zero StatusId. Later changes to Locked or StatusId are not seen.
                If Not _ShowFileNameInGreyTone.HasValue Then
                    _ShowFileNameInGreyTone = False
                    Dim aStatus As FileStatus = FileStatus.LoadById(Provider, StatusId)
                    If aStatus IsNot Nothing Then
                        _ShowFileNameInGreyTone = Not Locked
                    End If
                End If
                Return _ShowFileNameInGreyTone.Value
            End Get
        End Property
        Public Property HasWebPage As Boolean
        Public Property ArchivingAction As Integer = 0

        ''' <summary>
        ''' True only for DiscardingState.Discarded; every other state, NotDiscarded included, gives
        ''' False.
        ''' </summary>
        Public ReadOnly Property Discarded As Boolean
            Get
                Return AutomaticDiscardingState = DiscardingState.Discarded
            End Get
        End Property

        ''' <summary>
        ''' These three members satisfy IObjectWithPermissions by overriding the base members. No
        ''' code in this class fills them.
        ''' </summary>
        Public Overrides Property PermissionRootRecordId As Integer Implements IObjectWithPermissions.PermissionRootRecordId
        Public Overrides Property PermissionRootTableId As TableId Implements IObjectWithPermissions.PermissionRootTableId
        Public Overrides Property PermissionsDisconnected As Boolean Implements IObjectWithPermissions.PermissionsDisconnected
        ''' <summary>
        ''' Always False for a file item.
        ''' </summary>
        Public ReadOnly Property IsGeneralArchive As Boolean
            Get
                Return False
            End Get
        End Property

        Public Property IdentityValue As String
        ''' <summary>
        ''' Date.MinValue means no finish date, and ToXml writes the attribute only for a later
        ''' date. ConvertToFile copies the value onto the record.
        ''' </summary>
        Public Property FinishDate As Date = Date.MinValue
        Public Property CustomIconId As Integer
        ''' <summary>
        ''' Public backing value for RowArgbBackgroundColor; the two properties read and write the
        ''' same integer.
        ''' </summary>
        Public Property _RowArgbBackgroundColor As Integer
        Public Property RowArgbBackgroundColor As Integer
            Get
                Return _RowArgbBackgroundColor
            End Get
            Set(ByVal value As Integer)
                _RowArgbBackgroundColor = value
            End Set
        End Property

        ' PAC
        Private _PublicAccess As PublicAccess = PublicAccess.Private
        ''' <summary>
        ''' Starts as PublicAccess.Private and is copied onto the record by ConvertToFile.
        ''' </summary>
        Public Property PublicAccess As PublicAccess
            Get
                Return _PublicAccess
            End Get
            Set(value As PublicAccess)
                _PublicAccess = value
            End Set
        End Property
        ''' <summary>
        ''' Written to XML only when positive; ConvertToFile copies it onto the record.
        ''' </summary>
        Public Property PACReferenceId As Integer

        Public Property HasAgendaFolder As Boolean

        ''' <summary>
        ''' These start as empty strings rather than Nothing, so the empty test in ToXml leaves them
        ''' out until they are filled.
        ''' </summary>
        Public Property ParentFileNumber As String = ""
        Public Property ParentFileTitle As String = ""

        Public Property ETag As String

        Public Property FileStatusIconId As Integer = 0

        Public Property FileTypeIconId As Integer = 0

        ''' <summary>
        ''' Passes the provider to the base. All other fields keep their declared defaults.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub ' New

        ''' <summary>
        ''' Builds the item from a tree node. Both Id and FileId take the node's FileId, Name
        ''' becomes DisplayName, and Status becomes StatusId. Dates, creator and editor, offline and
        ''' discarding fields are not set here and keep their defaults.
        ''' </summary>
        Public Sub New(ByVal fileNode As Nodes.File)
            Me.New(fileNode.Provider)

            Me.Type = NodeType.File

            Me.Id = fileNode.FileId
            Me.ParentId = fileNode.Parent
            Me.ParentType = fileNode.ParentNodeType

            Me.FileId = fileNode.FileId
            Me.Title = fileNode.Title
            Me.DisplayName = fileNode.Name
            Me.Number = fileNode.Number
            Me.Description = fileNode.Description

            Me.FileTypeId = fileNode.FileTypeId
            Me.StatusId = fileNode.Status

            Me.HasWebPage = fileNode.HasWebPage
            Me.HasAgendaFolder = fileNode.HasAgendaFolder

            Me.FileTypeIconId = fileNode.FileTypeIconId
            Me.FileStatusIconId = fileNode.FileStatusIconId
        End Sub ' New

        ''' <summary>
        ''' Builds the item from a full record. The record's RefNodeId and NodeType become the
        ''' parent, and its ParentFileId becomes FileId. This is the reverse of the mapping in
        ''' ConvertToFile.
        ''' </summary>
        Public Sub New(ByVal file As GartaNia.Fundamentals.Model.File)
            Me.New(file.Provider)
            Me.Type = NodeType.File
            Me.Id = file.Id
            Me.ParentId = file.RefNodeId
            Me.ParentType = file.NodeType

            Me.FileId = file.ParentFileId
            Me.FileTypeId = file.TypeId
            Me.StatusId = file.Status
            Me.Number = file.Number
            Me.Description = file.Description
            Me.Title = file.Title

            ' The pattern stays empty when the record has no file type, and GetFileName then gets
            ' an empty pattern. The pattern is used only to build DisplayName and is not stored in
            ' DisplayNamePattern. FileTypeIconId also stays 0 in that case.
            Dim aDisplayNamePattern As String = String.Empty
            If file.FileType IsNot Nothing Then
                aDisplayNamePattern = file.FileType.DisplayNamePattern
                Me.FileTypeIconId = file.FileType.IconId
            End If
            Me.DisplayName = OUItemNameFormatter.GetFileName(Title, Number, aDisplayNamePattern)

            Me.HasWebPage = file.HasWebPage
            Me.HasNotes = file.HasNotes
            Me.HasShortcut = file.HasShortcut

            Me.Created = file.Created
            Me.CreatedBy_Name = file.CreatedBy_Name
            Me.CreatedBy_Id = file.CreatedById

            Me.LastEdited = file.LastEdited
            Me.LastEditedBy_Name = file.LastEditedBy_Name
            Me.LastEditedBy_Id = file.LastEditedById

            Me.IsOffline = file.IsOffline
            Me.OfflineState = file.OfflineState

            Me.SynchronizeSource = file.SynchronizeSource
            Me.ArchivingAction = file.ArchivingAction

            Me.AutomaticDiscardingCodeId = file.AutomaticDiscardingCodeId
            Me.AutomaticDiscardingState = file.AutomaticDiscardingState
            ' Copied as stored, so this property holds the record's value directly, without the
            ' UTC conversion that the local-time setter applies.
            Me.AutomaticDiscardedDate = file.AutomaticDiscardedDate

            Me.HasAgendaFolder = file.HasAgendaFolder

            ' The status icon is set only for a positive Status whose FileStatus is found.
            ' Otherwise FileStatusIconId stays 0.
            If file.Status > 0 AndAlso file.FileStatus IsNot Nothing Then
                Me.FileStatusIconId = file.FileStatus.IconId
            End If
        End Sub ' New

        ''' <summary>
        ''' Creates a new record with File.Create and copies fields across; it neither returns nor
        ''' updates the cached File. Summary, shortcut fields, OfflineState, Locked, the discarding
        ''' values and the icon ids are not carried over, so a round trip through this method loses
        ''' them.
        ''' </summary>
        Public Function ConvertToFile() As GartaNia.Fundamentals.Model.File
            Dim aFile As GartaNia.Fundamentals.Model.File = GartaNia.Fundamentals.Model.File.Create(Me.Provider)
            aFile.Id = Me.Id
            aFile.Number = Me.Number
            aFile.CustomData = Me.CustomData
            aFile.RefNodeId = Me.ParentId
            aFile.NodeType = Me.ParentType
            aFile.ParentFileId = Me.FileId
            ' The record's Title is taken from Title, or from DisplayName when Title was not filled.
            aFile.Title = If(String.IsNullOrEmpty(Me.Title), Me.DisplayName, Me.Title)
            aFile.Description = Me.Description
            aFile.TypeId = Me.FileTypeId
            aFile.Status = Me.StatusId
            aFile.IsOffline = Me.IsOffline
            aFile.Created = Me.Created
            aFile.CreatedBy_Name = Me.CreatedBy_Name
            ' The creator is loaded through UserInformation.LoadById from both the stored id and
            ' name, and the editor below is loaded the same way.
            aFile.CreatedBy = UserInformation.LoadById(Provider, Me.CreatedBy_Id, Me.CreatedBy_Name)
            aFile.LastEdited = Me.LastEdited
            aFile.LastEditedBy_Name = Me.LastEditedBy_Name
            aFile.LastEditedBy = UserInformation.LoadById(Provider, Me.LastEditedBy_Id, Me.LastEditedBy_Name)
            aFile.HasWebPage = Me.HasWebPage
            aFile.FinishDate = Me.FinishDate
            aFile.IdentityValue = Me.IdentityValue
            aFile.ArchivingAction = Me.ArchivingAction

            aFile.PublicAccess = Me.PublicAccess
            aFile.PACReferenceId = Me.PACReferenceId
            aFile.HasAgendaFolder = Me.HasAgendaFolder

            Return aFile
        End Function ' ConvertToFile

#Region "XML Serialization"

        ''' <summary>
        ''' Writes the item's fields as attributes of the given element. Most are written only when
        ''' they differ from their default: a non-empty string, a positive number, True, a state
        ''' other than its default, or a date after Date.MinValue. fileTypeId, statusId, number,
        ''' status, title, fileId, fileTypeIconId and fileStatusIconId are always written. FromXml
        ''' leaves a field untouched when its attribute is missing, so an omitted value comes back
        ''' as the default only if the target object still holds it.
        ''' </summary>
        Friend Sub ToXml(ByRef currentElement As System.Xml.XmlElement)
            If Not String.IsNullOrEmpty(Me.Summary) Then
                Me.SetAttribute(currentElement, "summary", Me.Summary)
            End If

            If Me.IsShortCut Then
                Me.SetAttribute(currentElement, "isShortCut", Me.IsShortCut)
            End If
            If Me.ShortCutParentId > 0 Then
                Me.SetAttribute(currentElement, "shortCutParentId", Me.ShortCutParentId)
            End If
            If Me.ShortCutParentType <> NodeType.NotSet Then
                ' Written as an enum value; FromXml reads it back with GetInteger and casts it to
                ' NodeType.
                Me.SetAttribute(currentElement, "shortCutParentType", Me.ShortCutParentType)
            End If

            If Me.IsOffline Then
                Me.SetAttribute(currentElement, "isOffline", Me.IsOffline)
            End If
            If Me.OfflineState <> OfflineState.Unknown Then
                Me.SetAttribute(currentElement, "offlineState", Me.OfflineState)
            End If
            If Not String.IsNullOrEmpty(Me.TypeName) Then
                Me.SetAttribute(currentElement, "typeName", Me.TypeName)
            End If

            ' These are written on every call, including when they are zero.
            Me.SetAttribute(currentElement, "fileTypeId", Me.FileTypeId)
            Me.SetAttribute(currentElement, "statusId", Me.StatusId)

            If Me.SynchronizeSource > 0 Then
                Me.SetAttribute(currentElement, "synchronizeSource", Me.SynchronizeSource)
            End If

            If Not String.IsNullOrEmpty(Me.Description) Then
                Me.SetAttribute(currentElement, "description", Me.Description)
            End If

            Me.SetAttribute(currentElement, "number", Me.Number)

            If Not String.IsNullOrEmpty(Me.CustomData) Then
                Me.SetAttribute(currentElement, "customData", Me.CustomData)
            End If

            Me.SetAttribute(currentElement, "status", Me.Status)
            Me.SetAttribute(currentElement, "title", Me.Title)

            If Not String.IsNullOrEmpty(Me.DisplayNamePattern) Then
                Me.SetAttribute(currentElement, "displayNamePattern", Me.DisplayNamePattern)
            End If

            Me.SetAttribute(currentElement, "fileId", Me.FileId)

            If Me.ShortCutId > 0 Then
                Me.SetAttribute(currentElement, "shortCutId", Me.ShortCutId)
            End If
            If Me.HasShortcut Then
                Me.SetAttribute(currentElement, "hasShortcut", Me.HasShortcut)
            End If
            If Me.HasChilds Then
                Me.SetAttribute(currentElement, "hasChilds", Me.HasChilds)
            End If
            If Me.IsInFavourites Then
                Me.SetAttribute(currentElement, "isInFavourites", Me.IsInFavourites)
            End If
            If Me.HasWebPage Then
                Me.SetAttribute(currentElement, "hasWebPage", Me.HasWebPage)
            End If

            If Me.AutomaticDiscardingCodeId > 0 Then
                Me.SetAttribute(currentElement, "automaticDiscardingCodeId", Me.AutomaticDiscardingCodeId)
            End If
            If Not String.IsNullOrEmpty(Me.AutomaticDiscardingCodeName) Then
                Me.SetAttribute(currentElement, "automaticDiscardingCodeName", Me.AutomaticDiscardingCodeName)
            End If
            ' The date goes out in its stored UTC form, and FromXml puts it straight back into the
            ' UTC property.
            If Me.AutomaticDiscardedDate > Date.MinValue Then
                Me.SetAttribute(currentElement, "automaticDiscardedDate", Me.AutomaticDiscardedDate)
            End If
            If Me.ArchivingAction > 0 Then
                Me.SetAttribute(currentElement, "archivingAction", Me.ArchivingAction)
            End If
            ' Written only for a state other than NotDiscarded, which matches the default a new
            ' item starts with.
            If Me.AutomaticDiscardingState <> DiscardingState.NotDiscarded Then
                Me.SetAttribute(currentElement, "automaticDiscardingState", Me.AutomaticDiscardingState)
            End If
            If Me.AutomaticDiscardingConflict Then
                Me.SetAttribute(currentElement, "automaticDiscardingConflict", Me.AutomaticDiscardingConflict)
            End If

            If Not String.IsNullOrEmpty(Me.IdentityValue) Then
                Me.SetAttribute(currentElement, "identityValue", Me.IdentityValue)
            End If
            ' Only a positive IdentityType is written; FromXml restores it only when the attribute
            ' is present.
            If Me.IdentityType > 0 Then
                Me.SetAttribute(currentElement, "identityType", Me.IdentityType)
            End If

            If Me.FinishDate > Date.MinValue Then
                Me.SetAttribute(currentElement, "finishDate", Me.FinishDate)
            End If

            If Me.PACReferenceId > 0 Then
                Me.SetAttribute(currentElement, "pacReferenceId", Me.PACReferenceId)
            End If

            If Me.HasAgendaFolder Then
                Me.SetAttribute(currentElement, "hasAgendaFolder", Me.HasAgendaFolder)
            End If

            If Me.Locked Then
                Me.SetAttribute(currentElement, "locked", Me.Locked)
            End If

            If Me.IsInDNWECasesFolder Then
                Me.SetAttribute(currentElement, "isInDNWECasesFolder", Me.IsInDNWECasesFolder)
            End If

            If Not String.IsNullOrEmpty(Me.ParentFileNumber) Then
                Me.SetAttribute(currentElement, "parentFileNumber", Me.ParentFileNumber)
            End If

            If Not String.IsNullOrEmpty(Me.ParentFileTitle) Then
                Me.SetAttribute(currentElement, "parentFileTitle", Me.ParentFileTitle)
            End If

            If Me.HasSubFiles Then
                Me.SetAttribute(currentElement, "hasSubFiles", Me.HasSubFiles)
            End If

            If Not String.IsNullOrEmpty(Me.ETag) Then
                Me.SetAttribute(currentElement, "eTag", Me.ETag)
            End If

            ' Both icon ids are always written, zero included; FromXml reads each one only when
            ' its attribute exists.
            Me.SetAttribute(currentElement, "fileTypeIconId", Me.FileTypeIconId)
            Me.SetAttribute(currentElement, "fileStatusIconId", Me.FileStatusIconId)
        End Sub ' ToXml

        ''' <summary>
        ''' Reads attributes back onto this item. Each field is set only when its attribute exists,
        ''' so a missing attribute keeps the current value. The exception is fileId, which is read
        ''' without a presence check.
        ''' </summary>
        Friend Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
            If currentElement.Attributes("summary") IsNot Nothing Then
                Me.Summary = SerializableObject.GetString(currentElement, "summary")
            End If

            If currentElement.Attributes("isShortCut") IsNot Nothing Then
                Me.IsShortCut = SerializableObject.GetBoolean(currentElement, "isShortCut")
            End If
            If currentElement.Attributes("shortCutParentId") IsNot Nothing Then
                Me.ShortCutParentId = SerializableObject.GetInteger(currentElement, "shortCutParentId")
            End If
            If currentElement.Attributes("shortCutParentType") IsNot Nothing Then
                ' The stored integer is cast back to NodeType. A number that NodeType does not
                ' define still passes the cast, because VB enum conversion does not check it.
                Me.ShortCutParentType = CType(SerializableObject.GetInteger(currentElement, "shortCutParentType"), NodeType)
            End If

            If currentElement.Attributes("isOffline") IsNot Nothing Then
                Me.IsOffline = SerializableObject.GetBoolean(currentElement, "isOffline")
            End If
            If currentElement.Attributes("offlineState") IsNot Nothing Then
                Me.OfflineState = CType(SerializableObject.GetInteger(currentElement, "offlineState"), OfflineState)
            End If
            If currentElement.Attributes("typeName") IsNot Nothing Then
                Me.TypeName = SerializableObject.GetString(currentElement, "typeName")
            End If

            If currentElement.Attributes("fileTypeId") IsNot Nothing Then
                Me.FileTypeId = SerializableObject.GetInteger(currentElement, "fileTypeId")
            End If

            If currentElement.Attributes("statusId") IsNot Nothing Then
                Me.StatusId = SerializableObject.GetInteger(currentElement, "statusId")
            End If

            If currentElement.Attributes("synchronizeSource") IsNot Nothing Then
                Me.SynchronizeSource = SerializableObject.GetInteger(currentElement, "synchronizeSource")
            End If

            If currentElement.Attributes("description") IsNot Nothing Then
                Me.Description = SerializableObject.GetString(currentElement, "description")
            End If

            If currentElement.Attributes("number") IsNot Nothing Then
                Me.Number = SerializableObject.GetString(currentElement, "number")
            End If

            If currentElement.Attributes("status") IsNot Nothing Then
                Me.Status = SerializableObject.GetString(currentElement, "status")
            End If

            If currentElement.Attributes("customData") IsNot Nothing Then
                Me.CustomData = SerializableObject.GetString(currentElement, "customData")
            End If

            If currentElement.Attributes("title") IsNot Nothing Then
                Me.Title = SerializableObject.GetString(currentElement, "title")
            End If

            If currentElement.Attributes("displayNamePattern") IsNot Nothing Then
                Me.DisplayNamePattern = SerializableObject.GetString(currentElement, "displayNamePattern")
            End If

            ' Read without a presence test, unlike the other attributes; ToXml always writes
            ' fileId, so elements it produced carry it.
            Me.FileId = SerializableObject.GetInteger(currentElement, "fileId")

            If currentElement.Attributes("shortCutId") IsNot Nothing Then
                Me.ShortCutId = SerializableObject.GetInteger(currentElement, "shortCutId")
            End If
            If currentElement.Attributes("hasWebPage") IsNot Nothing Then
                Me.HasWebPage = SerializableObject.GetBoolean(currentElement, "hasWebPage")
            End If
            If currentElement.Attributes("isInFavourites") IsNot Nothing Then
                Me.IsInFavourites = SerializableObject.GetBoolean(currentElement, "isInFavourites")
            End If

            If currentElement.Attributes("automaticDiscardingCodeId") IsNot Nothing Then
                Me.AutomaticDiscardingCodeId = SerializableObject.GetInteger(currentElement, "automaticDiscardingCodeId")
            End If
            If currentElement.Attributes("automaticDiscardingCodeName") IsNot Nothing Then
                Me.AutomaticDiscardingCodeName = SerializableObject.GetString(currentElement, "automaticDiscardingCodeName")
            End If
            If currentElement.Attributes("automaticDiscardedDate") IsNot Nothing Then
                ' GetDate writes straight into the UTC property, not through the local-time
                ' setter, which mirrors how ToXml wrote it.
                Me.AutomaticDiscardedDate = SerializableObject.GetDate(currentElement, "automaticDiscardedDate")
            End If
            If currentElement.Attributes("automaticDiscardingState") IsNot Nothing Then
                ' Read as an integer and cast to DiscardingState, which sets the Discarded flag.
                Me.AutomaticDiscardingState = CType(SerializableObject.GetInteger(currentElement, "automaticDiscardingState"), DiscardingState)
            End If
            If currentElement.Attributes("automaticDiscardingConflict") IsNot Nothing Then
                Me.AutomaticDiscardingConflict = SerializableObject.GetBoolean(currentElement, "automaticDiscardingConflict")
            End If

            If currentElement.Attributes("archivingAction") IsNot Nothing Then
                Me.ArchivingAction = SerializableObject.GetInteger(currentElement, "archivingAction")
            End If

            If currentElement.Attributes("identityValue") IsNot Nothing Then
                Me.IdentityValue = SerializableObject.GetString(currentElement, "identityValue")
            End If
            If currentElement.Attributes("identityType") IsNot Nothing Then
                Me.IdentityType = SerializableObject.GetInteger(currentElement, "identityType")
            End If
            If currentElement.Attributes("finishDate") IsNot Nothing Then
                Me.FinishDate = SerializableObject.GetDate(currentElement, "finishDate")
            End If

            If currentElement.Attributes("pacReferenceId") IsNot Nothing Then
                Me.PACReferenceId = SerializableObject.GetInteger(currentElement, "pacReferenceId")
            End If
            If currentElement.Attributes("hasAgendaFolder") IsNot Nothing Then
                Me.HasAgendaFolder = SerializableObject.GetBoolean(currentElement, "hasAgendaFolder")
            End If
            If currentElement.Attributes("locked") IsNot Nothing Then
                Me.Locked = SerializableObject.GetBoolean(currentElement, "locked")
            End If

            If currentElement.Attributes("isInDNWECasesFolder") IsNot Nothing Then
                Me.IsInDNWECasesFolder = SerializableObject.GetBoolean(currentElement, "isInDNWECasesFolder")
            End If

            ' HasAttribute is the same presence test as the Attributes(...) IsNot Nothing form
            ' used above.
            If currentElement.HasAttribute("parentFileNumber") Then
                Me.ParentFileNumber = SerializableObject.GetString(currentElement, "parentFileNumber")
            End If
            If currentElement.HasAttribute("parentFileTitle") Then
                Me.ParentFileTitle = SerializableObject.GetString(currentElement, "parentFileTitle")
            End If

            If currentElement.HasAttribute("hasSubFiles") Then
                Me.HasSubFiles = SerializableObject.GetBoolean(currentElement, "hasSubFiles")
            End If

            If currentElement.HasAttribute("eTag") Then
                Me.ETag = SerializableObject.GetString(currentElement, "eTag")
            End If

            ' Both icon ids take effect only when their attribute exists; otherwise they keep
            ' their current value, which is 0 on a new item.
            If currentElement.HasAttribute("fileTypeIconId") Then
                Me.FileTypeIconId = SerializableObject.GetInteger(currentElement, "fileTypeIconId")
            End If

            If currentElement.HasAttribute("fileStatusIconId") Then
                Me.FileStatusIconId = SerializableObject.GetInteger(currentElement, "fileStatusIconId")
            End If
        End Sub ' FromXml

#End Region ' XML Serialization

    End Class ' File

End Namespace
