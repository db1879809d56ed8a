' Models a folder that belongs to a case file or another node: it holds the folder's stored fields
' and works out derived values, such as the automatic discarding date, from its discarding code
' and parent file. Loading, saving, moving, deleting and most queries are shared or instance
' wrappers that check the provider and then forward to provider.FileFolder, so little persistence
' logic lives in the class itself. Related objects (parent file, path, file status, discarding
' code) are loaded through the provider on first read and cached in private fields. ToXml and
' FromXml give an attribute-based XML form, and on read most of the newer attributes are optional.
' A one-slot shared cache keyed by user, folder id, load time and logging flag lets LoadById with
' a reload interval reuse the folder it loaded last.
Option Compare Binary
Option Explicit On
Option Strict On
Option Infer Off

Imports System.ComponentModel
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.PseudoTuples

Namespace Model

    ''' <summary>
    ''' Most state is plain auto-properties filled by the provider or by FromXml; only the lazily
    ''' loaded references and the discarding-date logic hold behaviour of their own.
    ''' </summary>
    Public Class FileFolder
        Inherits GartaNiaObject
        Implements Interfaces.Designer.IEditableObject, Interfaces.IObjectWithPermissions, Interfaces.IObjectWithOffline

        ''' <summary>
        ''' Several members are aliases that share one value: Generic, Folder and Normal equal
        ''' Regular (0); Mail and EmailFolder equal Email (3); Agenda equals AgendaItem (4);
        ''' MediaFolder and MediaItem equal Media (5). Comparisons and Select Case branches
        ''' therefore match every alias of a value. The numeric values are what ToXml writes and
        ''' FromXml casts back, so an existing member must not be renumbered.
        ''' </summary>
        Enum FolderTypes
            Regular
            ''' <summary>
            ''' Image and Video keep their implicit values 1 and 2, because members declared after
            ''' them count on from these.
            ''' </summary>
            <Obsolete("This is obsolete folder type, but used for backward compatipility in Mobile")>
            Image
            <Obsolete("This is obsolete folder type, but used for backward compatipility in Mobile")>
            Video
            Email
            AgendaItem
            Media
            ' Names callers use: Generic is the regular folder, Undefined no type at all.
            Generic = Regular
            ''' <summary>
            ''' Undefined is -1, outside the implicit run from 0 to 5, so it cannot collide with a
            ''' real folder kind.
            ''' </summary>
            Undefined = -1
            Activities = 6
            Appointments = 7
            ' A folder of a case file; the move dialogs do not offer it as a target.
            File = 8
            ' Further members that callers use, numbered after the last value in order of first use.
            MediaFolder = Media
            ''' <summary>
            ''' The explicit numbers leave 9, 13, 16 to 18, 22 and 24 unused, because aliases sit
            ''' between them; a new member must take a value that no existing name uses, or it
            ''' silently becomes an alias.
            ''' </summary>
            SearchRootFolder = 10
            DraftFolder = 11
            SearchFolder = 12
            EmailFolder = Email
            TrashBasket = 14
            None = 15
            Folder = Regular
            Agenda = AgendaItem
            Mail = Email
            ' Further members that callers use, numbered after the last value in order of first use.
            SharedSaveBox = 19
            ProjectBasket = 20
            EmailGroup = 21
            MediaItem = Media
            RecycleBin = 23
            Normal = Regular
            MailArchive = 25
        End Enum

        ''' <summary>
        ''' These shared strings are fixed, untranslated names that any code in the process can
        ''' reassign; the properties below return the translated label for a provider instead.
        ''' </summary>
        Public Shared UploadedDocumentsSystemFolderName As String = "Uploaded documents"
        Public Shared UploadedImagesSystemFolderName As String = "Uploaded pictures"
        Public Shared UploadedVideosSystemFolderName As String = "Uploaded videos"
        ''' <summary>
        ''' Each of these label properties looks up a label key through the given provider, so the
        ''' text depends on that provider's language; GetSpecialName maps a FileFolderType to one of
        ''' them.
        ''' </summary>
        Public Shared ReadOnly Property UploadedDocumentsFolderName(provider As Provider) As String
            Get
                Return Label.GetLabel("@General_UploadedDocuments", provider)
            End Get
        End Property
        Public Shared ReadOnly Property UploadedImagesFolderName(provider As Provider) As String
            Get
                Return Label.GetLabel("@General_UploadedPictures", provider)
            End Get
        End Property
        Public Shared ReadOnly Property UploadedVideosFolderName(provider As Provider) As String
            Get
                Return Label.GetLabel("@General_UploadedVideos", provider)
            End Get
        End Property
        Public Shared ReadOnly Property UploadedMediaFolderName(provider As Provider) As String
            Get
                Return Label.GetLabel("@General_UploadedMedia", provider)
            End Get
        End Property
        Public Shared ReadOnly Property StreamFolderName(provider As Provider) As String
            Get
                Return Label.GetLabel("@General_Stream", provider)
            End Get
        End Property

        ''' <summary>
        ''' Friend, so code outside the assembly has to go through the shared Create factory, which
        ''' also rejects a null provider.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


        Property AutomaticDiscardingConflict As Boolean
        Property HasSubFiles As Boolean


        ''' <summary>
        ''' The folder counts as new only while Id is exactly 0; Save assigns Id from the provider's
        ''' return value.
        ''' </summary>
        Public Overrides ReadOnly Property IsNewObject As Boolean
            Get
                Return Me.Id = 0
            End Get
        End Property


        ''' <summary>
        ''' Created is kept in UTC, and the _LocalTime wrapper converts on each read and write, so
        ''' only Created should be serialized or compared.
        ''' </summary>
        Property Created As Date
        Property Created_LocalTime As Date
            Set(value As Date)
                ' ToUniversalTime treats a value of unspecified kind as local time, so callers
                ' should pass local times here.
                Created = value.ToUniversalTime()
            End Set
            Get
                Return Created.ToLocalTime
            End Get
        End Property
        Property CreatedBy As Integer
        Property CreatedBy_Name As String
        Property CreatedBy_DisplayName As String
        Property FileId As Integer

        ''' <summary>
        ''' Holds the parent file after its first load; it is not cleared when FileId changes later.
        ''' </summary>
        Dim _ParentFile As File
        Public ReadOnly Property ParentFile As File
            Get
                If Me._ParentFile Is Nothing Then
                    ' The six False flags are passed straight to File.LoadById;
                    ' InitializeAndGetFileFolderColumnView calls the same loader with a different
                    ' set of flags.
                    Me._ParentFile = File.LoadById(Provider, Me.FileId, False, False, False, False, False, False)
                End If
                Return Me._ParentFile
            End Get
        End Property

        Property Guid As String
        Property Id As Integer
        Property FolderType As FolderTypes
        Property LastEdited As Date
        Property LastEdited_LocalTime As Date
            Set(value As Date)
                LastEdited = value.ToUniversalTime()
            End Set
            Get
                Return LastEdited.ToLocalTime()
            End Get
        End Property
        Property LastEditedBy As Integer
        Property LastEditedBy_Name As String
        Property LastEditedBy_DisplayName As String

        Private _Path As GartaNiaObjectList(Of PathElement)
        Public Property Path As GartaNiaObjectList(Of PathElement)
            Get
                ' The path is fetched from the provider on first read and then kept; a caller that
                ' already has the path can set it and skip that query.
                If Me._Path Is Nothing Then Me._Path = Me.Provider.PathElement.GetPath(Enums.NodeType.FileFolder, Me.Id)
                Return Me._Path
            End Get
            Set(value As GartaNiaObjectList(Of PathElement))
                Me._Path = value
            End Set
        End Property
        ''' <summary>
        ''' Upper bound on Name length for callers and editors; this class does not check it.
        ''' </summary>
        Public Const NameMaxLength As Integer = 255
        Property Name As String
        Property OUId As Integer
        Property ParentId As Integer
        Property ParentType As Enums.NodeType
        Property Sort As Double
        Public Const DescriptionMaxLength As Integer = 255
        Property Description As String
        ''' <summary>
        ''' 0 means no responsible user; FileFolderAssigneResponsible fills in the current user for
        ''' an unsaved folder whose value is still 0 or less.
        ''' </summary>
        Property Responsible As Integer = 0

        Property FileStatusId As Integer
        Private _FileStatus As FileStatus
        ReadOnly Property FileStatus() As FileStatus
            Get
                ' A status id of 0 or less yields Nothing without a query. Once loaded, the status
                ' stays cached even if FileStatusId changes, unlike AutomaticDiscardingCode, which
                ' reloads when its id differs.
                If Me._FileStatus Is Nothing AndAlso Me.FileStatusId > 0 Then
                    Me._FileStatus = FileStatus.LoadById(Me.Provider, Me.FileStatusId)
                End If
                Return Me._FileStatus
            End Get
        End Property

        Public Property IsOffline As Boolean Implements Interfaces.IObjectWithOffline.IsOffline
        ''' <summary>
        ''' Unknown until the provider or FromXml supplies a state.
        ''' </summary>
        Public Property OfflineState As Enums.OfflineState = Enums.OfflineState.Unknown Implements Interfaces.IObjectWithOffline.OfflineState
        Property HasChildDocuments As Boolean
        ''' <summary>
        ''' False here can mean unknown as well as none; see the note in FromXml and the conditional
        ''' write in ToXml.
        ''' </summary>
        Property HasChildFolders As Boolean = False
        Property HasFilesOrDocuments As Boolean

        Property ColumnView As Integer
        Property HasNotes As Boolean
        Property Type As Enums.FileFolderType = 0
        Property TreeNodeFontString As String
        ''' <summary>
        ''' Only the XML string is stored, and each read builds a new font object from it, so
        ''' changes to the returned font are kept only after it is assigned back through the setter.
        ''' </summary>
        Property TreeNodeFont As TreeNodeFont
            Get
                Dim nodeFont As TreeNodeFont
                If String.IsNullOrEmpty(Me.TreeNodeFontString) Then
                    ' An empty string gives a default font built for this provider rather than
                    ' Nothing.
                    nodeFont = New TreeNodeFont(Me.Provider)
                Else
                    nodeFont = TreeNodeFont.FromXmlString(Me.Provider, Me.TreeNodeFontString)
                End If
                Return nodeFont

            End Get
            Set(value As TreeNodeFont)
                Me.TreeNodeFontString = value.ToXmlString()
            End Set
        End Property

        Property StreamLastActivityDate As Date
        Property StreamLastActivityDate_LocalTime As Date
            Set(value As Date)
                StreamLastActivityDate = value.ToUniversalTime
            End Set
            Get
                Return StreamLastActivityDate.ToLocalTime
            End Get
        End Property
        Property StreamRepliesCount As Integer

        Public Property PermissionRootRecordId As Integer Implements Interfaces.IObjectWithPermissions.PermissionRootRecordId
        Public Property PermissionRootTableId As Enums.TableId Implements Interfaces.IObjectWithPermissions.PermissionRootTableId
        Public Property PermissionsDisconnected As Boolean Implements Interfaces.IObjectWithPermissions.PermissionsDisconnected
        Property VisitStatus As Model.Web.VisitStatus
        Property PACReferenceId As Integer
        ''' <summary>
        ''' Starts as an empty string, not Nothing, so a folder read from XML without this attribute
        ''' still gives an empty token.
        ''' </summary>
        Property SubTreePathToken As String = String.Empty

        Property ParentFileIsLocked As Boolean
        Property AutomaticDiscardingCodeId As Integer
        Property AutomaticDiscardingState As Enums.DiscardingState
        ReadOnly Property InDiscardingRecycleBin As Boolean
            Get
                ' True for both kinds of discarding: the folder itself chosen (UserSelected) or
                ' taken along because a parent folder was chosen (ParentFolderSelected); Discarded
                ' and DiscardedAsChild below separate the two.
                Return Me.AutomaticDiscardingState = Enums.DiscardingState.UserSelected OrElse
                    Me.AutomaticDiscardingState = Enums.DiscardingState.ParentFolderSelected
            End Get
        End Property
        Dim _AutomaticDiscardingCode As AutomaticDiscardingCode
        ''' <summary>
        ''' Keeps the loaded code in step with AutomaticDiscardingCodeId: an id of 0 clears the
        ''' cache, and a cached code whose id differs from the current one is replaced by a new
        ''' load.
        ''' </summary>
        ReadOnly Property AutomaticDiscardingCode As AutomaticDiscardingCode
            Get
                If Me.AutomaticDiscardingCodeId = 0 Then
                    Me._AutomaticDiscardingCode = Nothing
                Else
                    If Me._AutomaticDiscardingCode Is Nothing OrElse
                        Me._AutomaticDiscardingCode.AutomaticDiscardingCodeId <> Me.AutomaticDiscardingCodeId Then

                        Me._AutomaticDiscardingCode = AutomaticDiscardingCode.LoadById(Me.Provider, Me.AutomaticDiscardingCodeId)
                    End If
                End If

                Return Me._AutomaticDiscardingCode

            End Get
        End Property

        Property DocumentCount As Integer

        ''' <summary>
        ''' The result is the earlier of the parent file's discarding date and the folder's own
        ''' date, so a folder never outlives its case file; Date.MaxValue stands for no discarding
        ''' date.
        ''' </summary>
        ReadOnly Property AutomaticDiscardingDate As Date
            Get

                ' With no code, or an unlimited one, the folder has no rule of its own and takes
                ' the parent file's date unchanged.
                If Me.AutomaticDiscardingCode Is Nothing Then
                    Return Me.ParentFile.AutomaticDiscardingDate
                End If

                If Me.AutomaticDiscardingCode.IsUnlimited Then
                    Return Me.ParentFile.AutomaticDiscardingDate
                End If

                ' d stays at Date.MaxValue when the trigger has not happened yet (status not
                ' reached, case not locked) or the trigger type matches no case.
                Dim d As Date = Date.MaxValue
                Select Case Me.AutomaticDiscardingCode.DiscardTrigger
                    Case AutomaticDiscardingCode.DiscardTriggerType.CaseStatusSetTo
                        ' The rule applies only while the case currently has the status named by
                        ' the code, and it counts from the moment that status was set.
                        If Me.AutomaticDiscardingCode.FileStatusId = Me.ParentFile.Status Then
                            d = Me.ParentFile.StatusChanged
                        End If

                    Case AutomaticDiscardingCode.DiscardTriggerType.CaseLocked
                        If Me.ParentFile.Locked Then
                            d = Me.ParentFile.LockDate
                        End If

                    Case AutomaticDiscardingCode.DiscardTriggerType.CaseCreated
                        d = Me.ParentFile.Created

                    Case AutomaticDiscardingCode.DiscardTriggerType.DocumentCreated
                        ' Document-based discarding has no single folder date, so this returns
                        ' MaxValue at once and does not take the minimum with the parent file's
                        ' date.
                        Return Date.MaxValue
                End Select

                ' MinValue is treated like MaxValue, so a start date that was never set cannot
                ' produce a discarding date far in the past.
                If d = Date.MaxValue OrElse d = Date.MinValue Then
                    d = Date.MaxValue
                Else
                    ' The period is added and then one more day, so discarding falls on the day
                    ' after the period ends: a case created on the 15th with Months and
                    ' PeriodNumber 6 gives the 16th, six months later. A period type that matches
                    ' no case leaves d at the trigger date itself.
                    Select Case Me.AutomaticDiscardingCode.Period
                        Case AutomaticDiscardingCode.PeriodType.Months
                            d = d.AddMonths(Me.AutomaticDiscardingCode.PeriodNumber).AddDays(1)
                        Case AutomaticDiscardingCode.PeriodType.Years
                            d = d.AddYears(Me.AutomaticDiscardingCode.PeriodNumber).AddDays(1)
                        Case AutomaticDiscardingCode.PeriodType.Days
                            d = d.AddDays(Me.AutomaticDiscardingCode.PeriodNumber).AddDays(1)
                    End Select
                End If

                ' For example, a parent file discarding on the 1st of a month and a folder date of
                ' the 16th of the same month give the 1st.
                Return {Me.ParentFile.AutomaticDiscardingDate, d}.Min()

            End Get
        End Property
        ReadOnly Property AutomaticDiscardingDate_LocalTime As Date
            Get
                ' The MaxValue marker is returned unconverted so callers can still compare against
                ' Date.MaxValue; converting it could shift or clamp it depending on the local
                ' offset. The date is computed again for the conversion.
                If Me.AutomaticDiscardingDate = Date.MaxValue Then
                    Return Date.MaxValue
                Else
                    Return Me.AutomaticDiscardingDate().ToLocalTime
                End If
            End Get
        End Property

        ReadOnly Property Discarded As Boolean
            Get
                ' Only folders the user picked themselves; those caught by a parent folder are
                ' reported by DiscardedAsChild.
                Return Me.AutomaticDiscardingState = Enums.DiscardingState.UserSelected
            End Get
        End Property
        ReadOnly Property DiscardedAsChild As Boolean
            Get
                Return Me.AutomaticDiscardingState = Enums.DiscardingState.ParentFolderSelected
            End Get
        End Property
        Property ApplicationName As String
        ''' <summary>
        ''' Sort column and direction for lists of this folder's contents, kept in ToXml and FromXml
        ''' with DisplayName ascending as the default.
        ''' </summary>
        Property DefaultSortProperty As String = "DisplayName"
        Property DefaultSortDirection As ListSortDirection = ListSortDirection.Ascending

        ''' <summary>
        ''' Copies only identity, placement, name, folder type and permission root into a tree node;
        ''' dates, discarding state and counts are left out.
        ''' </summary>
        Public Overrides Function ToNodeBase() As Nodes.NodeBase
            Dim node As New Nodes.FileFolder(Me.Provider)
            node.Id = Me.Id
            node.Parent = Me.ParentId
            node.ParentNodeType = Me.ParentType
            node.Name = Me.Name
            node.FolderType = Me.FolderType
            node.PermissionRootRecordId = Me.PermissionRootRecordId
            node.PermissionRootTableId = Me.PermissionRootTableId
            node.PermissionsDisconnected = Me.PermissionsDisconnected
            Return node
        End Function
        ''' <summary>
        ''' Both overloads reject a null provider and leave building the link to the provider; one
        ''' takes an id and the other a loaded folder.
        ''' </summary>
        Public Shared Function CreateLinkToDNO(provider As Provider, fileFolderId As Integer, action As Enums.TypeDNOShortcutAction) As String
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return provider.FileFolder.CreateLinkToDNO(fileFolderId, action)
        End Function
        Public Shared Function CreateLinkToDNO(provider As Provider, fileFolder As FileFolder, action As Enums.TypeDNOShortcutAction) As String
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return provider.FileFolder.CreateLinkToDNO(fileFolder, action)
        End Function

        Public Shared Function TryFindFolderByName(provider As Provider, parentId As Integer, parentType As Enums.NodeType,
                                               name As String) As FileFolder
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return provider.FileFolder.TryFindFolderByName(parentId, parentType, name)
        End Function

        ''' <summary>
        ''' Forwards to the shared organizational-unit name check with FileFolder as the node type.
        ''' GetFileFolderName treats a True result as the name being taken, and candidateName
        ''' returns whatever the shared check suggests.
        ''' </summary>
        Public Shared Function CheckName(provider As Provider, fileFolderId As Integer, parentId As Integer, parentType As Enums.NodeType,
                                 name As String, copyPrompt As String, ByRef candidateName As String) As Boolean
            Return OrganizationalUnit.CheckName(provider, fileFolderId, parentId, Enums.NodeType.FileFolder, parentType, name, String.Empty, copyPrompt, candidateName, "")
        End Function

        ''' <summary>
        ''' Rejects a null provider, then leaves the whole sync to provider.FileFolder with no
        ''' arguments of its own.
        ''' </summary>
        Public Shared Sub SyncEmailFolderGroupState(provider As Provider)
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            provider.FileFolder.SyncEmailFolderGroupState()
        End Sub
        ''' <summary>
        ''' Instance forms of Delete and Move use this folder's Id; the shared forms below take the
        ''' id as a parameter.
        ''' </summary>
        Public Sub Delete()
            Me.Provider.FileFolder.Delete(Me.Id)
        End Sub
        Public Sub Move(moveToId As Integer, moveToNodeType As Enums.NodeType, offlineState As Enums.OfflineState)
            ' The trailing empty string is passed for the provider's last Move parameter, the same
            ' as in the shared Move overload.
            Me.Provider.FileFolder.Move(Me.Id, moveToId, moveToNodeType, offlineState, String.Empty)
        End Sub

        ''' <summary>
        ''' Empty override: the folder does not refresh itself here; a fresh copy comes from
        ''' LoadById.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub
        Public Function Save(Optional overrideCreated As Boolean = False,
                             Optional overrideLastEdited As Boolean = False,
                             Optional ByVal callerSource As Enums.CallerSource = Enums.CallerSource.General) As Integer

            ' The provider returns the saved row's id, which is written back so that a new folder
            ' (Id 0) becomes an existing one and IsNewObject turns False.
            Me.Id = Me.Provider.FileFolder.Save(Me, overrideCreated, overrideLastEdited, callerSource)
            Return Me.Id

        End Function
        ''' <summary>
        ''' isImageFolder is a FolderTypes value despite its name; the call creates the folder by
        ''' default when it does not exist, and enforceFolderType defaults to False.
        ''' </summary>
        Public Shared Function GetByParentAndPath(provider As Provider, ByVal parentId As Integer,
                                              ByVal parentType As Enums.NodeType,
                                              ByVal path As String,
                                              ByVal isImageFolder As FolderTypes,
                                              Optional ByVal folderType As Enums.FileFolderType = 0,
                                              Optional ByVal enforceFolderType As Boolean = False,
                                              Optional ByVal createFileFolderIfNotExist As Boolean = True) As FileFolder

            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return provider.FileFolder.GetByParentAndPath(parentId, parentType, path, isImageFolder, folderType, enforceFolderType, createFileFolderIfNotExist)

        End Function
        ''' <summary>
        ''' Only the four uploaded-media FileFolderType values are replaced by the translated label;
        ''' any other type returns the given Name unchanged.
        ''' </summary>
        Public Shared Function GetSpecialName(provider As Provider, Name As String, Type As Enums.FileFolderType) As String
            Select Case Type
                Case Enums.FileFolderType.UploadedDocumentsFolder
                    Return UploadedDocumentsFolderName(provider)

                Case Enums.FileFolderType.UploadedImagesFolder
                    Return UploadedImagesFolderName(provider)

                Case Enums.FileFolderType.UploadedVideosFolder
                    Return UploadedVideosFolderName(provider)

                Case Enums.FileFolderType.UploadedMediaFolder
                    Return UploadedMediaFolderName(provider)

                Case Else
                    Return Name
            End Select

        End Function
        Public Shared Function LoadStreamsByFileId(provider As Provider, fileId As Integer) As GartaNiaObjectList(Of FileFolder)
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return provider.FileFolder.LoadStreamsByFileId(fileId)
        End Function
        ''' <summary>
        ''' LoadOnlyFoldersWithDocuments is passed straight on to the provider's filter.
        ''' </summary>
        Public Shared Function LoadByFileId(provider As Provider, fileId As Integer,
                                            LoadOnlyFoldersWithDocuments As Boolean) As GartaNiaObjectList(Of FileFolder)
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return provider.FileFolder.LoadByFileId(fileId, LoadOnlyFoldersWithDocuments)
        End Function
        Public Shared Function GetFileFolderByName(provider As Provider, parentFolderId As Integer,
                                                   parentFolderType As Enums.NodeType, fileFolderName As String,
                                                   fileFolderType As Enums.FileFolderType,
                                                   isImageFolder As FolderTypes) As FileFolder

            ' The folder is found or created with enforceFolderType False, so a folder of the same
            ' name but another type can come back, and the type is checked below.
            Dim folder As FileFolder = GetByParentAndPath(provider, parentFolderId,
                                                              parentFolderType, fileFolderName,
                                                              isImageFolder,
                                                              fileFolderType, False, True)

            If folder Is Nothing Then
                ' Reached only when lookup and creation both returned Nothing.
                Throw New Exception("Could not find/create File folder with name """ & fileFolderName & """")
            Else
                ' If fileFolderType is changed the name will be incorrect and the function should be calld recursively
                Dim suffixNumber As Integer = 1
                ' A same-named folder of another type is renamed with a free numeric suffix (for
                ' example "Reports" becomes "Reports1"), which frees the original name; the second
                ' lookup then finds or creates a folder under that name. Its result is returned
                ' without checking Type again.
                If folder.Type <> fileFolderType Then
                    folder.Name = GetFileFolderName(provider, parentFolderId, parentFolderType, fileFolderName, suffixNumber)
                    folder.Save()
                    ' The caller's isImageFolder value is passed on as the folder kind.
                    Return GetByParentAndPath(provider, parentFolderId, parentFolderType, fileFolderName, isImageFolder, fileFolderType, False)
                Else
                    Return folder
                End If

            End If

        End Function

        ''' <summary>
        ''' Tries name followed by nameSuffix and raises the suffix by one for each recursive call
        ''' while CheckName reports the name taken; with "Reports1" and "Reports2" taken, a start of
        ''' 1 yields "Reports3". Each taken name adds one level of recursion.
        ''' </summary>
        Private Shared Function GetFileFolderName(provider As Provider, parentId As Integer,
                                                  parentType As Enums.NodeType, name As String,
                                                  nameSuffix As Integer) As String

            Dim candidateName As String = Nothing
            Dim namePlusSuffix As String = name & nameSuffix
            ' -1 as the folder id means the check compares against every folder under the parent
            ' and excludes none as the one being renamed.
            If CheckName(provider, -1, parentId, parentType, namePlusSuffix, "", candidateName) Then
                nameSuffix += 1
                Return GetFileFolderName(provider, parentId, parentType, name, nameSuffix)
            Else
                Return namePlusSuffix
            End If

        End Function
        Public Shared Function HasAnySubFile(provider As Provider, folderId As Integer) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return provider.FileFolder.HasAnySubFile(folderId)

        End Function

        ''' <summary>
        ''' Shared form of Move for callers that have only an id; it passes the same trailing empty
        ''' string as the instance form.
        ''' </summary>
        Public Shared Sub Move(provider As Provider, fileFolderId As Integer, moveToId As Integer,
                               moveToNodeType As Enums.NodeType, offlineState As Enums.OfflineState)

            provider.FileFolder.Move(fileFolderId, moveToId, moveToNodeType, offlineState, String.Empty)

        End Sub

        Public Shared Function Create(provider As Provider) As FileFolder
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return New FileFolder(provider)
        End Function

        Public Shared Sub Delete(provider As Provider, fileFolderId As Integer)
            provider.FileFolder.Delete(fileFolderId)
        End Sub

        ''' <summary>
        ''' Id 0 returns False before the provider is checked, so even a null provider is accepted
        ''' for 0; negative ids throw.
        ''' </summary>
        Public Shared Function InUse(provider As Provider, fileFolderId As Integer) As Boolean
            'Always can be deleted
            If fileFolderId = 0 Then Return False

            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            If fileFolderId <= 0 Then
                Throw New ArgumentOutOfRangeException(NameOf(fileFolderId), fileFolderId,
                                        "The parameter has the value of 0 or below")
            End If

            Return provider.FileFolder.InUse(fileFolderId)
        End Function

        Public Shared Function LoadById(provider As Provider, fileFolderId As Integer,
                                        Optional logAction As Boolean = False) As FileFolder
            ' 0 means no folder and returns Nothing; only negative ids throw. The same order is
            ' used in the overload below.
            If fileFolderId = 0 Then Return Nothing
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            If fileFolderId <= 0 Then
                Throw New ArgumentOutOfRangeException(NameOf(fileFolderId), fileFolderId,
                                        "The parameter has the value of 0 or below")
            End If

            Return provider.FileFolder.LoadById(fileFolderId, logAction)
        End Function

        ''' <summary>
        ''' Cached variant: within the reload interval a repeated request for the same folder by the
        ''' same user returns the object from the shared one-slot cache instead of querying again,
        ''' and callers may then share one instance.
        ''' </summary>
        Public Shared Function LoadById(provider As Provider, fileFolderId As Integer, logAction As Boolean, intervalToNeedReloadSeconds As Integer) As FileFolder
            If fileFolderId = 0 Then Return Nothing
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            If fileFolderId <= 0 Then
                Throw New ArgumentOutOfRangeException(NameOf(fileFolderId), fileFolderId, "The parameter has the value of 0 or below")
            End If

            ' The interval is normalized here and again inside GetResentLoadedFileFolder;
            ' ParseResentLoadedFileFolderKey then uses the cache only for values from 10 to 3600
            ' seconds.
            intervalToNeedReloadSeconds = Gartania.StringHelperFunctions.String.CheckFixIntervalToNeedReloadSeconds(intervalToNeedReloadSeconds)
            Dim loadedFileFolder As FileFolder = GetResentLoadedFileFolder(provider, fileFolderId, logAction, intervalToNeedReloadSeconds)
            ' GetResentLoadedFileFolder already loads on a cache miss, so this second load runs
            ' only when it returned Nothing, either because the provider found no folder or
            ' because an exception was swallowed there.
            If loadedFileFolder Is Nothing Then
                loadedFileFolder = provider.FileFolder.LoadById(fileFolderId, logAction)
            End If
            Return loadedFileFolder
        End Function

        Public Shared Function LoadByNameAndParentObject(provider As Provider, name As String, parentType As Enums.NodeType,
                                                         parentId As Integer) As FileFolder
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return provider.FileFolder.LoadByNameAndParentObject(name, parentType, parentId)
        End Function

        ''' <summary>
        ''' An empty or Nothing id list returns False before the provider is checked; the list is
        ''' passed on as given.
        ''' </summary>
        Public Shared Function HasDocuments(provider As Provider, folderIdList As String) As Boolean
            If String.IsNullOrEmpty(folderIdList) Then Return False
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return provider.FileFolder.HasDocuments(folderIdList)
        End Function
        ''' <summary>
        ''' Moves only the offline state; the folder's parent is unchanged, unlike Move.
        ''' </summary>
        Public Sub MoveOffline(offlineState As Enums.OfflineState)
            Me.Provider.FileFolder.MoveOffline(Me.Id, offlineState)
        End Sub
        Public Shared Sub MoveOffline(provider As Provider, fileFolderId As Integer, offlineState As Enums.OfflineState)
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            provider.FileFolder.MoveOffline(fileFolderId, offlineState)
        End Sub
        Public Sub Sync()
            Me.Provider.FileFolder.Sync(Me.Id)
        End Sub

        Public Shared Sub Sync(provider As Provider, fileFolderId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            provider.FileFolder.Sync(fileFolderId)
        End Sub

        ''' <summary>
        ''' The base element is created first, and each field is then added as an attribute; FromXml
        ''' reads the same attribute names, so a rename has to be made in both places.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "id", Me.Id)
            SetAttribute(currentElement, "fileId", Me.FileId)
            SetAttribute(currentElement, "ouId", Me.OUId)
            SetAttribute(currentElement, "name", Me.Name)
            SetAttribute(currentElement, "description", Me.Description)
            SetAttribute(currentElement, "sort", Me.Sort)
            SetAttribute(currentElement, "guid", Me.Guid)
            SetAttribute(currentElement, "created", Me.Created)
            SetAttribute(currentElement, "createdBy", Me.CreatedBy)
            SetAttribute(currentElement, "createdByName", Me.CreatedBy_Name)
            SetAttribute(currentElement, "createdByDisplayName", Me.CreatedBy_DisplayName)
            SetAttribute(currentElement, "lastEdited", Me.LastEdited)
            SetAttribute(currentElement, "lastEditedBy", Me.LastEditedBy)
            SetAttribute(currentElement, "lastEditedByName", Me.LastEditedBy_Name)
            SetAttribute(currentElement, "LastEditedByDisplayName", Me.LastEditedBy_DisplayName)
            ' FolderType is written under the attribute name isImageFolder, which FromXml reads
            ' first.
            SetAttribute(currentElement, "isImageFolder", Me.FolderType)
            SetAttribute(currentElement, "parentId", Me.ParentId)
            SetAttribute(currentElement, "parentType", Me.ParentType)
            SetAttribute(currentElement, "isOffline", Me.IsOffline)
            SetAttribute(currentElement, "offlineState", Me.OfflineState)
            SetAttribute(currentElement, "fileStatusId", Me.FileStatusId)
            SetAttribute(currentElement, "hasChildDocuments", Me.HasChildDocuments)
            ' hasChildFolders is written only when True, because a False value cannot be trusted;
            ' a missing attribute therefore means unknown, as the note in FromXml explains.
            If Me.HasChildFolders Then
                SetAttribute(currentElement, "hasChildFolders", Me.HasChildFolders)
            End If
            SetAttribute(currentElement, "hasFilesOrDocuments", Me.HasFilesOrDocuments)
            SetAttribute(currentElement, "columnView", Me.ColumnView)
            SetAttribute(currentElement, "hasNotes", Me.HasNotes)
            SetAttribute(currentElement, "type", Me.Type)
            SetAttribute(currentElement, "treeNodeFontString", Me.TreeNodeFontString)
            SetAttribute(currentElement, "streamLastActivityDate", Me.StreamLastActivityDate)
            SetAttribute(currentElement, "streamRepliesCount", Me.StreamRepliesCount)
            SetAttribute(currentElement, "permissionRootRecordId", Me.PermissionRootRecordId)
            SetAttribute(currentElement, "permissionRootTableId", Me.PermissionRootTableId)
            SetAttribute(currentElement, "permissionsDisconnected", Me.PermissionsDisconnected)
            SetAttribute(currentElement, "responsible", Me.Responsible)
            SetAttribute(currentElement, "pacReferenceId", Me.PACReferenceId)
            SetAttribute(currentElement, "subTreePathToken", Me.SubTreePathToken)
            SetAttribute(currentElement, "parentFileIsLocked", Me.ParentFileIsLocked)
            SetAttribute(currentElement, "automaticDiscardingCodeId", Me.AutomaticDiscardingCodeId)
            SetAttribute(currentElement, "automaticDiscardingState", Me.AutomaticDiscardingState)
            SetAttribute(currentElement, "automaticDiscardingConflict", Me.AutomaticDiscardingConflict)
            SetAttribute(currentElement, "hasSubFiles", Me.HasSubFiles)
            SetAttribute(currentElement, "documentCount", Me.DocumentCount)
            SetAttribute(currentElement, "defaultSortProperty", Me.DefaultSortProperty)
            SetAttribute(currentElement, "defaultSortDirection", Me.DefaultSortDirection)
            Return currentElement

        End Function

        Public Shared Overloads Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As FileFolder
            ' The element name must match the class name exactly ("FileFolder"), otherwise an
            ' ArgumentException is thrown before any field is read.
            If currentElement.Name <> GetType(FileFolder).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(FileFolder).Name, currentElement.Name))
            End If
            Dim folder As New FileFolder(provider)
            With folder
                ' The attributes up to parentType are read unconditionally; the ones after them
                ' are read only when present, so older XML without them leaves the property
                ' defaults, such as DisplayName for the sort property.
                .Id = GetInteger(currentElement, "id")
                .FileId = GetInteger(currentElement, "fileId")
                .OUId = GetInteger(currentElement, "ouId")
                .Name = GetString(currentElement, "name")
                .Description = GetString(currentElement, "description")
                .Sort = GetDouble(currentElement, "sort")
                .Guid = GetString(currentElement, "guid")
                .Created = GetDate(currentElement, "created")
                .CreatedBy = GetInteger(currentElement, "createdBy")
                .CreatedBy_Name = GetString(currentElement, "createdByName")
                .CreatedBy_DisplayName = GetString(currentElement, "createdByDisplayName")
                .LastEdited = GetDate(currentElement, "lastEdited")
                .LastEditedBy = GetInteger(currentElement, "lastEditedBy")
                .LastEditedBy_Name = GetString(currentElement, "lastEditedByName")
                .LastEditedBy_DisplayName = GetString(currentElement, "LastEditedByDisplayName")
                ' isImageFolder takes precedence; the older folderType attribute is read only when
                ' it is missing, and with neither the FolderType stays 0 (Regular).
                If currentElement.Attributes("isImageFolder") IsNot Nothing Then
                    .FolderType = CType(GetInteger(currentElement, "isImageFolder"), FolderTypes)
                ElseIf currentElement.Attributes("folderType") IsNot Nothing Then ' Backward consumption - may be removed in the future
                    .FolderType = CType(GetInteger(currentElement, "folderType"), FolderTypes)
                End If
                .ParentId = GetInteger(currentElement, "parentId")
                .ParentType = CType(GetInteger(currentElement, "parentType"), Enums.NodeType)
                ' Failures here are swallowed. IsOffline is set before OfflineState is read, so if
                ' only the state fails, IsOffline keeps the parsed value and OfflineState stays
                ' Unknown.
                Try
                    .IsOffline = GetBoolean(currentElement, "isOffline")
                    .OfflineState = CType(GetInteger(currentElement, "offlineState"), Enums.OfflineState)
                Catch ex As Exception
                End Try
                ' A missing or unreadable fileStatusId is ignored and leaves 0, which the
                ' FileStatus property treats as no status.
                Try
                    .FileStatusId = GetInteger(currentElement, "fileStatusId")
                Catch ex As Exception
                End Try
                If currentElement.Attributes("hasChildDocuments") IsNot Nothing Then
                    folder.HasChildDocuments = GetBoolean(currentElement, "hasChildDocuments")
                End If
                If currentElement.HasAttribute("hasChildFolders") Then
                    '"hasChildFolders" is only true if there is at least one child folder - if true the value should be used. If there is no attribute hasChildFolders it is unknown. The HasChildFolders property is not serialized as Mobile and Client should not trust it when it is false.
                    folder.HasChildFolders = GetBoolean(currentElement, "hasChildFolders")
                End If
                If currentElement.Attributes("documentCount") IsNot Nothing Then
                    folder.DocumentCount = GetInteger(currentElement, "documentCount")
                End If
                If currentElement.Attributes("hasFilesOrDocuments") IsNot Nothing Then
                    folder.HasFilesOrDocuments = GetBoolean(currentElement, "hasFilesOrDocuments")
                End If
                If currentElement.Attributes("columnView") IsNot Nothing Then
                    .ColumnView = GetInteger(currentElement, "columnView")
                End If
                If currentElement.Attributes("hasNotes") IsNot Nothing Then
                    .HasNotes = GetBoolean(currentElement, "hasNotes")
                End If
                If currentElement.Attributes("type") IsNot Nothing Then
                    .Type = CType(GetInteger(currentElement, "type"), Enums.FileFolderType)
                End If
                If currentElement.Attributes("treeNodeFontString") IsNot Nothing Then
                    .TreeNodeFontString = GetString(currentElement, "treeNodeFontString")
                End If
                If currentElement.Attributes("streamLastActivityDate") IsNot Nothing Then
                    .StreamLastActivityDate = GetDate(currentElement, "streamLastActivityDate")
                End If
                If currentElement.Attributes("streamRepliesCount") IsNot Nothing Then
                    .StreamRepliesCount = GetInteger(currentElement, "streamRepliesCount")
                End If
                If currentElement.Attributes("permissionRootRecordId") IsNot Nothing Then
                    .PermissionRootRecordId = GetInteger(currentElement, "permissionRootRecordId")
                End If
                If currentElement.Attributes("permissionRootTableId") IsNot Nothing Then
                    .PermissionRootTableId = CType(GetInteger(currentElement, "permissionRootTableId"), Enums.TableId)
                End If
                If currentElement.Attributes("permissionsDisconnected") IsNot Nothing Then
                    .PermissionsDisconnected = GetBoolean(currentElement, "permissionsDisconnected")
                End If
                If currentElement.Attributes("responsible") IsNot Nothing Then
                    .Responsible = GetInteger(currentElement, "responsible")
                End If
                If currentElement.Attributes("pacReferenceId") IsNot Nothing Then
                    .PACReferenceId = GetInteger(currentElement, "pacReferenceId")
                End If
                If currentElement.Attributes("subTreePathToken") IsNot Nothing Then
                    .SubTreePathToken = GetString(currentElement, "subTreePathToken")
                End If
                If currentElement.Attributes("parentFileIsLocked") IsNot Nothing Then
                    .ParentFileIsLocked = GetBoolean(currentElement, "parentFileIsLocked")
                End If
                If currentElement.Attributes("automaticDiscardingCodeId") IsNot Nothing Then
                    .AutomaticDiscardingCodeId = GetInteger(currentElement, "automaticDiscardingCodeId")
                End If
                If currentElement.HasAttribute("automaticDiscardingState") Then
                    .AutomaticDiscardingState = CType(GetInteger(currentElement, "automaticDiscardingState"), Enums.DiscardingState)
                End If
                If currentElement.HasAttribute("automaticDiscardingConflict") Then
                    .AutomaticDiscardingConflict = GetBoolean(currentElement, "automaticDiscardingConflict")
                End If
                If currentElement.HasAttribute("hasSubFiles") Then
                    .HasSubFiles = GetBoolean(currentElement, "hasSubFiles")
                End If
                If currentElement.Attributes("defaultSortProperty") IsNot Nothing Then
                    .DefaultSortProperty = GetString(currentElement, "defaultSortProperty")
                End If
                If currentElement.Attributes("defaultSortDirection") IsNot Nothing Then
                    .DefaultSortDirection = CType(GetInteger(currentElement, "defaultSortDirection"), ListSortDirection)
                End If
            End With
            Return folder
        End Function
        ''' <summary>
        ''' Both interface methods read the Id property's backing field, so they see the same value
        ''' as Id.
        ''' </summary>
        Public Function GetPrimaryKey() As Integer Implements Interfaces.Designer.IEditableObject.GetPrimaryKey
            Return Me._Id
        End Function

        Public Function ObjectIsCreated() As Boolean Implements Interfaces.Designer.IEditableObject.ObjectIsCreated
            ' Stricter than IsNewObject: a negative id is neither new (Id = 0) nor created (Id >
            ' 0).
            Return Me._Id > 0
        End Function

        ''' <summary>
        ''' Gives an unsaved folder (Id 0 or less) with no responsible user the provider's current
        ''' user; saved folders and folders that already have a responsible user are left as they
        ''' are, and a null provider or folder does nothing.
        ''' </summary>
        Public Shared Sub FileFolderAssigneResponsible(provider As Provider, ByRef fileFolder As FileFolder)
            If provider Is Nothing OrElse fileFolder Is Nothing Then Return
            If fileFolder.Id <= 0 AndAlso fileFolder.Responsible <= 0 Then
                fileFolder.Responsible = provider.UserId
            End If
        End Sub

        'GartaNia 4 Upgrade

        Public Shared Sub ConvDocFol2EmailFol(provider As Provider)
            ' These conversion and email-group methods forward to provider.FileFolder without
            ' checking the provider first.
            provider.FileFolder.ConvDocFol2EmailFol()
        End Sub

        ''' <summary>
        ''' folderCouldBeEmpty is passed on unchanged, so how an empty folder is counted is decided
        ''' by the provider.
        ''' </summary>
        Public Shared Function ContainsEmailsOnly(provider As Provider, folderIdList As String, folderCouldBeEmpty As Boolean) As Boolean
            Return provider.FileFolder.ContainsEmailsOnly(folderIdList, folderCouldBeEmpty)
        End Function

        Public Shared Sub ConvEmailFol2DocFolById(provider As Provider, folderIdList As String)
            provider.FileFolder.ConvEmailFol2DocFolById(folderIdList)
        End Sub

        Public Shared Sub ConvDocFol2EmailFolById(provider As Provider, folderIdList As String)
            provider.FileFolder.ConvDocFol2EmailFolById(folderIdList)
        End Sub

        Public Shared Sub SaveEmailGroupState(provider As Provider, parentId As Integer, emailGroupType As Enums.EmailGroupType, emailGroupName As String, expand As Boolean, Optional retrieveGroupName As Boolean = False, Optional documentIdForRetrieve As Integer = 0)
            provider.FileFolder.SaveEmailGroupState(parentId, emailGroupType, emailGroupName, expand, retrieveGroupName, documentIdForRetrieve)
        End Sub

        Public Shared Sub SaveEmailGroupStateByParentAndDocumentId(provider As Provider, parentId As Integer, documentIdList As String, emailGroupType As Enums.EmailGroupType, expand As Boolean)
            provider.FileFolder.SaveEmailGroupStateByParentAndDocumentId(parentId, documentIdList, emailGroupType, expand)
        End Sub

        ''' <summary>
        ''' The provider returns the stored group name; for the two sent-date groupings that name is
        ''' read as a date and replaced by the translated name of the date period it falls in.
        ''' </summary>
        Public Shared Function GetEmailGroupName(provider As Provider, parentId As Integer, emailGroupType As Enums.EmailGroupType, documentId As Integer) As String
            Dim emailGroupName As String = provider.FileFolder.GetEmailGroupName(parentId, emailGroupType, documentId)
            If emailGroupType = Enums.EmailGroupType.SentDate OrElse emailGroupType = Enums.EmailGroupType.SentDateConversations Then
                Dim d As Date = Date.MinValue
                ' If the name is not a date, TryParse leaves d at MinValue, and the period is then
                ' worked out from MinValue.
                Date.TryParse(emailGroupName, d)
                Dim sentDate As Date = d
                ' startDate and endDate are passed to the period helper, and this method does not
                ' read them afterwards.
                Dim startDate As Date = Date.MinValue
                Dim endDate As Date = Date.MinValue
                Dim period As GartaNia.Fundamentals.Enums.EmailGroupDatePeriod = Functions.DateTime.DateToEmailGroupDatePeriod(sentDate, startDate, endDate)
                emailGroupName = Functions.DateTime.EmailGroupDatePeriodToString(period, provider)

            End If
            If String.IsNullOrEmpty(emailGroupName) Then
                ' An empty name, whether from the provider or from the period text, shows as the
                ' translated empty-brackets label; this call uses no provider.
                emailGroupName = Label.GetLabel("@general_emptybrackets")
            End If
            Return emailGroupName
        End Function

        Public Shared Sub CollapseAllGroups(provider As Provider, parentId As Integer, emailGroupType As Enums.EmailGroupType)
            provider.FileFolder.CollapseAllGroups(parentId, emailGroupType)
        End Sub

        Public Shared Sub ExpandAllGroups(provider As Provider, parentId As Integer, emailGroupType As Enums.EmailGroupType)
            provider.FileFolder.ExpandAllGroups(parentId, emailGroupType)
        End Sub

        ''' <summary>
        ''' parentId 0 and parentType 0 are the defaults passed on when the caller names no target
        ''' for the restore.
        ''' </summary>
        Public Shared Function RestoreFromAutomaticDiscardingRecycleBin(provider As Provider, folderId As Integer, Optional parentId As Integer = 0, Optional parentType As Enums.NodeType = 0) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return provider.FileFolder.RestoreFromAutomaticDiscardingRecycleBin(folderId, parentId, parentType)
        End Function

        Public Shared Sub Discard(provider As Provider, folderId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            provider.FileFolder.Discard(folderId)
        End Sub

        ''' <summary>
        ''' Builds the list of column views a user may pick for a Regular or Email folder, with a
        ''' system-default entry (id 0) first, and may change fileFolder.ColumnView through the
        ''' ByRef parameter: it resets a view no longer offered to 0, and for a new folder it copies
        ''' the view from the file type. The list is empty when canChangeView is False or the folder
        ''' is of another type.
        ''' </summary>
        Public Shared Function InitializeAndGetFileFolderColumnView(provider As Provider, ByRef fileFolder As FileFolder, canChangeView As Boolean) As GartaNiaObjectList(Of Model.Explorers.ExplorerView)
            Dim columnViews As New GartaNiaObjectList(Of Model.Explorers.ExplorerView)

            'Get ColumView. First get the right file to get the columnView from
            Dim fileId As Integer
            Dim settingValue As SettingDropDownItemNew
            ' settingValue is always Yes here, so the condition below depends only on the folder
            ' type.
            settingValue = SettingDropDownItemNew.Yes


            'If there is a defined column view setting we need to set the col view to 0, so that no general defined column level holds us back.
            If (fileFolder.FolderType = FileFolder.FolderTypes.Regular OrElse
                fileFolder.FolderType = FileFolder.FolderTypes.Email) AndAlso
                settingValue = SettingDropDownItemNew.Yes Then

                If canChangeView Then
                    Dim colView As Model.Explorers.ExplorerView

                    If fileFolder.FolderType = FileFolder.FolderTypes.Email Then
                        ' Email folders take their default from the email-folder setting and all
                        ' other folders from the document-folder setting; the chosen view's name
                        ' goes into the label of the default entry.
                        colView = Model.Explorers.ExplorerView.GetDefaultViewFromSetting(provider, SettingEnum.EmailFoldersDefault, True)
                    Else
                        colView = Model.Explorers.ExplorerView.GetDefaultViewFromSetting(provider, SettingEnum.DocumentFoldersDefault, True)
                    End If
                    ' The views are sorted by DisplayName before the default entry is inserted, so
                    ' that entry stays at index 0 whatever its name.
                    columnViews = Model.Explorers.ExplorerView.LoadByNodeType(provider, Model.Explorers.ExplorerView.ExplorerViewType.DocumentExplorer, Enums.NodeType.FileFolder, True, True)
                    columnViews.Sort("DisplayName", ListSortDirection.Ascending)

                    'System default column view
                    Dim defaultSystemView As Model.Explorers.ExplorerView = Model.Explorers.ExplorerView.Create(provider)

                    If colView IsNot Nothing Then
                        defaultSystemView.DisplayName = Label.GetLabel("@SystemDefaultValue", colView.DisplayName)
                    Else
                        defaultSystemView.DisplayName = Label.GetLabel("@DefaultSystemValue")
                    End If

                    ' Id 0 is how the system default is stored in ColumnView, which is why a
                    ' ColumnView of 0 always counts as found below.
                    defaultSystemView.ExplorerViewId = 0
                    columnViews.Insert(0, defaultSystemView)

                    Dim foundView As Boolean = False
                    For Each colew As Model.Explorers.ExplorerView In columnViews
                        If fileFolder.ColumnView = colew.ExplorerViewId Then
                            foundView = True
                            Exit For
                        End If
                    Next

                    'The folder's col view is no longer an allowed col view (the corect view is not set )
                    If Not foundView Then
                        ' e.g. a folder with ColumnView 7 when no view with id 7 was loaded ends
                        ' up with 0, the system default.
                        fileFolder.ColumnView = 0  'Set to System default
                    End If
                End If
            End If

            'If there is still no colView we need to inherit it
            If fileFolder.ColumnView = 0 And fileFolder.Id = 0 Then 'should not show inherited col view in the folders list for existing folder
                If fileFolder.ParentType = Enums.NodeType.FileFolder Then
                    ' A folder nested in another folder takes the file from its parent folder; a
                    ' folder at the top of a file uses its own FileId, and fileId stays 0 when the
                    ' parent folder cannot be loaded.
                    Dim parentFolder As FileFolder = FileFolder.LoadById(provider, fileFolder.ParentId)
                    If parentFolder IsNot Nothing Then
                        fileId = parentFolder.FileId
                    End If
                Else
                    fileId = fileFolder.FileId
                End If

                Dim ownerFile As File = File.LoadById(provider, fileId, False, False, True, True, False, False)
                If ownerFile IsNot Nothing AndAlso ownerFile.FileType IsNot Nothing Then
                    ' Only Regular and Email folders get a default from the file type; other
                    ' folder types keep 0.
                    Select Case fileFolder.FolderType
                        Case FileFolder.FolderTypes.Regular
                            fileFolder.ColumnView = ownerFile.FileType.DocumentFolderColumnView
                        Case FileFolder.FolderTypes.Email
                            fileFolder.ColumnView = ownerFile.FileType.EmailFolderColumnView
                    End Select
                End If
            End If

            Return columnViews
        End Function

        ''' <summary>
        ''' Backslash separator between folder names in a path string.
        ''' </summary>
        Public Const PATH_SPLITTER As Char = "\"c

        ''' <summary>
        ''' One-slot cache shared by every caller in the process: T1Prop is the key string
        ''' "userId_folderId_yyyyMMddHHmmss_logAction" and T2Prop is the folder loaded at that time;
        ''' a new load replaces it.
        ''' </summary>
        Private Shared _LastLoadedByIdFileFolder As PseudoTuple(Of String, FileFolder)
        Public Shared Property LastLoadedByIdFileFolder As PseudoTuple(Of String, FileFolder)
            Get
                Return _LastLoadedByIdFileFolder
            End Get
            Private Set(value As PseudoTuple(Of String, FileFolder))
                _LastLoadedByIdFileFolder = value
            End Set
        End Property
        ''' <summary>
        ''' Returns the cached folder when ParseResentLoadedFileFolderKey accepts the stored key for
        ''' this user, id, logging flag and interval; otherwise it loads through the provider and
        ''' stores the result under a new key. Any exception makes it return Nothing, and LoadById
        ''' then loads directly.
        ''' </summary>
        Public Shared Function GetResentLoadedFileFolder(provider As Provider, fileFolderId As Integer, logAction As Boolean, intervalToNeedReloadSeconds As Integer) As FileFolder
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Try
                intervalToNeedReloadSeconds = Gartania.StringHelperFunctions.String.CheckFixIntervalToNeedReloadSeconds(intervalToNeedReloadSeconds)
                Dim userId As Integer = 0
                ' Without a current user the key uses 0, so anonymous loads share entries only
                ' with other anonymous loads.
                If provider.CurrentUser IsNot Nothing Then userId = provider.CurrentUser.UserId
                Dim loadedFileFolder As FileFolder = Nothing
                Dim needLoad As Boolean = True
                If LastLoadedByIdFileFolder IsNot Nothing _
                    AndAlso Not String.IsNullOrEmpty(LastLoadedByIdFileFolder.T1Prop) _
                    AndAlso ParseResentLoadedFileFolderKey(provider, LastLoadedByIdFileFolder.T1Prop, userId, fileFolderId, logAction, intervalToNeedReloadSeconds) Then
                    loadedFileFolder = LastLoadedByIdFileFolder.T2Prop
                    needLoad = False
                End If

                If needLoad = True Then
                    loadedFileFolder = provider.FileFolder.LoadById(fileFolderId, logAction)

                    Dim fileFolderKey As String = String.Empty
                    'save resent loaded fileId in static property
                    Try
                        Dim currentDateTime As String = Date.Now.ToString(format:="yyyyMMddHHmmss")
                        ' CInt(True) is -1 in VB, so a load with logging gives for example
                        ' "12_345_yyyyMMddHHmmss_-1" (timestamp in local time) and a load without
                        ' logging ends in "_0". The key is stored even when the provider returned
                        ' Nothing.
                        fileFolderKey = String.Format("{0}_{1}_{2}_{3}", userId.ToString, fileFolderId.ToString, currentDateTime, CInt(logAction).ToString)
                    Catch ex As Exception
                        ' If building the key fails, the error is reported through the debug
                        ' logger and the cache is left as it was, while the freshly loaded folder
                        ' is still returned.
                        Log.LogException.ThrowDebugExceptionFromClient(provider, ex, True)
                    End Try
                    If Not String.IsNullOrEmpty(fileFolderKey) Then
                        LastLoadedByIdFileFolder = New PseudoTuple(Of String, FileFolder)(fileFolderKey, loadedFileFolder)
                    End If
                End If

                Return loadedFileFolder
            Catch ex As Exception
            End Try
            Return Nothing
        End Function
        Private Shared Function ParseResentLoadedFileFolderKey(provider As Provider, prop1 As String, userId As Integer, fileFolderId As Integer, logAction As Boolean, intervalToNeedReloadSeconds As Integer) As Boolean
            Try
                ' Intervals outside 10 to 3600 seconds never reuse the cache, so every call with
                ' such a value reloads and overwrites the entry.
                If intervalToNeedReloadSeconds < 10 Or intervalToNeedReloadSeconds > 3600 Then Return False
                If String.IsNullOrEmpty(prop1) Then Return False
                Dim splitStr As String() = prop1.Split(CChar("_"))
                ' Exactly four parts separated by underscores are required; anything else counts
                ' as a miss and is never an error.
                If splitStr Is Nothing OrElse splitStr.Length <> 4 Then Return False
                'check user
                Dim splitItem0 As String = splitStr(0)
                Dim userIdLoaded As Integer = 0
                If String.IsNullOrEmpty(splitItem0) Then Return False
                If Not Integer.TryParse(splitItem0, userIdLoaded) Then Return False
                ' An entry loaded for another user is never reused, because the cached object
                ' reflects what that user loaded.
                If userIdLoaded <> userId Then Return False
                'check resent loaded fileFolderId
                Dim splitItem1 As String = splitStr(1)
                Dim resentLoadedFilfolderId As Integer = 0
                If String.IsNullOrEmpty(splitItem1) Then Return False
                If Not Integer.TryParse(splitItem1, resentLoadedFilfolderId) Then Return False
                ' The cached entry must be for the same positive folder id.
                If fileFolderId <= 0 Or (fileFolderId <> resentLoadedFilfolderId) Then Return False
                'check logAction 
                Dim splitItem3 As String = splitStr(3)
                Dim logActionSplitItem3 As Integer = 0
                If String.IsNullOrEmpty(splitItem3) Then Return False
                If Not Integer.TryParse(splitItem3, logActionSplitItem3) Then Return False
                ' Only 0 (False) and -1 (True) are valid flags. An entry loaded without logging
                ' cannot serve a request that wants the load logged, while an entry loaded with
                ' logging may serve one that does not.
                If Not (logActionSplitItem3 = 0 Or logActionSplitItem3 = -1) Then Return False
                If logActionSplitItem3 = 0 And logAction Then Return False
                'check dateTime
                Dim splitItem2 As String = splitStr(2)
                ' The timestamp part is checked last and must be exactly 14 characters, the length
                ' of the yyyyMMddHHmmss pattern, before the helper parses it and checks whether it
                ' is still within the interval.
                If String.IsNullOrEmpty(splitItem2) OrElse splitItem2.Length <> "yyyyMMddHHmmss".Length Then Return False
                Return Gartania.StringHelperFunctions.String.ParseToDateAndCheckInterval(splitItem2, intervalToNeedReloadSeconds)
            Catch ex As Exception
                ' Parsing errors are reported through the debug logger and treated as a miss, so
                ' the caller falls back to a fresh load.
                Log.LogException.ThrowDebugExceptionFromClient(provider, ex, True)
                Return False
            End Try
        End Function


    End Class

End Namespace
