' Represents one file record in a hierarchy. It holds many plain properties, plus lazy getters
' that fetch related data (type, status, path, parts, taxonomy items, notes) through the Provider
' inherited from GartaNiaObject. Its shared methods check the provider argument and pass the work
' to provider.File. Two XML readers and two writers move the record to and from element attributes
' and child lists, and UpdateCustomData chains them: it serializes the file, merges caller XML
' into it, rebuilds a File with FromXml and saves that copy. Creation helpers fill CustomData and
' parts from form design defaults, or from a source file when copying.
Imports System.ComponentModel
Imports System.Text
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.HierachyItems.Taxonomy
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.Configuration
Namespace Model
    Partial Public Class File
        Inherits GartaNiaObject
        Implements GartaNia.Fundamentals.Interfaces.Designer.ICustomData, Interfaces.Designer.IEditableObject, Interfaces.IObjectWithParts, GartaNia.Fundamentals.Interfaces.IObjectWithPermissions, Interfaces.IObjectWithOffline, Interfaces.IAddigionalLogArgumentsSupport, GartaNia.Fundamentals.Interfaces.IObjectWithConversations

        ''' <summary>
        ''' Sentinel that Provider.File.Save returns for a failed save. The instance Save leaves Id
        ''' untouched when it sees this value. Any other result, including zero, becomes the new Id.
        ''' </summary>
        Public Const COUNT_UNSUCCESS_EXECUTED_OBJECTS As Integer = -1

        ''' <summary>
        ''' Factory for a new, unsaved File bound to the given provider. A null provider is rejected
        ''' here, before any lazy getter would fail on it later. The constructor is Friend, so code
        ''' outside this assembly creates files through this method.
        ''' </summary>
        Public Overloads Shared Function Create(ByVal provider As GartaNia.Fundamentals.Model.Provider) As File
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            Else
                Return New File(provider)
            End If
        End Function
        ''' <summary>
        ''' A file counts as new while Id is zero. After Save stores the id returned by the
        ''' provider, this turns False. ObjectIsCreated returns the opposite of this test.
        ''' </summary>
        Public Overrides ReadOnly Property IsNewObject As Boolean
            Get
                Return Id = 0
            End Get
        End Property
        Public Property RefNodeId As Integer
            Get
                Return _RefNodeId
            End Get
            Set(ByVal value As Integer)
                _RefNodeId = value
            End Set
        End Property
        Public Property Rank As Integer
            Get
                Return _Rank
            End Get
            Set(ByVal value As Integer)
                _Rank = value
            End Set
        End Property
        Public Property Id As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property
        Public Property OUId As Integer
            Get
                Return _OUId
            End Get
            Set(ByVal value As Integer)
                _OUId = value
            End Set
        End Property
        Public Property NodeType As GartaNia.Fundamentals.Enums.NodeType
            Get
                Return _NodeType
            End Get
            Set(ByVal value As GartaNia.Fundamentals.Enums.NodeType)
                _NodeType = value
            End Set
        End Property
        ''' <summary>
        ''' Backed by the field _FileId. Both XML readers and both writers map it to the attribute
        ''' "fileId". CreateCustomDataAndParts loads the file with this id when it copies identity
        ''' data from the parent.
        ''' </summary>
        Public Property ParentFileId As Integer
            Get
                Return _FileId
            End Get
            Set(ByVal value As Integer)
                _FileId = value
            End Set
        End Property
        ''' <summary>
        ''' Limit published for callers and forms. The Title setter stores text of any length
        ''' without checking it. NumberMaxLength, SynchronizeIdentifierMaxLength,
        ''' DescriptionMaxLength and IdentityValueMaxLength follow the same rule.
        ''' </summary>
        Public Const TitleMaxLength As Integer = 255
        Public Property Title As String
            Get
                Return _Title
            End Get
            Set(ByVal value As String)
                _Title = value
            End Set
        End Property


        ''' <summary>
        ''' Массив шаблонов отображения заголовка
        '''
        ''' [ОПИСАНИЕ]
        ''' Синтаксис DisplayTitle[string pattern].
        ''' Позволяет получить заголовок с учетом переданного в аргументах шаблона.
        ''' В шаблоне могут быть указаны следующие аргументы:
        ''' {title} - заголовок объекта;
        ''' {number} - номер объекта;
        ''' Пример "{number} {title}" - синтаксис единственно корректный
        '''</summary>
        Public ReadOnly Property DisplayTitle() As String
            Get
                ' The pattern stays empty unless the file has a type whose DisplayNamePattern is
                ' non-empty. Reading FileType here may load the type through the provider on first
                ' use, so this property can cause a database or service call.
                Dim pattern As String = ""

                If FileType IsNot Nothing Then
                    If Not String.IsNullOrEmpty(FileType.DisplayNamePattern) Then
                        pattern = FileType.DisplayNamePattern
                    End If
                End If

                Dim delimiter As String = ""
                ' The separator is the user-level value of the FileNamePatternSeparator setting,
                ' read on every call, so a changed setting shows up at once.
                ' OUItemNameFormatter.GetFileName then combines Title, Number, the pattern and
                ' this delimiter.
                delimiter = GartaNia.Fundamentals.Model.Settings.AllSettings(Setting.SettingEnum.FileNamePatternSeparator).Value(Setting.TypeSetting.UserSetting)

                Return OUItemNameFormatter.GetFileName(Title, Number, pattern, delimiter)
            End Get
        End Property


        ''' <summary>
        ''' Массив шаблонов отображения заголовка
        '''
        ''' [ОПИСАНИЕ]
        ''' Синтаксис DisplayTitle[string title].
        ''' Позволяет установить заголовок и получить его с учетом переданного в аргументах шаблона.
        ''' В шаблоне могут быть указаны следующие аргументы:
        ''' {title} - заголовок объекта;
        ''' {number} - номер объекта;
        ''' Пример "{number} {title}" - синтаксис единственно корректный
        '''</summary>
        Public ReadOnly Property DisplayTitle(ByVal title As String) As String
            Get
                ' Same lookup as the parameterless DisplayTitle, but it formats the passed title
                ' instead of the stored Title. Callers can therefore preview a name before
                ' assigning it, and Title itself is not changed.
                Dim pattern As String = ""

                If FileType IsNot Nothing Then
                    If Not String.IsNullOrEmpty(FileType.DisplayNamePattern) Then
                        pattern = FileType.DisplayNamePattern
                    End If
                End If

                Dim delimiter As String = ""

                delimiter = GartaNia.Fundamentals.Model.Settings.AllSettings(Setting.SettingEnum.FileNamePatternSeparator).Value(Setting.TypeSetting.UserSetting)

                Return OUItemNameFormatter.GetFileName(title, Number, pattern, delimiter)
            End Get

        End Property

        Public Property OldFileTypeId As Integer = 0
        Public Property TypeId As Integer
            Get
                Return _TypeId
            End Get
            Set(ByVal value As Integer)
                _TypeId = value
            End Set
        End Property
        Public Property Sort As Double
            Get
                Return _Sort
            End Get
            Set(ByVal value As Double)
                _Sort = value
            End Set
        End Property
        Public Property Guid As String
            Get
                Return _Guid
            End Get
            Set(ByVal value As String)
                _Guid = value
            End Set
        End Property
        Public Property Created As Date
            Get
                Return _Created
            End Get
            Set(ByVal value As Date)
                _Created = value
            End Set
        End Property
        ''' <summary>
        ''' Created is kept as stored. This view converts it with Date.ToLocalTime, which treats a
        ''' value of unspecified kind as UTC, and the setter converts back with ToUniversalTime.
        ''' LastEdited, StatusChanged, JournalDate and FinishDate have the same pair of properties.
        ''' </summary>
        Public Property Created_LocalTime As Date
            Get
                Return Created.ToLocalTime
            End Get
            Set(ByVal value As Date)
                Me.Created = value.ToUniversalTime
            End Set
        End Property
        Public Property CreatedById As Integer
            Get
                Return _CreatedById
            End Get
            Set(ByVal value As Integer)
                _CreatedById = value
            End Set
        End Property
        Public Property CreatedBy_Name As String
            Get
                Return _CreatedBy_Name
            End Get
            Set(ByVal value As String)
                _CreatedBy_Name = value
            End Set
        End Property
        Public Property CreatedBy_DisplayName As String
            Get
                Return _CreatedBy_DisplayName
            End Get
            Set(ByVal value As String)
                _CreatedBy_DisplayName = value
            End Set
        End Property
        Public Property LastEdited As Date
            Get
                Return _LastEdited
            End Get
            Set(ByVal value As Date)
                _LastEdited = value
            End Set
        End Property
        Public Property LastEdited_LocalTime As Date
            Get
                Return LastEdited.ToLocalTime
            End Get
            Set(ByVal value As Date)
                LastEdited = value.ToUniversalTime
            End Set
        End Property
        Public Property LastEditedById As Integer
            Get
                Return _LastEditedById
            End Get
            Set(ByVal value As Integer)
                _LastEditedById = value
            End Set
        End Property
        Public Property LastEditedBy_Name As String
            Get
                Return _LastEditedBy_Name
            End Get
            Set(ByVal value As String)
                _LastEditedBy_Name = value
            End Set
        End Property
        Public Property LastEditedBy_DisplayName As String
            Get
                Return _LastEditedBy_DisplayName
            End Get
            Set(ByVal value As String)
                _LastEditedBy_DisplayName = value
            End Set
        End Property
        Public Property CustomData As String Implements Interfaces.Designer.ICustomData.CustomData
            Get
                Return _CustomData
            End Get
            Set(ByVal value As String)
                _CustomData = value
            End Set
        End Property
        Public Property NearestOUName As String
            Get
                Return _NearestOUName
            End Get
            Set(ByVal value As String)
                _NearestOUName = value
            End Set
        End Property
        Private _Path As GartaNiaObjectList(Of PathElement)
        ''' <summary>
        ''' Built on first read from Provider.PathElement.GetPath, using node type File and this Id,
        ''' and then cached. It is not rebuilt when Id or ParentFileId change later. Assigning
        ''' Nothing through the setter clears the cache, so the next read loads the path again.
        ''' </summary>
        Public Property Path As GartaNiaObjectList(Of PathElement)
            Get
                If (_Path Is Nothing) Then
                    _Path = Provider.PathElement.GetPath(Enums.NodeType.File, Id)
                End If
                Return _Path
            End Get
            Set(ByVal value As GartaNiaObjectList(Of PathElement))
                _Path = value
            End Set
        End Property
        Public Property Summary As String
            Get
                Return _Summary
            End Get
            Set(ByVal value As String)
                _Summary = value
            End Set
        End Property

        ''' <summary>
        ''' Taxonomy items of the file, cached in _JournalItems. With isLoadJournalItems True and
        ''' nothing cached, a new file (id 0) starts from the taxonomy of each type linked to its
        ''' file type, and a saved file (id above 0) loads its stored selection. The getter never
        ''' returns Nothing: with no result it caches an empty list. That cached list then blocks
        ''' any later load, even when True is passed, so a first read with False decides the
        ''' outcome.
        ''' </summary>
        Public Property JournalItems(Optional isLoadJournalItems As Boolean = True) As GartaNiaObjectList(Of HierachyItems.Taxonomy.Item)

            Get

                If (isLoadJournalItems AndAlso _JournalItems Is Nothing) AndAlso Me._Id = 0 Then
                    ' Taxonomy types are looked up by the parent table FileType_TableId and this
                    ' file's _TypeId. TypeId must therefore be set before the first read on a new
                    ' file, or no types are found and the list stays empty.
                    Dim journalItemsTypes As GartaNiaObjectList(Of TaxonomyType) = TaxonomyType.LoadByParent(Me.Provider, Enums.TableId.FileType_TableId, Me._TypeId)

                    If (journalItemsTypes IsNot Nothing AndAlso journalItemsTypes.Count > 0) Then
                        _JournalItems = New GartaNiaObjectList(Of HierachyItems.Taxonomy.Item)
                        For Each journalItemType As TaxonomyType In journalItemsTypes
                            ' Each type contributes its Taxonomy item in the order returned.
                            ' Nothing filters out an item that appears under two types.
                            _JournalItems.Add(journalItemType.Taxonomy)
                        Next
                    End If

                End If

                ' Runs only when the new-file branch above left nothing cached. The two branches
                ' exclude each other through the _Id test (0 versus above 0), so a negative id
                ' loads nothing and ends with an empty list.
                If (isLoadJournalItems AndAlso _JournalItems Is Nothing) AndAlso Me._Id > 0 Then
                    _JournalItems = Me.Provider.Item.LoadSelection(Enums.TableId.File_TableId, Me._Id)
                End If
                If _JournalItems Is Nothing Then
                    _JournalItems = New GartaNiaObjectList(Of HierachyItems.Taxonomy.Item)()
                End If
                Return _JournalItems
            End Get
            Set(ByVal value As GartaNiaObjectList(Of HierachyItems.Taxonomy.Item))
                _JournalItems = value
            End Set
        End Property

        ''' <summary>
        ''' Parts are loaded from Provider.Part only when nothing is cached, the file has a positive
        ''' id and IsLoadParts is True. In every other case the getter caches and returns an empty
        ''' list, so a first read with False on a saved file prevents later loads. The setter
        ''' ignores its argument and simply replaces the cache.
        ''' </summary>
        Public Property Parts(Optional IsLoadParts As Boolean = True) As GartaNiaObjectList(Of Part.Part)
            Get
                If _Parts Is Nothing AndAlso _Id > 0 Then
                    If IsLoadParts Then
                        ' Parts are loaded by this file's id with File_TableId as the parent
                        ' table.
                        _Parts = Provider.Part.LoadByParent(_Id, Enums.TableId.File_TableId)
                    End If
                End If
                If _Parts Is Nothing Then
                    _Parts = New GartaNiaObjectList(Of Part.Part)()
                End If
                Return _Parts
            End Get
            Set(ByVal value As GartaNiaObjectList(Of Part.Part))
                _Parts = value
            End Set
        End Property

        ''' <summary>
        ''' Interface view of Parts that always asks for loading, so reading it on a saved file may
        ''' query the provider once. Responsible, IsResponsible, SaveParts and the copy helpers all
        ''' reach the parts through this property.
        ''' </summary>
        Public Property PartList As GartaNiaObjectList(Of Part.Part) Implements Interfaces.IObjectWithParts.PartList
            Get
                Return Parts(True)
            End Get
            Set(ByVal value As GartaNiaObjectList(Of Part.Part))
                Parts(True) = value
            End Set
        End Property

        ''' <summary>
        ''' True once _Parts holds a list, loaded or empty. Reading Parts or PartList fills the
        ''' field, so check this property before them when a load must be avoided.
        ''' </summary>
        Public ReadOnly Property PartsAreLoaded As Boolean
            Get
                Return _Parts IsNot Nothing
            End Get
        End Property


        Public Property ConversationItems As GartaNiaObjectList(Of ConversationV2.Conversation) Implements Interfaces.IObjectWithConversations.ConversationItems
            Get
                Return _ConversationItems
            End Get
            Set(ByVal value As GartaNiaObjectList(Of ConversationV2.Conversation))
                _ConversationItems = value
            End Set
        End Property
        Public Property CreatedBy As GartaNia.Fundamentals.Model.Users.UserInformation
            Get
                Return _CreatedBy
            End Get
            Set(ByVal value As GartaNia.Fundamentals.Model.Users.UserInformation)
                _CreatedBy = value
            End Set
        End Property
        Public Property LastEditedBy As GartaNia.Fundamentals.Model.Users.UserInformation
            Get
                Return _LastEditBy
            End Get
            Set(ByVal value As GartaNia.Fundamentals.Model.Users.UserInformation)
                _LastEditBy = value
            End Set
        End Property
        Private _FileType As FileType
        ''' <summary>
        ''' Loaded on first read from Provider.FileType by _TypeId and then cached. The setter
        ''' writes the type's FileTypeId into _TypeId, or 0 for Nothing, so TypeId and the cached
        ''' type agree after an assignment.
        ''' </summary>
        Public Property FileType As FileType
            Get
                If _FileType Is Nothing Then
                    _FileType = Provider.FileType.LoadById(_TypeId)
                End If
                Return _FileType
            End Get
            Set(ByVal value As FileType)
                If value Is Nothing Then
                    Me._TypeId = 0
                Else
                    Me._TypeId = value.FileTypeId
                End If
                Me._FileType = value
            End Set
        End Property
        Public Const NumberMaxLength As Integer = 30
        Public Property Number As String
            Get
                Return _Number
            End Get
            Set(ByVal value As String)
                _Number = value
            End Set
        End Property
        Public Property DocumentCount As Integer
            Get
                Return _DocumentCount
            End Get
            Set(ByVal value As Integer)
                _DocumentCount = value
            End Set
        End Property
        Public Property FirstLevelDocumentCount As Integer

        ''' <summary>
        ''' Picks the WebSiteAndPage image when HasWebPage is set and the File image otherwise. No
        ''' other state affects the choice.
        ''' </summary>
        Public ReadOnly Property Image As Enums.Images
            Get
                If HasWebPage Then
                    Return Enums.Images.WebSiteAndPage
                Else
                    Return Enums.Images.File
                End If
            End Get
        End Property

        ''' <summary>
        ''' Scans PartList, loading it if needed, for the first part with field name "Responsible",
        ''' part table Personel_TableId and table File_TableId. It returns that part's PartRecordId,
        ''' or 0 when no part matches. The matching part must be a Part.UserPart, because DirectCast
        ''' throws for any other part type.
        ''' </summary>
        <Obsolete("Property 'Responsible' is obsolete. Use instead it property 'IsResponsible'")>
        Public ReadOnly Property Responsible As Integer
            Get

                If (PartList IsNot Nothing AndAlso PartList.Count > 0) Then

                    For Each _part As Part.Part In PartList
                        If (_part.FieldName = RESPONSIBLE_FIELDNAME AndAlso _
                            _part.PartTableId = Enums.TableId.Personel_TableId AndAlso _
                            _part.TableId = Enums.TableId.File_TableId) Then
                            Return DirectCast(_part, Part.UserPart).PartRecordId
                        End If
                    Next

                End If

                Return 0

            End Get
        End Property
        Private _LockDate As Date
        Public Property LockDate As Date
            Get
                Return _LockDate
            End Get
            Set(ByVal value As Date)
                _LockDate = value
            End Set
        End Property
        Private _AutomaticDiscardingConflict As Boolean
        Public Property AutomaticDiscardingConflict As Boolean
            Get
                Return _AutomaticDiscardingConflict
            End Get
            Set(ByVal value As Boolean)
                _AutomaticDiscardingConflict = value
            End Set
        End Property
        Private _HasSubFiles As Boolean
        Public Property HasSubFiles As Boolean
            Get
                Return _HasSubFiles
            End Get
            Set(ByVal value As Boolean)
                _HasSubFiles = value
            End Set
        End Property
        Public Property Status As Integer
            Get
                Return _Status
            End Get
            Set(ByVal value As Integer)
                _Status = value
            End Set
        End Property

        Public Property StatusChanged As Date
            Get
                Return _StatusChanged
            End Get
            Set(ByVal value As Date)
                _StatusChanged = value
            End Set
        End Property
        Public Property StatusChanged_LocalTime As Date
            Get
                Return StatusChanged.ToLocalTime
            End Get
            Set(ByVal value As Date)
                StatusChanged = value.ToUniversalTime
            End Set
        End Property

        Public Property StatusChangedById As Integer
            Get
                Return _StatusChangedById
            End Get
            Set(ByVal value As Integer)
                _StatusChangedById = value
            End Set
        End Property

        Public Property StatusChangedBy_Name As String
            Get
                Return _StatusChangedBy_Name
            End Get
            Set(ByVal value As String)
                _StatusChangedBy_Name = value
            End Set
        End Property

        Public Property StatusChangedBy_DisplayName As String
            Get
                Return _StatusChangedBy_DisplayName
            End Get
            Set(ByVal value As String)
                _StatusChangedBy_DisplayName = value
            End Set
        End Property

        Public Property StatusChangedBy As Users.UserInformation
            Get
                Return _StatusChangedBy
            End Get
            Set(ByVal value As Users.UserInformation)
                _StatusChangedBy = value
            End Set
        End Property

        Public Property IsCreatingAsCopy As Boolean = False

        Public Property CopySourceFileId As Integer

        ''' <summary>
        ''' Возвращает/устанавливает значение, указывающее, была ли установлена в качестве фото по умолчанию фотография из исходного файла при создании дела как копии.
        ''' </summary>
        Public Property CopyPictureFromSourceFile As Boolean = False

        Private _FileStatus As FileStatus
        Public ReadOnly Property FileStatus As FileStatus

            Get
                ' Reloads when the cache is empty and Status is positive, or when the cached
                ' status id differs from Status, so the next read follows any change of Status.
                ' Example: with status 3 cached and Status set to 5, the read calls
                ' FileStatus.LoadById(Provider, 5). With Status 0 and nothing cached, the result
                ' stays Nothing.
                If (_FileStatus Is Nothing AndAlso Status > 0) OrElse
                       (_FileStatus IsNot Nothing AndAlso _FileStatus.FileStatusId <> Status) Then

                    _FileStatus = Model.FileStatus.LoadById(Provider, Status)
                End If
                Return _FileStatus
            End Get
        End Property

        ''' <summary>
        ''' Возвращает значение, указывающее, является ли Дело неЗаблокированным и неСтранапи
        ''' </summary>
        Public ReadOnly Property NotLockedAndNotPACFile As Boolean
            Get
                ' A file qualifies only when it is not Locked and PACReferenceId is 0, the value
                ' that means no reference.
                Return Not Locked AndAlso PACReferenceId = 0
            End Get
        End Property


        Public Property SynchronizeSource As Enums.SynchronizeSource
        Public Const SynchronizeIdentifierMaxLength As Integer = 255
        Public Property SynchronizeIdentifier As String
            Get
                Return _SynchronizeIdentifier
            End Get
            Set(value As String)
                _SynchronizeIdentifier = value
            End Set
        End Property

        Public ReadOnly Property IsSynchronized As Boolean
            Get
                ' A file counts as synchronized exactly when SynchronizeIdentifier is non-empty.
                ' SynchronizeSource plays no part in this test.
                Return (Not String.IsNullOrEmpty(_SynchronizeIdentifier))
            End Get
        End Property

        Public Property ApplicationName As String Implements Interfaces.IAddigionalLogArgumentsSupport.ApplicationName
            Get
                Return _ApplicationName
            End Get
            Set(value As String)
                _ApplicationName = value
            End Set
        End Property

        Public Property SourceId As Integer = 0 Implements Interfaces.IAddigionalLogArgumentsSupport.SourceId


        Public Property IsOffline As Boolean Implements Interfaces.IObjectWithOffline.IsOffline
        Public Property OfflineState As Enums.OfflineState = Enums.OfflineState.Unknown Implements Interfaces.IObjectWithOffline.OfflineState
        Public Const DescriptionMaxLength As Integer = 300
        Public Property Description As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property

        Public Property ColumnView As Integer
            Get
                Return _ColumnView
            End Get
            Set(ByVal value As Integer)
                _ColumnView = value
            End Set
        End Property
        Private _HasNotes As Boolean? = Nothing
        ''' <summary>
        ''' Nullable cache. The first read asks Model.Note.HasNotes for this Id and File_TableId.
        ''' Assigning a value fills the cache and avoids that query, which is what the XML readers
        ''' do when hasNotes is present.
        ''' </summary>
        Public Property HasNotes As Boolean
            Get
                If Not _HasNotes.HasValue Then
                    ' The query uses the current Id, so a read before the first save asks about id
                    ' 0. The answer is then cached for good, unless HasNotes is assigned again.
                    _HasNotes = Model.Note.HasNotes(Provider, Id, Enums.TableId.File_TableId)
                End If
                Return _HasNotes.Value
            End Get
            Set(ByVal value As Boolean)
                _HasNotes = value
            End Set
        End Property
        Public Property HasShortcut As Boolean = False
        Public Property HasTask As Boolean = False
        Public Property ArchivingAction As Integer
            Get
                Return _ArchivingAction
            End Get
            Set(ByVal value As Integer)
                _ArchivingAction = value
            End Set
        End Property


        Public Property AutomaticDiscardingCodeId As Integer
            Get
                Return _AutomaticDiscardingCodeId
            End Get
            Set(ByVal value As Integer)
                _AutomaticDiscardingCodeId = value
            End Set
        End Property
        Private _AutomaticDiscardingCodeId As Integer
        Private _AutomaticDiscardingCode As AutomaticDiscardingCode
        ''' <summary>
        ''' Follows AutomaticDiscardingCodeId. An id of 0 clears the cache and returns Nothing. Any
        ''' other id reloads the code when nothing is cached or the cached code has a different id.
        ''' Example: changing the id from 4 to 9 makes the next read call
        ''' AutomaticDiscardingCode.LoadById(Provider, 9).
        ''' </summary>
        Public ReadOnly Property AutomaticDiscardingCode As AutomaticDiscardingCode
            Get
                If AutomaticDiscardingCodeId = 0 Then
                    _AutomaticDiscardingCode = Nothing
                    Return _AutomaticDiscardingCode
                End If
                If _AutomaticDiscardingCode Is Nothing OrElse _AutomaticDiscardingCode.AutomaticDiscardingCodeId <> AutomaticDiscardingCodeId Then
                    _AutomaticDiscardingCode = Model.AutomaticDiscardingCode.LoadById(Provider, AutomaticDiscardingCodeId)
                End If
                Return _AutomaticDiscardingCode
            End Get
        End Property
        Public Property AutomaticDiscardingDate As Date
            Get
                Return _AutomaticDiscardingDate
            End Get
            Set(ByVal value As Date)
                _AutomaticDiscardingDate = value
            End Set
        End Property
        Public Property AutomaticDiscardingState As Enums.DiscardingState
            Get
                Return _AutomaticDiscardingState
            End Get
            Set(ByVal value As Enums.DiscardingState)
                _AutomaticDiscardingState = value
            End Set
        End Property
        Public Property AutomaticDiscardedDate As Date
            Get
                Return _AutomaticDiscardedDate
            End Get
            Set(ByVal value As Date)
                _AutomaticDiscardedDate = value
            End Set
        End Property
        Public Property HasWebPage As Boolean
            Get
                Return _HasWebPage
            End Get
            Set(ByVal value As Boolean)
                _HasWebPage = value
            End Set
        End Property


        ''' <summary>
        ''' Derived only from AutomaticDiscardingState. AutomaticDiscardedDate and the discarding
        ''' code are not consulted.
        ''' </summary>
        Public ReadOnly Property Discarded As Boolean
            Get
                Return AutomaticDiscardingState = Enums.DiscardingState.Discarded
            End Get
        End Property
        Public Property TreeNodeFontString As String
            Get
                Return _TreeNodeFontString
            End Get
            Set(ByVal value As String)
                _TreeNodeFontString = value
            End Set
        End Property
        ''' <summary>
        ''' The getter parses the XML string on every read, or returns a default TreeNodeFont when
        ''' the string is empty. Changes to the returned object are kept only if it is assigned
        ''' back. The setter stores value.ToXmlString, so Nothing cannot be assigned.
        ''' </summary>
        Public Property TreeNodeFont As TreeNodeFont
            Get
                If String.IsNullOrEmpty(_TreeNodeFontString) Then
                    Return New TreeNodeFont(Provider)
                Else
                    Return Model.TreeNodeFont.FromXmlString(Provider, _TreeNodeFontString)
                End If
            End Get
            Set(ByVal value As TreeNodeFont)
                _TreeNodeFontString = value.ToXmlString
            End Set
        End Property

        Public Property PermissionRootRecordId As Integer Implements Interfaces.IObjectWithPermissions.PermissionRootRecordId
        Public Property PermissionRootTableId As Enums.TableId Implements Interfaces.IObjectWithPermissions.PermissionRootTableId
        Public Property PermissionsDisconnected As Boolean Implements Interfaces.IObjectWithPermissions.PermissionsDisconnected
        ''' <summary>
        ''' Always False for a File.
        ''' </summary>
        Public ReadOnly Property IsGeneralArchive As Boolean
            Get
                Return False
            End Get
        End Property

        Public Property JournalDate As Date
            Get
                Return _JournalDate
            End Get
            Set(ByVal value As Date)
                _JournalDate = value
            End Set
        End Property
        Public Property JournalDate_LocalTime As Date
            Get
                Return JournalDate.ToLocalTime
            End Get
            Set(ByVal value As Date)
                JournalDate = value.ToUniversalTime
            End Set
        End Property

        Public Property FinishDate As Date
            Get
                Return _FinishDate
            End Get
            Set(ByVal value As Date)
                _FinishDate = value
            End Set
        End Property
        Public Property FinishDate_LocalTime As Date
            Get
                Return FinishDate.ToLocalTime
            End Get
            Set(ByVal value As Date)
                FinishDate = value.ToUniversalTime
            End Set
        End Property

        Public Property IdentityType As Integer
            Get
                Return _IdentityType
            End Get
            Set(ByVal value As Integer)
                _IdentityType = value
            End Set
        End Property
        Public Const IdentityValueMaxLength As Integer = 50
        Public Property IdentityValue As String
            Get
                Return _IdentityValue
            End Get
            Set(ByVal value As String)
                _IdentityValue = value
            End Set
        End Property
        Public Property IdentityContactId As Integer
            Get
                Return _IdentityContactId
            End Get
            Set(ByVal value As Integer)
                _IdentityContactId = value
            End Set
        End Property
        Public Property Subjects As GartaNiaObjectList(Of Subject)
            Get
                Return _Subjects
            End Get
            Set(ByVal value As GartaNiaObjectList(Of Subject))
                _Subjects = value
            End Set
        End Property


        Public Property Activities As GartaNiaObjectList(Of Activity)
            Get
                Return _Activities
            End Get
            Set(ByVal value As GartaNiaObjectList(Of Activity))
                _Activities = value
            End Set
        End Property


        Public Property Localization As String
            Get
                Return _Localization
            End Get
            Set(ByVal value As String)
                _Localization = value
            End Set
        End Property

        Public Property PublicAccess As GartaNia.Fundamentals.Enums.PublicAccess = Enums.PublicAccess.Accessible

        ''' <summary>
        ''' Integer view of PublicAccess, used where an enum cannot be passed. The setter casts
        ''' without any range check, so every integer is stored as an enum value, named or not.
        ''' </summary>
        Public Property PublicAccessInt As Integer
            Get
                Return CType(PublicAccess, Integer)
            End Get
            Set(value As Integer)
                PublicAccess = CType(value, Enums.PublicAccess)
            End Set
        End Property
        Public Property PACReferenceId As Integer
            Get
                Return _PACReferenceId
            End Get
            Set(ByVal value As Integer)
                _PACReferenceId = value
            End Set
        End Property
        Public Property HasAgendaFolder As Boolean
            Get
                Return _HasAgendaFolder
            End Get
            Set(ByVal value As Boolean)
                _HasAgendaFolder = value
            End Set
        End Property


        ' Валюта по умолчанию
        Public Property CurrencyId As Integer
            Get
                Return _CurrencyId
            End Get
            Set(value As Integer)
                ' проверка на ловких пальчиков
                If _CurrencyId = value Then Return
                ' сохраняем
                _CurrencyId = value
            End Set
        End Property

        ' WebService не может отдавать прямые значения, поэтому делаем строковую проекцию
        Public Property CurrencyIdString As String
            Get
                ' Ids that are not positive read back as "0". The setter stores the parsed number,
                ' or 0 when the text is empty or not an integer. Examples: "12" gives 12, "abc"
                ' gives 0, and "-5" stores -5 but reads back as "0".
                Dim currentCurrencyId = Me.CurrencyId
                If currentCurrencyId > 0 Then Return currentCurrencyId.ToString
                Return "0"
            End Get
            Set(value As String)
                Dim parsedCurrencyId = 0
                If Not String.IsNullOrEmpty(value) AndAlso Integer.TryParse(value, parsedCurrencyId) Then
                    Me.CurrencyId = parsedCurrencyId
                Else
                    Me.CurrencyId = 0
                End If
            End Set
        End Property

        ' Заблокирован ли объект
        Public Property Locked As Boolean

        Public Property PrimaryDepartment As Integer

        Private _PrimaryDepartmentGroup As Users.Group
        ''' <summary>
        ''' Returns a group assigned earlier, if any. Otherwise it loads one from Provider.Group by
        ''' PrimaryDepartment, but only when loadIfNotLoaded is True and the department id is
        ''' positive, and caches the result. The cache is not tied to PrimaryDepartment, so a group
        ''' cached earlier is still returned after the id changes.
        ''' </summary>
        Public Property PrimaryDepartmentGroup(Optional loadIfNotLoaded As Boolean = False) As Users.Group
            Get
                If _PrimaryDepartmentGroup Is Nothing Then
                    If loadIfNotLoaded AndAlso Me.PrimaryDepartment > 0 Then
                        Me._PrimaryDepartmentGroup = Me.Provider.Group.LoadById(Me._PrimaryDepartment)
                    End If
                End If
                Return _PrimaryDepartmentGroup
            End Get
            Set(ByVal value As Users.Group)
                Me._PrimaryDepartmentGroup = value
            End Set

        End Property
        Public Property IsTitleChangedByUser As Boolean = False

        Public Property IsInFavourities As Boolean

#Region "Private Members"
        Private _RefNodeId As Integer
        Private _Rank As Integer
        Private _Id As Integer
        Private _OUId As Integer
        Private _NodeType As GartaNia.Fundamentals.Enums.NodeType
        Private _FileId As Integer
        Private _Title As String
        Private _TypeId As Integer
        Private _Sort As Double
        Private _Guid As String
        Private _Created As Date
        Private _CreatedById As Integer
        Private _CreatedBy_Name As String
        Private _CreatedBy_DisplayName As String

        Private _LastEdited As Date
        Private _LastEditedById As Integer
        Private _LastEditedBy_Name As String
        Private _LastEditedBy_DisplayName As String

        Private _CustomData As String
        Private _NearestOUName As String = ""
        Private _Summary As String
        Private _JournalItems As GartaNiaObjectList(Of HierachyItems.Taxonomy.Item)
        Private _Parts As GartaNiaObjectList(Of Part.Part)
        Private _ConversationItems As GartaNiaObjectList(Of ConversationV2.Conversation)
        Private _CreatedBy As GartaNia.Fundamentals.Model.Users.UserInformation
        Private _LastEditBy As GartaNia.Fundamentals.Model.Users.UserInformation

        Private _Number As String
        Private _DocumentCount As Integer
        ''' <summary>
        ''' Field name that marks the responsible user's part. Responsible and IsResponsible compare
        ''' it case-sensitively with Part.FieldName.
        ''' </summary>
        Private Const RESPONSIBLE_FIELDNAME As String = "Responsible"
        Private _Status As Integer
        Private _StatusChanged As Date
        Private _StatusChangedById As Integer
        Private _StatusChangedBy_Name As String
        Private _StatusChangedBy_DisplayName As String
        Private _StatusChangedBy As GartaNia.Fundamentals.Model.Users.UserInformation

        Private _SynchronizeIdentifier As String
        Private _ApplicationName As String
        Private _Description As String
        Private _ColumnView As Integer
        Private _ArchivingAction As Integer

        Private _AutomaticDiscardingDate As Date
        Private _AutomaticDiscardingState As Enums.DiscardingState
        Private _AutomaticDiscardedDate As Date
        Private _HasWebPage As Boolean
        Private _TreeNodeFontString As String
        Private _JournalDate As Date
        Private _FinishDate As Date
        Private _IdentityType As Integer
        Private _IdentityValue As String
        Private _IdentityContactId As Integer
        Private _Subjects As GartaNiaObjectList(Of Subject)
        Private _Activities As GartaNiaObjectList(Of Activity)


        Private _Localization As String
        Private _PACReferenceId As Integer
        Private _HasAgendaFolder As Boolean
        Private _CurrencyId As Integer
#End Region
        ''' <summary>
        ''' Friend, so only this assembly constructs directly. The provider goes to GartaNiaObject,
        ''' whose Provider property every lazy getter and Save uses.
        ''' </summary>
        Friend Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
            MyBase.New(provider)
        End Sub
#Region "XML"
#Region "FromXML"
        ''' <summary>
        ''' Attribute name under which CustomData is serialized. UpdateCustomData replaces this
        ''' attribute on the file element, and IgnoreNodeNames forbids it in systemdata.
        ''' </summary>
        Private Const FILE_ATTRIBUTE_NAME As String = "customData"

        ''' <summary>
        ''' Builds a File from the first child element of parentElement whose name equals name, or
        ''' returns Nothing when there is none; later matches are ignored. Attributes read without a
        ''' presence check get whatever SerializableObject returns for a missing attribute, while
        ''' guarded ones keep the field defaults. This reader restores no parts, taxonomy or
        ''' conversations and does not read automaticDiscardingConflict or hasSubFiles; the
        ''' element-based FromXml does.
        ''' </summary>
        Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As XmlElement, ByVal name As String) As File
            If parentElement.HasChildNodes Then
                Dim childNode As XmlNode
                Dim childElement As XmlElement
                For Each childNode In parentElement.ChildNodes
                    If childNode.Name = name Then
                        ' TryCast skips a node with a matching name that is not an element, and
                        ' the loop then moves on to the next child.
                        childElement = TryCast(childNode, XmlElement)
                        If (childElement IsNot Nothing) Then
                            Dim newFileObject As New File(provider)
                            newFileObject.Id = SerializableObject.GetInteger(childElement, "id")
                            newFileObject.OUId = SerializableObject.GetInteger(childElement, "ouId")
                            newFileObject.ParentFileId = SerializableObject.GetInteger(childElement, "fileId")
                            newFileObject.Title = SerializableObject.GetString(childElement, "title")
                            newFileObject.TypeId = SerializableObject.GetInteger(childElement, "typeId")
                            newFileObject.Sort = SerializableObject.GetDouble(childElement, "sort")
                            newFileObject.Guid = SerializableObject.GetString(childElement, "guid")
                            newFileObject.NodeType = CType(SerializableObject.GetInteger(childElement, "NodeType"), Enums.NodeType)
                            newFileObject.Created = SerializableObject.GetDate(childElement, "created")
                            newFileObject.CreatedById = SerializableObject.GetInteger(childElement, "createdBy")
                            newFileObject.CreatedBy_Name = SerializableObject.GetString(childElement, "createdByName")
                            newFileObject.CreatedBy_DisplayName = SerializableObject.GetString(childElement, "createdByDisplayName")
                            newFileObject.DocumentCount = SerializableObject.GetInteger(childElement, "documentCount")
                            newFileObject.FirstLevelDocumentCount = SerializableObject.GetInteger(childElement, "firstLevelDocumentCount")
                            newFileObject.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.FromXml(provider, childElement, "createdBy")
                            newFileObject.RefNodeId = SerializableObject.GetInteger(childElement, "RefNodeId")
                            newFileObject.LastEdited = SerializableObject.GetDate(childElement, "lastEdited")
                            newFileObject.LastEditedById = SerializableObject.GetInteger(childElement, "lastEditedBy")
                            newFileObject.LastEditedBy_Name = SerializableObject.GetString(childElement, "lastEditedByName")
                            newFileObject.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.FromXml(provider, childElement, "lastEditedBy")
                            newFileObject.LastEditedBy_DisplayName = SerializableObject.GetString(childElement, "lastEditedByDisplayName")
                            newFileObject.CustomData = SerializableObject.GetString(childElement, FILE_ATTRIBUTE_NAME)
                            newFileObject.NearestOUName = Fundamentals.SerializableObject.GetString(childElement, "nearestOUName")
                            newFileObject.Rank = Fundamentals.SerializableObject.GetInteger(childElement, "rank")
                            newFileObject.Summary = Fundamentals.SerializableObject.GetString(childElement, "summary")


                            newFileObject.Number = Fundamentals.SerializableObject.GetString(childElement, "number")
                            newFileObject.IsOffline = SerializableObject.GetBoolean(childElement, "isOffline")
                            newFileObject.Status = SerializableObject.GetInteger(childElement, "status")
                            newFileObject.StatusChanged = SerializableObject.GetDate(childElement, "statusChanged")
                            newFileObject.StatusChangedById = SerializableObject.GetInteger(childElement, "statusChangedBy")
                            newFileObject.StatusChangedBy_Name = SerializableObject.GetString(childElement, "statusChangedByName")
                            newFileObject.StatusChangedBy_DisplayName = SerializableObject.GetString(childElement, "statusChangedByDisplayName")
                            newFileObject.StatusChangedBy = GartaNia.Fundamentals.Model.Users.UserInformation.FromXml(provider, childElement, "statusChangedBy")
                            newFileObject._SynchronizeSource = CType(SerializableObject.GetInteger(childElement, "synchronizeSource"), Enums.SynchronizeSource)
                            newFileObject._SynchronizeIdentifier = SerializableObject.GetString(childElement, "synchronizeIdentifier")


                            newFileObject.OfflineState = CType(SerializableObject.GetInteger(childElement, "offlineState"), Enums.OfflineState)

                            ' Any exception while reading description is swallowed. Description
                            ' then stays Nothing and the rest of the element is still read.
                            Try
                                newFileObject.Description = SerializableObject.GetString(childElement, "description")

                            Catch ex As Exception
                            End Try
                            ' Each guarded attribute keeps the default set at declaration when
                            ' absent: ColumnView 0, HasShortcut and HasTask False, PublicAccess
                            ' Accessible. The HasAttribute checks further down test the same thing
                            ' in another form.
                            If childElement.Attributes("columnView") IsNot Nothing Then
                                newFileObject.ColumnView = SerializableObject.GetInteger(childElement, "columnView")
                            End If
                            If childElement.Attributes("hasShortcut") IsNot Nothing Then
                                newFileObject.HasShortcut = SerializableObject.GetBoolean(childElement, "hasShortcut")
                            End If
                            If (childElement.Attributes("hasTask") IsNot Nothing) Then
                                newFileObject.HasTask = SerializableObject.GetBoolean(childElement, "hasTask")
                            End If
                            If (childElement.Attributes("hasNotes") IsNot Nothing) Then
                                ' Setting HasNotes here fills its cache, so a file read from XML
                                ' that carries hasNotes never queries notes later.
                                newFileObject.HasNotes = (SerializableObject.GetBoolean(childElement, "hasNotes"))
                            End If
                            If childElement.Attributes("enableArchiving") IsNot Nothing Then
                                newFileObject.ArchivingAction = SerializableObject.GetInteger(childElement, "enableArchiving")
                            End If
                            If (childElement.Attributes("hasWebPage") IsNot Nothing) Then
                                newFileObject.HasWebPage = (SerializableObject.GetBoolean(childElement, "hasWebPage"))
                            End If
                            If childElement.Attributes("automaticDiscardingCodeId") IsNot Nothing Then
                                newFileObject.AutomaticDiscardingCodeId = SerializableObject.GetInteger(childElement, "automaticDiscardingCodeId")
                            End If
                            If (childElement.Attributes("automaticDiscardingState") IsNot Nothing) Then
                                newFileObject.AutomaticDiscardingState = CType(SerializableObject.GetInteger(childElement, "automaticDiscardingState"), Enums.DiscardingState)
                            End If
                            If (childElement.Attributes("automaticDiscardedDate") IsNot Nothing) Then
                                newFileObject.AutomaticDiscardedDate = SerializableObject.GetDate(childElement, "automaticDiscardedDate")
                            End If

                            If (childElement.Attributes("treeNodeFontString") IsNot Nothing) Then
                                newFileObject.TreeNodeFontString = SerializableObject.GetString(childElement, "treeNodeFontString")
                            End If

                            If (childElement.Attributes("permissionRootRecordId") IsNot Nothing) Then
                                newFileObject.PermissionRootRecordId = SerializableObject.GetInteger(childElement, "permissionRootRecordId")
                            End If

                            If (childElement.Attributes("permissionRootTableId") IsNot Nothing) Then
                                newFileObject.PermissionRootTableId = CType(SerializableObject.GetInteger(childElement, "permissionRootTableId"), Enums.TableId)
                            End If

                            If (childElement.Attributes("permissionsDisconnected") IsNot Nothing) Then
                                newFileObject.PermissionsDisconnected = SerializableObject.GetBoolean(childElement, "permissionsDisconnected")
                            End If

                            If childElement.HasAttribute("journalDate") Then
                                newFileObject.JournalDate = SerializableObject.GetDate(childElement, "journalDate")
                            End If
                            If childElement.HasAttribute("finishDate") Then
                                newFileObject.FinishDate = SerializableObject.GetDate(childElement, "finishDate")
                            End If
                            If (childElement.Attributes("identityType") IsNot Nothing) Then
                                newFileObject.IdentityType = SerializableObject.GetInteger(childElement, "identityType")
                            End If
                            If (childElement.Attributes("identityValue") IsNot Nothing) Then
                                newFileObject.IdentityValue = SerializableObject.GetString(childElement, "identityValue")
                            End If
                            If (childElement.Attributes("identityContactId") IsNot Nothing) Then
                                newFileObject.IdentityContactId = SerializableObject.GetInteger(childElement, "identityContactId")
                            End If
                            ' Subjects are read only when the element has a subjects child and the
                            ' provider is not the Offline provider. In every other case Subjects
                            ' stays Nothing.
                            If (childElement("subjects") IsNot Nothing) AndAlso Not TypeOf provider Is GartaNia.Fundamentals.Model.Providers.Offline.Provider Then
                                newFileObject.Subjects = GartaNiaObjectList(Of Subject).FromXml(provider.Subject, childElement, "subjects")
                            End If

                            If (childElement.Attributes("localization") IsNot Nothing) Then
                                newFileObject.Localization = SerializableObject.GetString(childElement, "localization")
                            End If

                            If (childElement.Attributes("publicAccess") IsNot Nothing) Then
                                newFileObject.PublicAccess = CType(SerializableObject.GetInteger(childElement, "publicAccess"), Enums.PublicAccess)
                            End If

                            If (childElement.Attributes("pacReferenceId") IsNot Nothing) Then
                                newFileObject.PACReferenceId = SerializableObject.GetInteger(childElement, "pacReferenceId")
                            End If
                            If (childElement.Attributes("hasAgendaFolder") IsNot Nothing) Then
                                newFileObject.HasAgendaFolder = (SerializableObject.GetBoolean(childElement, "hasAgendaFolder"))
                            End If

                            ' далее новая валюты для расчётов по судебным делам
                            If (childElement.Attributes("currencyId") IsNot Nothing) Then
                                newFileObject.CurrencyId = SerializableObject.GetInteger(childElement, "currencyId")
                            End If

                            If (childElement.Attributes("locked") IsNot Nothing) Then
                                newFileObject.Locked = SerializableObject.GetBoolean(childElement, "locked")
                            End If

                            If childElement.HasAttribute("lockDate") Then
                                newFileObject.LockDate = SerializableObject.GetDate(childElement, "lockDate")
                            End If
                            If (childElement.Attributes("primaryDepartment") IsNot Nothing) Then
                                newFileObject.PrimaryDepartment = SerializableObject.GetInteger(childElement, "primaryDepartment")
                            End If
                            If (childElement.HasAttribute("IsInFavourities")) Then
                                newFileObject.IsInFavourities = SerializableObject.GetBoolean(childElement, "IsInFavourities")
                            End If

                            Return newFileObject
                        End If
                    End If
                Next childNode
            End If
            Return Nothing
        End Function
#End Region
#Region "ToXML"
        ''' <summary>
        ''' Writes the record as a new element named name and appends it to parentElement. The
        ''' element is created through OwnerDocument, so parentElement must belong to a document.
        ''' Parts, taxonomy items and conversations are not written.
        ''' </summary>
        Public Overloads Sub ToXml(ByVal parentElement As XmlElement, ByVal name As String)
            Dim newElement As XmlElement = parentElement.OwnerDocument.CreateElement(name)
            SetAttribute(newElement, "id", Id)
            SetAttribute(newElement, "ouId", OUId)
            SetAttribute(newElement, "fileId", ParentFileId)
            SetAttribute(newElement, "title", Title)
            SetAttribute(newElement, "typeId", TypeId)
            ' Sort is written with Double.ToString under the current culture, so the text depends
            ' on the culture's decimal separator.
            SetAttribute(newElement, "sort", Sort.ToString())
            SetAttribute(newElement, "guid", Guid)
            SetAttribute(newElement, "NodeType", CInt(NodeType))
            SetAttribute(newElement, "RefNodeId", RefNodeId)
            SetAttribute(newElement, "created", Created)
            SetAttribute(newElement, "createdBy", CreatedById)
            SetAttribute(newElement, "createdByName", CreatedBy_Name)
            SetAttribute(newElement, "createdByDisplayName", CreatedBy_DisplayName)
            SetAttribute(newElement, "documentCount", DocumentCount)
            SetAttribute(newElement, "firstLevelDocumentCount", FirstLevelDocumentCount)
            ' User information objects go in as child elements named like their id attributes, for
            ' example a createdBy child next to the createdBy attribute. The readers take the id
            ' from the attribute and the object from the child.
            If CreatedBy IsNot Nothing Then
                CreatedBy.ToXml(newElement, "createdBy")
            End If

            SetAttribute(newElement, "lastEdited", LastEdited)
            SetAttribute(newElement, "lastEditedBy", LastEditedById)
            SetAttribute(newElement, "lastEditedByName", LastEditedBy_Name)
            If LastEditedBy IsNot Nothing Then
                LastEditedBy.ToXml(newElement, "lastEditedBy")
            End If
            SetAttribute(newElement, "lastEditedByDisplayName", LastEditedBy_DisplayName)

            SetAttribute(newElement, FILE_ATTRIBUTE_NAME, CustomData)
            SetAttribute(newElement, "nearestOUName", NearestOUName)
            SetAttribute(newElement, "rank", Rank)
            SetAttribute(newElement, "summary", Summary)
            SetAttribute(newElement, "number", Number)

            SetAttribute(newElement, "isOffline", IsOffline)
            SetAttribute(newElement, "status", Status)
            SetAttribute(newElement, "statusChanged", StatusChanged)
            SetAttribute(newElement, "statusChangedBy", StatusChangedById)
            SetAttribute(newElement, "statusChangedByName", StatusChangedBy_Name)
            If StatusChangedBy IsNot Nothing Then
                StatusChangedBy.ToXml(newElement, "statusChangedBy")
            End If
            SetAttribute(newElement, "statusChangedByDisplayName", StatusChangedBy_DisplayName)
            SetAttribute(newElement, "synchronizeSource", CInt(_SynchronizeSource))
            SetAttribute(newElement, "synchronizeIdentifier", _SynchronizeIdentifier)
            SetAttribute(newElement, "offlineState", CInt(OfflineState))
            SetAttribute(newElement, "description", Description)
            SetAttribute(newElement, "columnView", _ColumnView)
            SetAttribute(newElement, "hasShortcut", HasShortcut)
            SetAttribute(newElement, "hasTask", HasTask)
            ' Only a cached HasNotes value is written. Reading the property here would query notes
            ' for a file whose notes were never checked.
            If (_HasNotes IsNot Nothing) Then
                SetAttribute(newElement, "hasNotes", _HasNotes.Value)
            End If
            SetAttribute(newElement, "enableArchiving", ArchivingAction)
            SetAttribute(newElement, "hasWebPage", HasWebPage)
            SetAttribute(newElement, "automaticDiscardingCodeId", AutomaticDiscardingCodeId)
            SetAttribute(newElement, "automaticDiscardingState", CInt(AutomaticDiscardingState))
            SetAttribute(newElement, "automaticDiscardedDate", AutomaticDiscardedDate)

            SetAttribute(newElement, "treeNodeFontString", TreeNodeFontString)

            SetAttribute(newElement, "permissionRootRecordId", PermissionRootRecordId)
            SetAttribute(newElement, "permissionRootTableId", CInt(PermissionRootTableId))
            SetAttribute(newElement, "permissionsDisconnected", PermissionsDisconnected)

            SetAttribute(newElement, "journalDate", JournalDate)
            SetAttribute(newElement, "finishDate", FinishDate)
            SetAttribute(newElement, "identityType", IdentityType)
            SetAttribute(newElement, "identityValue", IdentityValue)
            SetAttribute(newElement, "identityContactId", IdentityContactId)
            If Subjects IsNot Nothing Then
                Subjects.ToXml(newElement, "subjects")
            End If

            SetAttribute(newElement, "localization", Localization)
            SetAttribute(newElement, "publicAccess", CType(PublicAccess, Integer))
            SetAttribute(newElement, "pacReferenceId", PACReferenceId)
            SetAttribute(newElement, "hasAgendaFolder", HasAgendaFolder)
            SetAttribute(newElement, "currencyId", Me.CurrencyId)

            SetAttribute(newElement, "locked", Me.Locked)
            SetAttribute(newElement, "lockDate", Me.LockDate)


            SetAttribute(newElement, "automaticDiscardingConflict", AutomaticDiscardingConflict)
            SetAttribute(newElement, "hasSubFiles", HasSubFiles)

            ' primaryDepartment is left out when it is 0 or below. The readers accept this because
            ' they test for the attribute and otherwise keep 0.
            If PrimaryDepartment > 0 Then
                SetAttribute(newElement, "primaryDepartment", PrimaryDepartment)
            End If
            SetAttribute(newElement, "IsInFavourities", Me.IsInFavourities)


            parentElement.AppendChild(newElement)
        End Sub

        ''' <summary>
        ''' Writes the same attributes as the named overload, but on the element returned by
        ''' GartaNiaObject.ToXml. UpdateCustomData looks for that element at //object/File, and the
        ''' element-based FromXml requires its name to be File. This writer also adds the parts,
        ''' taxonomy and conversation lists.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement

            Dim newElement As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(newElement, "id", Id)
            SetAttribute(newElement, "ouId", OUId)
            SetAttribute(newElement, "fileId", ParentFileId)
            SetAttribute(newElement, "title", Title)
            SetAttribute(newElement, "typeId", TypeId)
            SetAttribute(newElement, "sort", Sort.ToString())
            SetAttribute(newElement, "guid", Guid)
            SetAttribute(newElement, "NodeType", CInt(NodeType))
            SetAttribute(newElement, "RefNodeId", RefNodeId)
            SetAttribute(newElement, "created", Created)
            SetAttribute(newElement, "createdBy", CreatedById)
            SetAttribute(newElement, "createdByName", CreatedBy_Name)
            SetAttribute(newElement, "createdByDisplayName", CreatedBy_DisplayName)
            SetAttribute(newElement, "documentCount", DocumentCount)
            SetAttribute(newElement, "firstLevelDocumentCount", FirstLevelDocumentCount)
            If (CreatedBy IsNot Nothing) Then
                CreatedBy.ToXml(newElement, "createdBy")
            End If

            SetAttribute(newElement, "lastEdited", LastEdited)
            SetAttribute(newElement, "lastEditedBy", LastEditedById)
            SetAttribute(newElement, "lastEditedByName", LastEditedBy_Name)
            If (LastEditedBy IsNot Nothing) Then
                LastEditedBy.ToXml(newElement, "lastEditedBy")
            End If

            SetAttribute(newElement, "lastEditedByDisplayName", LastEditedBy_DisplayName)


            SetAttribute(newElement, FILE_ATTRIBUTE_NAME, CustomData)
            SetAttribute(newElement, "nearestOUName", NearestOUName)
            SetAttribute(newElement, "rank", Rank)
            SetAttribute(newElement, "summary", Summary)
            SetAttribute(newElement, "number", Number)

            SetAttribute(newElement, "isOffline", IsOffline)
            SetAttribute(newElement, "status", Status)
            SetAttribute(newElement, "statusChanged", StatusChanged)
            SetAttribute(newElement, "statusChangedBy", StatusChangedById)
            SetAttribute(newElement, "statusChangedByName", StatusChangedBy_Name)
            If StatusChangedBy IsNot Nothing Then
                StatusChangedBy.ToXml(newElement, "statusChangedBy")
            End If
            SetAttribute(newElement, "statusChangedByDisplayName", StatusChangedBy_DisplayName)
            ' The lists are read from their fields, not through Parts or JournalItems, so
            ' serializing never loads lists from the provider. Only lists already in memory are
            ' written.
            If _Parts IsNot Nothing Then
                _Parts.ToXml(newElement, "parts")
            End If
            If _JournalItems IsNot Nothing Then
                _JournalItems.ToXml(newElement, "taxonomy")
            End If
            If _ConversationItems IsNot Nothing Then
                _ConversationItems.ToXml(newElement, "conversation")
            End If
            SetAttribute(newElement, "synchronizeSource", CInt(_SynchronizeSource))
            SetAttribute(newElement, "synchronizeIdentifier", _SynchronizeIdentifier)
            SetAttribute(newElement, "offlineState", CInt(OfflineState))
            SetAttribute(newElement, "description", Description)
            SetAttribute(newElement, "columnView", _ColumnView)
            SetAttribute(newElement, "hasShortcut", HasShortcut)
            SetAttribute(newElement, "hasTask", HasTask)
            If (_HasNotes IsNot Nothing) Then
                SetAttribute(newElement, "hasNotes", _HasNotes.Value)
            End If
            SetAttribute(newElement, "enableArchiving", ArchivingAction)
            SetAttribute(newElement, "hasWebPage", HasWebPage)
            SetAttribute(newElement, "automaticDiscardingCodeId", AutomaticDiscardingCodeId)
            SetAttribute(newElement, "automaticDiscardingState", CInt(AutomaticDiscardingState))
            SetAttribute(newElement, "automaticDiscardedDate", AutomaticDiscardedDate)

            SetAttribute(newElement, "treeNodeFontString", TreeNodeFontString)

            SetAttribute(newElement, "permissionRootRecordId", PermissionRootRecordId)
            SetAttribute(newElement, "permissionRootTableId", CInt(PermissionRootTableId))
            SetAttribute(newElement, "permissionsDisconnected", PermissionsDisconnected)

            SetAttribute(newElement, "journalDate", JournalDate)
            SetAttribute(newElement, "finishDate", FinishDate)

            SetAttribute(newElement, "identityType", IdentityType)
            SetAttribute(newElement, "identityValue", IdentityValue)
            SetAttribute(newElement, "identityContactId", IdentityContactId)

            If (Subjects IsNot Nothing) Then
                Subjects.ToXml(newElement, "subjects")
            End If
            SetAttribute(newElement, "localization", Localization)

            SetAttribute(newElement, "publicAccess", CInt(PublicAccess))
            SetAttribute(newElement, "pacReferenceId", PACReferenceId)
            SetAttribute(newElement, "hasAgendaFolder", HasAgendaFolder)
            SetAttribute(newElement, "currencyId", Me.CurrencyId)

            SetAttribute(newElement, "locked", Me.Locked)
            SetAttribute(newElement, "lockDate", Me.LockDate)


            SetAttribute(newElement, "automaticDiscardingConflict", AutomaticDiscardingConflict)
            SetAttribute(newElement, "hasSubFiles", HasSubFiles)

            If PrimaryDepartment > 0 Then
                SetAttribute(newElement, "primaryDepartment", PrimaryDepartment)
            End If
            SetAttribute(newElement, "IsInFavourities", Me.IsInFavourities)


            Return newElement
        End Function
        ''' <summary>
        ''' ToXml first writes lists already in memory, and this method then adds the ones that were
        ''' not. For parts, the condition tests _Parts first and then reads PartList, whose getter
        ''' loads and caches the list, so _Parts is filled by the time it is serialized. Taxonomy
        ''' works the same way through JournalItems. Lists that were already loaded are skipped here
        ''' because ToXml wrote them.
        ''' </summary>
        Protected Overrides Function ToUserFriendlyXmlVersion1_0(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As XmlElement = ToXml(parentElement)

            If _Parts Is Nothing AndAlso PartList IsNot Nothing Then
                _Parts.ToXml(element, "parts")
            End If
            If _JournalItems Is Nothing AndAlso JournalItems IsNot Nothing Then
                _JournalItems.ToXml(element, "taxonomy")
            End If

            Return element
        End Function
#End Region
        ''' <summary>
        ''' Builds a File from an element that must be named after the type, File, and throws
        ''' ArgumentException for any other tag. It reads the same attributes as the named reader.
        ''' It also restores the parts, taxonomy and conversation lists straight into their fields,
        ''' plus automaticDiscardingConflict and hasSubFiles. UpdateCustomData uses this method to
        ''' rebuild a file from its merged XML.
        ''' </summary>
        Public Overloads Shared Function FromXml(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.File
            If currentElement.Name <> GetType(GartaNia.Fundamentals.Model.File).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(GartaNia.Fundamentals.Model.File).Name, currentElement.Name))
            Else
                Dim newFileObject As File = New File(provider)
                newFileObject.Id = SerializableObject.GetInteger(currentElement, "id")
                newFileObject.OUId = SerializableObject.GetInteger(currentElement, "ouId")
                newFileObject.ParentFileId = SerializableObject.GetInteger(currentElement, "fileId")
                newFileObject.Title = SerializableObject.GetString(currentElement, "title")
                newFileObject.TypeId = SerializableObject.GetInteger(currentElement, "typeId")
                newFileObject.Sort = SerializableObject.GetDouble(currentElement, "sort")
                newFileObject.Guid = SerializableObject.GetString(currentElement, "guid")
                newFileObject.NodeType = CType(SerializableObject.GetInteger(currentElement, "NodeType"), Enums.NodeType)
                newFileObject.Created = SerializableObject.GetDate(currentElement, "created")
                newFileObject.CreatedById = SerializableObject.GetInteger(currentElement, "createdBy")
                newFileObject.CreatedBy_Name = SerializableObject.GetString(currentElement, "createdByName")
                newFileObject.CreatedBy_DisplayName = SerializableObject.GetString(currentElement, "createdByDisplayName")
                newFileObject.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.FromXml(provider, currentElement, "createdBy")

                ' A failure while reading documentCount is swallowed, leaving the count at 0.
                Try
                    newFileObject.DocumentCount = SerializableObject.GetInteger(currentElement, "documentCount")
                Catch ex As Exception

                End Try

                newFileObject.FirstLevelDocumentCount = SerializableObject.GetInteger(currentElement, "firstLevelDocumentCount")
                newFileObject.RefNodeId = SerializableObject.GetInteger(currentElement, "RefNodeId")
                newFileObject.LastEdited = SerializableObject.GetDate(currentElement, "lastEdited")
                newFileObject.LastEditedById = SerializableObject.GetInteger(currentElement, "lastEditedBy")
                newFileObject.LastEditedBy_Name = SerializableObject.GetString(currentElement, "lastEditedByName")
                newFileObject.LastEditedBy_DisplayName = SerializableObject.GetString(currentElement, "lastEditedByDisplayName")
                newFileObject.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.FromXml(provider, currentElement, "lastEditedBy")
                newFileObject.CustomData = SerializableObject.GetString(currentElement, FILE_ATTRIBUTE_NAME)
                newFileObject.NearestOUName = Fundamentals.SerializableObject.GetString(currentElement, "nearestOUName")
                newFileObject.Rank = Fundamentals.SerializableObject.GetInteger(currentElement, "rank")
                newFileObject.Summary = Fundamentals.SerializableObject.GetString(currentElement, "summary")


                newFileObject.Number = Fundamentals.SerializableObject.GetString(currentElement, "number")

                ' The lists go into the fields and bypass the setters. A non-null result counts as
                ' already loaded for the lazy Parts and JournalItems getters, which will then not
                ' query the provider.
                newFileObject._Parts = GartaNiaObjectList(Of Part.Part).FromXml(provider.Part, currentElement, "parts")

                newFileObject._JournalItems = GartaNiaObjectList(Of HierachyItems.Taxonomy.Item).FromXml(provider.Item, currentElement, "taxonomy")

                newFileObject._ConversationItems = GartaNiaObjectList(Of ConversationV2.Conversation).FromXml(provider.ConversationV2, currentElement, "conversation")

                newFileObject.IsOffline = SerializableObject.GetBoolean(currentElement, "isOffline")
                newFileObject.Status = SerializableObject.GetInteger(currentElement, "status")
                newFileObject.StatusChanged = SerializableObject.GetDate(currentElement, "statusChanged")
                newFileObject.StatusChangedById = SerializableObject.GetInteger(currentElement, "statusChangedBy")
                newFileObject.StatusChangedBy_Name = SerializableObject.GetString(currentElement, "statusChangedByName")
                newFileObject.StatusChangedBy_DisplayName = SerializableObject.GetString(currentElement, "statusChangedByDisplayName")
                newFileObject.StatusChangedBy = GartaNia.Fundamentals.Model.Users.UserInformation.FromXml(provider, currentElement, "statusChangedBy")

                newFileObject._SynchronizeSource = CType(SerializableObject.GetInteger(currentElement, "synchronizeSource"), Enums.SynchronizeSource)
                newFileObject._SynchronizeIdentifier = SerializableObject.GetString(currentElement, "synchronizeIdentifier")


                newFileObject.OfflineState = CType(SerializableObject.GetInteger(currentElement, "offlineState"), Enums.OfflineState)

                Try
                    newFileObject.Description = SerializableObject.GetString(currentElement, "description")
                Catch ex As Exception
                End Try

                If (currentElement.Attributes("columnView") IsNot Nothing) Then
                    newFileObject.ColumnView = SerializableObject.GetInteger(currentElement, "columnView")
                End If

                If (currentElement.Attributes("hasShortcut") IsNot Nothing) Then
                    newFileObject.HasShortcut = SerializableObject.GetBoolean(currentElement, "hasShortcut")
                End If
                If (currentElement.Attributes("hasTask") IsNot Nothing) Then
                    newFileObject.HasTask = SerializableObject.GetBoolean(currentElement, "hasTask")
                End If
                If (currentElement.Attributes("hasNotes") IsNot Nothing) Then
                    newFileObject.HasNotes = (SerializableObject.GetBoolean(currentElement, "hasNotes"))
                End If
                If (currentElement.Attributes("enableArchiving") IsNot Nothing) Then
                    newFileObject.ArchivingAction = SerializableObject.GetInteger(currentElement, "enableArchiving")
                End If
                If (currentElement.Attributes("hasWebPage") IsNot Nothing) Then
                    newFileObject.HasWebPage = (SerializableObject.GetBoolean(currentElement, "hasWebPage"))
                End If
                If (currentElement.Attributes("automaticDiscardingCodeId") IsNot Nothing) Then
                    newFileObject.AutomaticDiscardingCodeId = SerializableObject.GetInteger(currentElement, "automaticDiscardingCodeId")
                End If
                If (currentElement.Attributes("automaticDiscardingState") IsNot Nothing) Then
                    newFileObject.AutomaticDiscardingState = CType(SerializableObject.GetInteger(currentElement, "automaticDiscardingState"), Enums.DiscardingState)
                End If
                If (currentElement.Attributes("automaticDiscardedDate") IsNot Nothing) Then
                    newFileObject.AutomaticDiscardedDate = SerializableObject.GetDate(currentElement, "automaticDiscardedDate")
                End If

                If (currentElement.Attributes("treeNodeFontString") IsNot Nothing) Then
                    newFileObject.TreeNodeFontString = SerializableObject.GetString(currentElement, "treeNodeFontString")
                End If

                If (currentElement.Attributes("permissionRootRecordId") IsNot Nothing) Then
                    newFileObject.PermissionRootRecordId = SerializableObject.GetInteger(currentElement, "permissionRootRecordId")
                End If

                If (currentElement.Attributes("permissionRootTableId") IsNot Nothing) Then
                    newFileObject.PermissionRootTableId = CType(SerializableObject.GetInteger(currentElement, "permissionRootTableId"), Enums.TableId)
                End If

                If (currentElement.Attributes("permissionsDisconnected") IsNot Nothing) Then
                    newFileObject.PermissionsDisconnected = SerializableObject.GetBoolean(currentElement, "permissionsDisconnected")
                End If

                If currentElement.HasAttribute("journalDate") Then
                    newFileObject.JournalDate = SerializableObject.GetDate(currentElement, "journalDate")
                End If
                If currentElement.HasAttribute("finishDate") Then
                    newFileObject.FinishDate = SerializableObject.GetDate(currentElement, "finishDate")
                End If

                If (currentElement.Attributes("identityType") IsNot Nothing) Then
                    newFileObject.IdentityType = SerializableObject.GetInteger(currentElement, "identityType")
                End If
                If (currentElement.Attributes("identityValue") IsNot Nothing) Then
                    newFileObject.IdentityValue = SerializableObject.GetString(currentElement, "identityValue")
                End If
                If (currentElement.Attributes("identityContactId") IsNot Nothing) Then
                    newFileObject.IdentityContactId = SerializableObject.GetInteger(currentElement, "identityContactId")
                End If
                ' As in the named reader, subjects are skipped entirely for the Offline provider.
                If (currentElement("subjects") IsNot Nothing) AndAlso Not TypeOf provider Is GartaNia.Fundamentals.Model.Providers.Offline.Provider Then
                    newFileObject.Subjects = GartaNiaObjectList(Of Subject).FromXml(provider.Subject, currentElement, "subjects")
                End If
                If (currentElement.Attributes("localization") IsNot Nothing) Then
                    newFileObject.Localization = SerializableObject.GetString(currentElement, "localization")
                End If
                If (currentElement.Attributes("publicAccess") IsNot Nothing) Then
                    newFileObject.PublicAccess = CType(SerializableObject.GetInteger(currentElement, "publicAccess"), Enums.PublicAccess)
                End If

                If (currentElement.Attributes("pacReferenceId") IsNot Nothing) Then
                    newFileObject.PACReferenceId = SerializableObject.GetInteger(currentElement, "pacReferenceId")
                End If
                If (currentElement.Attributes("hasAgendaFolder") IsNot Nothing) Then
                    newFileObject.HasAgendaFolder = (SerializableObject.GetBoolean(currentElement, "hasAgendaFolder"))
                End If

                ' далее новая валюты для расчётов по судебным делам
                If (currentElement.Attributes("currencyId") IsNot Nothing) Then
                    newFileObject.CurrencyId = SerializableObject.GetInteger(currentElement, "currencyId")
                End If

                If (currentElement.Attributes("locked") IsNot Nothing) Then
                    newFileObject.Locked = SerializableObject.GetBoolean(currentElement, "locked")
                End If

                If currentElement.HasAttribute("lockDate") Then
                    newFileObject.LockDate = SerializableObject.GetDate(currentElement, "lockDate")
                End If

                If (currentElement.Attributes("primaryDepartment") IsNot Nothing) Then
                    newFileObject.PrimaryDepartment = SerializableObject.GetInteger(currentElement, "primaryDepartment")
                End If
                ' These two flags are read only by this reader. The named reader ignores them even
                ' though both writers emit them.
                If currentElement.HasAttribute("automaticDiscardingConflict") Then
                    newFileObject.AutomaticDiscardingConflict = SerializableObject.GetBoolean(currentElement, "automaticDiscardingConflict")
                End If
                If currentElement.HasAttribute("hasSubFiles") Then
                    newFileObject.HasSubFiles = SerializableObject.GetBoolean(currentElement, "hasSubFiles")
                End If
                If currentElement.HasAttribute("IsInFavourities") Then
                    newFileObject.IsInFavourities = SerializableObject.GetBoolean(currentElement, "IsInFavourities")
                End If

                Return newFileObject
            End If

        End Function
        ''' <summary>
        ''' Only version "1.0" is understood; any other version string throws
        ''' NotImplementedException. Version 1.0 is parsed by the element-based FromXml, so
        ''' user-friendly XML must use the same tag and attribute names.
        ''' </summary>
        Public Overloads Shared Function FromUserFriendlyXml(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal currentElement As XmlElement, ByVal version As String) As GartaNia.Fundamentals.Model.File
            Select Case version
                Case "1.0"
                    Return FromUserFriendlyXmlVersion1_0(provider, currentElement)
                Case Else
                    Throw New NotImplementedException("Parsing is not implemented for type """ & GetType(GartaNia.Fundamentals.Model.File).Name & """ in " & " version " & version)
            End Select
        End Function
        Protected Overloads Shared Function FromUserFriendlyXmlVersion1_0(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.File
            Return FromXml(provider, currentElement)
        End Function
#End Region

#Region "Public Shared Properties"
        ''' <summary>
        ''' Porting from 1.0
        ''' </summary>
        Public Overloads Shared Function LoadById(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal id As Integer, Optional ByVal isLoadParts As Boolean = False, Optional ByVal logAction As Boolean = False, Optional ByVal loadSubjects As Boolean = True, Optional ByVal loadAccounts As Boolean = True, Optional ByVal loadPartsContactData As Boolean = False, Optional loadConversations As Boolean = False) As GartaNia.Fundamentals.Model.File
            ' Id 0 returns Nothing before the provider is even checked. A negative id throws
            ' ArgumentOutOfRangeException after the provider check.
            If id = 0 Then
                Return Nothing
            End If

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If id <= 0 Then
                Throw New ArgumentOutOfRangeException("FileId", id, "The parameter has the value of 0 or below")

            End If
            ' All flags go unchanged to the provider, which decides what is loaded along with the
            ' file. Nothing returned from it is passed on as Nothing.
            Dim file = provider.File.LoadById(id, isLoadParts, logAction, loadSubjects, loadAccounts, loadPartsContactData, loadConversations)
            If file Is Nothing Then
                Return Nothing
            End If
            ' When parts were requested, missing part and taxonomy lists become empty lists. Later
            ' reads of Parts or JournalItems then use them and do not query the provider again.
            If isLoadParts Then

                If file._Parts Is Nothing Then
                    file._Parts = New GartaNiaObjectList(Of Part.Part)
                End If
            End If

            If (isLoadParts) Then

                If (file._JournalItems Is Nothing) Then
                    file._JournalItems = New GartaNiaObjectList(Of HierachyItems.Taxonomy.Item)
                End If
            End If


            ' The conversation list is made non-null in every case, whatever loadConversations
            ' was.
            If (file._ConversationItems Is Nothing) Then
                file._ConversationItems = New GartaNiaObjectList(Of ConversationV2.Conversation)
            End If

            Return file
        End Function
        ''' <summary>
        ''' Porting from 1.0
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="query"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function LoadByPartOfNumber(ByVal provider As GartaNia.Fundamentals.Model.Provider, query As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.File)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            ' An empty list replaces a Nothing result, so callers can iterate without a null
            ' check.
            Dim files As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.File) = provider.File.LoadByPartOfNumber(query)
            If files Is Nothing Then
                files = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.File)
            End If
            Return files
        End Function

        ''' <param name="provider"></param>
        ''' <param name="number"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function LoadFilesByNumber(ByVal provider As GartaNia.Fundamentals.Model.Provider, number As String, ByRef isExists As Boolean) As File
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                ' isExists is passed ByRef for the provider to fill in; the file, or Nothing,
                ' comes back as the result.
                Return provider.File.LoadFilesByNumber(number, isExists)
            End If
        End Function


        ''' <summary>
        ''' Load file by number. Permission don't check
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="number"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function LoadFileByNumberNoPermission(ByVal provider As GartaNia.Fundamentals.Model.Provider, number As String) As File
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.File.LoadFileByNumberNoPermission(number)
            End If
        End Function

        ''' <param name="provider"></param>
        ''' <param name="fieldName"></param>
        ''' <param name="fieldValue"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function LoadByMetaformField(ByVal provider As GartaNia.Fundamentals.Model.Provider, fieldName As String, fieldValue As String) As File
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.File.LoadByMetaformField(fieldName, fieldValue)
            End If
        End Function

        ''' <param name="provider"></param>
        ''' <param name="id"></param>
        ''' <returns></returns>
        Public Shared Function LoadNodeById(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal id As Integer) As Nodes.File
            ' Any id of 0 or below returns Nothing before the provider is checked. LoadById, by
            ' contrast, throws for negative ids.
            If id <= 0 Then
                Return Nothing
            End If

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If id <= 0 Then
                Throw New ArgumentOutOfRangeException("FileId", id, "The parameter has the value of 0 or below")

            End If

            Return provider.File.LoadNodeById(id)
        End Function


        ''' <param name="provider"></param>
        ''' <param name="numberOfFiles"></param>
        Public Shared Function LoadMyOpenFiles(ByVal provider As GartaNia.Fundamentals.Model.Provider, Optional ByVal numberOfFiles As Integer = -1) As GartaNiaObjectList(Of Nodes.NodeBase)
            ' Like most shared loaders here, this only checks the provider and forwards.
            ' numberOfFiles defaults to -1 and is passed on unchanged for the provider to
            ' interpret.
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.File.LoadMyOpenFiles(numberOfFiles)
            End If
        End Function

        ''' <param name="provider"></param>
        ''' <param name="numberOfFiles"></param>
        Public Overloads Shared Function LoadDepartmentFiles(ByVal provider As GartaNia.Fundamentals.Model.Provider, Optional ByVal numberOfFiles As Integer = -1) As GartaNiaObjectList(Of Nodes.NodeBase)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.File.LoadDepartmentFiles(numberOfFiles)
            End If
        End Function
        Public Overloads Shared Function LoadOthersOpenFiles(ByVal provider As GartaNia.Fundamentals.Model.Provider) As GartaNiaObjectList(Of Nodes.NodeBase)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.File.LoadOthersOpenFiles()
            End If
        End Function
        ''' <param name="provider"></param>
        ''' <param name="groupId"></param>
        Public Overloads Shared Function LoadFilesByOrganizationalUnit(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal groupId As Integer) As GartaNiaObjectList(Of Nodes.NodeBase)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.File.LoadFilesByOrganizationalUnit(groupId)
            End If
        End Function

        ''' <param name="provider"></param>
        ''' <param name="fileId"></param>
        Public Overloads Shared Function GetSortingOrder(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal fileId As Integer) As System.ComponentModel.ListSortDirection
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.File.GetFileSortingOrder(fileId)
            End If
        End Function
        ''' <param name="provider"></param>
        ''' <param name="parentId"></param>
        ''' <param name="parentType"></param>
        Public Overloads Shared Function GetFileCountByParent(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As Integer
            If provider Is Nothing Then
                Throw New ArgumentException("provider")
            Else
                Return provider.File.GetFileCountByParent(parentId, parentType)
            End If
        End Function

        ''' <summary>
        ''' Removed from Model.Providers.WebService.Provider.File
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="partId"></param>
        ''' <param name="partTableId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function LoadByPartId(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal partId As Integer, ByVal partTableId As Enums.TableId, fieldId As Integer) As GartaNiaObjectList(Of File)
            If provider Is Nothing Then
                Throw New ArgumentException("provider")
            Else
                Return provider.File.LoadByPartId(partId, partTableId, fieldId)
            End If
        End Function

        ''' <summary>
        ''' Wraps this file in a tree node through Nodes.File.Create.
        ''' </summary>
        Public Overrides Function ToNodeBase() As Nodes.NodeBase
            Return Nodes.File.Create(Me)
        End Function

#End Region

#Region "Public Shared Methods"
        ''' <param name="provider"></param>
        ''' <param name="fileId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function CreateLinkToDNO(ByVal provider As GartaNia.Fundamentals.Model.Provider, fileId As Integer, action As Enums.TypeDNOShortcutAction, Optional ByVal shortcutId As Integer = 0) As String
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.File.CreateLinkToDNO(fileId, action, shortcutId)
            End If
        End Function

        ''' <summary>
        ''' Возвращает ссылку на файл
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="file">Файл, для которого необходимо сформировать ссылку</param>
        ''' <param name="action"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function CreateLinkToDNO(ByVal provider As GartaNia.Fundamentals.Model.Provider, file As File, action As Enums.TypeDNOShortcutAction) As String

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' This overload takes the whole File instead of an id and always passes shortcut id 0.
            Return provider.File.CreateLinkToDNO(file, action, 0)

        End Function

#End Region

#Region "Public Methods"
        Public Overrides Sub Reload()

        End Sub
        ''' <summary>
        ''' The primary key is the file id, which stays 0 until the first successful save.
        ''' </summary>
        Public Function GetPrimaryKey() As Integer Implements Interfaces.Designer.IEditableObject.GetPrimaryKey
            Return _Id
        End Function
        Public Function ObjectIsCreated() As Boolean Implements Interfaces.Designer.IEditableObject.ObjectIsCreated
            Return _Id <> 0
        End Function
        ''' <summary>
        ''' Matches FieldName without regard to case by lowering both sides, so "responsible"
        ''' matches "Responsible". It reads _Parts directly and never loads. It returns Nothing when
        ''' parts were never loaded, and an empty list when they were loaded but none match.
        ''' fieldName must not be Nothing.
        ''' </summary>
        Public Function GetParts(ByVal fieldName As String) As GartaNiaObjectList(Of Part.Part)
            Dim resultParts As GartaNiaObjectList(Of Part.Part) = New GartaNiaObjectList(Of Part.Part)
            If _Parts IsNot Nothing Then
                For Each _Part As Part.Part In _Parts
                    If _Part.FieldName.ToLower() = fieldName.ToLower() Then
                        resultParts.Add(_Part)
                    End If
                Next
                Return resultParts
            Else
                Return Nothing

            End If
        End Function


        ''' <summary>
        ''' 1. Пользователь нажимает сохранить, причем это первая закладка или это закладка исполнители
        ''' 2. Система сохраняет события
        ''' </summary>
        ''' <param name="parts"></param>
        ''' <remarks></remarks>
        Public Sub SaveParts(parts As GartaNiaObjectList(Of Part.Part)) Implements Interfaces.IObjectWithParts.SaveParts
            ' Clearing PartList may first load the stored parts, which are then dropped, so the
            ' saved parts are exactly those in the argument. The argument must therefore be a
            ' different list instance from PartList.
            PartList.Clear()
            PartList.AddRange(parts)
            ' Saves with isPartSave True only, and passes True for discardAnotherUserChanges.
            Save(True, False, False, True)
        End Sub

        ''' <param name="provider"></param>
        ''' <param name="userId"></param>
        ''' <param name="recordId"></param>
        Public Overloads Shared Sub UpdateMRU(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal userId As Integer, ByVal recordId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                provider.File.UpdateMRU(userId, recordId)
            End If
        End Sub

        ''' <param name="provider"></param>
        ''' <param name="currentTypeId"></param>
        ''' <param name="newTypeId"></param>
        ''' <param name="fileId"></param>
        ''' <remarks></remarks>
        Public Shared Sub ChangeFileType(provider As Provider, currentTypeId As Integer, newTypeId As Integer, fileId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                provider.File.ChangeFileType(currentTypeId, newTypeId, fileId)
            End If
        End Sub

        ''' <summary>
        ''' Content of the event is updated from the form. After lost the member _EventsContent
        ''' </summary>
        ''' <param name="discardAnotherUserChanges"></param>
        ''' <param name="overrideCreated">If true then Created is overrided. Default value is false.</param>
        ''' <param name="overrideLastEdited">If true then LastEdited is overrided. Default value is false.</param>
        ''' <remarks></remarks>

        Public Overloads Function Save(ByVal isPartSave As Boolean, ByVal isTaxonomySave As Boolean, ByVal isKeywordSave As Boolean, Optional ByVal discardAnotherUserChanges As Boolean = False, Optional ByVal overrideCreated As Boolean = False, Optional ByVal overrideLastEdited As Boolean = False, Optional cultureName As String = "", Optional ByVal callerSource As Enums.CallerSource = Enums.CallerSource.General) As Integer

            ' Delegates to Provider.File.Save with this object and the flags. One optional
            ' argument is left empty so that it takes its default.
            Dim result As Integer = Provider.File.Save(Me, isPartSave, isTaxonomySave, isKeywordSave, discardAnotherUserChanges, overrideCreated, overrideLastEdited, cultureName,, callerSource)

            ' Any result except the failure sentinel -1 becomes Id, which is how a new file learns
            ' its id. UpdateCustomData treats results of 0 or below as a failed save.
            If result <> COUNT_UNSUCCESS_EXECUTED_OBJECTS Then
                Id = result
            End If

            Return result

        End Function

        ''' <param name="provider"></param>
        ''' <param name="fileId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function Delete(provider As GartaNia.Fundamentals.Model.Provider, ByVal fileId As Integer, Optional logActionType As GartaNia.Fundamentals.Model.Log.LogEntry.ActionType = GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.Delete) As Boolean

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.File.Delete(fileId, logActionType)
            End If
        End Function

        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Function Delete() As Boolean
            ' Logs the plain Delete action, the shared Delete's default.
            Return Provider.File.Delete(Id, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.Delete)
        End Function

        ''' <summary>
        ''' Только из помойки АД
        ''' </summary>
        ''' <param name="fileIds">List of id of record. Format is "id1;id2;"</param>
        ''' <returns></returns>
        Public Shared Function DeleteMultiple(provider As Provider, fileIds As String) As String
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                ' fileIds uses the "id1;id2;" format described above. The returned string comes
                ' from the provider unchanged.
                Return provider.File.DeleteMultiple(fileIds)
            End If
        End Function

        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function GetPathToZIP(provider As Provider, nodeId As Integer, nodeType As Enums.NodeType, Optional ByVal includeEmptyFolders As Boolean = False) As GartaNia.Fundamentals.Model.GeneralZIP.ZipNode
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.File.GetPathToZIP(nodeId, nodeType, includeEmptyFolders)
            End If
        End Function


        ''' <summary>
        ''' Возвращает массив номеров, подходящих Делу. Делаем в Model для Оффлайн.
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="fileId"></param>
        ''' <param name="number"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function ValidateNumber(provider As Provider, ByVal fileId As Integer, ByVal number As String) As String()
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.File.ValidateNumber(fileId, number)
            End If
        End Function


        ''' <param name="provider"></param>
        ''' <param name="fileId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function InUse(ByVal provider As GartaNia.Fundamentals.Model.Provider, fileId As Integer) As Boolean
            ' Id 0 returns False without touching the provider, and negative ids throw.
            If (fileId = 0) Then
                Return False
            End If

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If fileId <= 0 Then
                Throw New ArgumentOutOfRangeException("fileId", fileId, "The parameter has the value of 0 or below")

            End If
            ' For the WebService provider the check runs on a clone, so the caller's provider
            ' instance is not used for this call. Other providers are called directly.
            Dim sideProvider As GartaNia.Fundamentals.Model.Provider = Nothing
            If TypeOf provider Is GartaNia.Fundamentals.Model.Providers.WebService.Provider Then
                sideProvider = DirectCast(provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider).Clone()
            End If

            Dim isInUse As Boolean = False
            Try
                If Not sideProvider Is Nothing Then
                    isInUse = sideProvider.File.InUse(fileId)
                Else
                    isInUse = provider.File.InUse(fileId)
                End If
            Finally
                ' The Finally block disposes the clone whether or not InUse throws.
                If Not sideProvider Is Nothing Then
                    sideProvider.Dispose()
                End If
                sideProvider = Nothing
            End Try
            Return isInUse
        End Function

        Public Overloads Shared Function IsChild(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal parentId As Integer, ByVal childId As Integer) As Boolean
            ' Either id being 0 gives False at once. Negative ids throw, but only after the
            ' provider check.
            If (parentId = 0 OrElse childId = 0) Then
                Return False
            End If

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If parentId <= 0 Then
                Throw New ArgumentOutOfRangeException("fileId", parentId, "The parameter has the value of 0 or below")
            End If

            If (childId <= 0) Then
                Throw New ArgumentOutOfRangeException("fileId", childId, "The parameter has the value of 0 or below")
            End If

            Return provider.File.IsChild(parentId, childId)
        End Function

        ''' <param name="provider"></param>
        ''' <param name="moveFileId"></param>
        ''' <param name="moveToId"></param>
        ''' <param name="moveToNodeType"></param>
        ''' <param name="logEntryData"></param>
        ''' <remarks></remarks>
        Public Overloads Shared Sub Move(provider As Provider, ByVal moveFileId As Integer, ByVal moveToId As Integer, ByVal moveToNodeType As Enums.NodeType, ByVal offlineState As Enums.OfflineState, Optional ByVal logEntryData As String = "")
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If moveFileId <= 0 Then
                Throw New ArgumentOutOfRangeException("movefileid", "Parameter must be greater than zero")
            End If
            If moveToId <= 0 Then
                Throw New ArgumentOutOfRangeException("movetoid", "Parameter must be greater than zero")
            End If
            ' The check relies on the order of the NodeType enum: any value from OU up to
            ' FileFolder passes. The message names OU, OUFolder, File and FileFolder as the
            ' allowed values.
            If moveToNodeType < Enums.NodeType.OU OrElse moveToNodeType > Enums.NodeType.FileFolder Then
                Throw New ArgumentOutOfRangeException("moveToNodeType", String.Format("Parameter must be OU, OUFolder, File or FileFolder, it was called with NodeType {0}", moveToNodeType.ToString()))
            End If

            provider.File.Move(moveFileId, moveToId, moveToNodeType, offlineState, logEntryData)

        End Sub

        ''' <summary>
        ''' Проверка наличия дела в базе 
        ''' 
        ''' Служит для проверки, что за время оффлайн-режима дело не было удалено
        ''' для случаев когда в DataGrid кликаем по свойствам. Именно, работаем с запиью в дата-гриде,
        ''' а не получаем в БД по ID свежую запись (свойства "Вид таблицы", "Отключено наследование")
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="fileId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function IsExists(provider As GartaNia.Fundamentals.Model.Provider, ByVal fileId As Integer) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            ' Unlike InUse and IsChild, an id of 0 is rejected here with an exception rather than
            ' answered with False.
            If fileId <= 0 Then
                Throw New ArgumentOutOfRangeException("fileId", fileId, "The parameter has the value of 0 or below")
            End If

            Return provider.File.IsExists(fileId)
        End Function

        ''' <summary>
        ''' Проверка наличия ряда дел в базе 
        ''' 
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="idListString">Список идентификаторов элементов через символ ";"(Именно так возвращается из DataGrid-а)</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function IsExistsMultiple(provider As GartaNia.Fundamentals.Model.Provider, ByVal idListString As String) As Boolean
            ' An empty or missing id list returns True before the provider is checked, since there
            ' is nothing to confirm.
            If String.IsNullOrEmpty(idListString) Then
                Return True
            End If

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.File.IsExistsMultiple(idListString)
        End Function

#End Region

#Region "UpdateCustomData"
        ''' <summary>
        ''' Root element name of a file's CustomData XML. FillFieldsForCopiedFile also uses it to
        ''' select the source file's root.
        ''' </summary>
        Private Const CUSTOMDATA_FIELDSXML_ELEMENT_NAME As String = "customdata"
        Private Const SYSTEMDATA_FIELDSXML_ELEMENT_NAME As String = "systemdata"
        Private Const FILE_ROOT_ELEMENT_NAME As String = "object"
        ''' <summary>
        ''' Path to the file element inside the document that UpdateCustomData builds: an "object"
        ''' root holding what ToXml wrote for the file.
        ''' </summary>
        Private Const OBJECT_FILE_XPATH As String = "//object/File"
        ''' <summary>
        ''' Separator placed after each quoted name in error messages. The ignore-list helpers and
        ''' CutEndOfStringBuilder remove the trailing one.
        ''' </summary>
        Private Const ITEM_DIVIDER As String = "; "
        Private Const UPDATE_CUSTOMDATA_RESULT_EMPTY_ARGUMENT_PROJECTNUMBER As String = "The argument 'projectNumber' cannot be empty"
        Private Const UPDATE_CUSTOMDATA_RESULT_EMPTY_ARGUMENT_FIELDSXML As String = "The argument 'fieldsXML' cannot be empty"
        Private Const UPDATE_CUSTOMDATA_RESULT_NULL_PROVIDER As String = "The argument 'provider' cannot be null"
        ''' <summary>
        ''' Message templates with {0} receive the project number. The wrong-names template also
        ''' receives the full ignore list as {1}.
        ''' </summary>
        Private Const UPDATE_CUSTOMDATA_RESULT_FILE_NOT_FOUNDED As String = "The file with number '{0}' not found"
        Private Const UPDATE_CUSTOMDATA_RESULT_HAVENT_EDIT_PERMISSION As String = "You haven't permission for edit file with number '{0}'"
        Private Const UPDATE_CUSTOMDATA_RESULT_INCORRECT_FORMAT_FIELDSXML As String = "The inputed fieldsXML is in incorrect format"
        Private Const UPDATE_CUSTOMDATA_RESULT_INCORRECT_FORMAT_FILE_CUSTOMDATA As String = "The XMLAttribute ""customdata"" for file with number '{0}' is wrong."
        Private Const UPDATE_CUSTOMDATA_RESULT_INCORRECT_FORMAT_CREATED_XMLDOC As String = "The created XMLDocument for file with number '{0}' is wrong."
        Private Const UPDATE_CUSTOMDATA_RESULT_PROJECT_WASNT_CHANGED As String = "The project with number '{0}' wasn't changed"
        Private Const UPDATE_CUSTOMDATA_RESULT_FIELDSXML_CONTAINE_WRONG_NAMES As String = "The inputed fieldsXML (systemdata) containe wrong nodes: {0}." & vbCrLf & "This is all list wrong nodes for systemdata: {1}"
        Private Const UPDATE_CUSTOMDATA_RESULT_VALUE_IS_MANDATORY As String = "The nodes {0} shouldn't containe empty value"
        ''' <summary>
        ''' Filled with the acceptable numbers collected by Validating, each quoted and on its own
        ''' line.
        ''' </summary>
        Private Const UPDATE_CUSTOMDATA_RESULT_FILE_NUMBER_CAN_HAVE_THIS_VALUES As String = "Inputed to fieldsXML Number already exists or is invalid. You can input one of this variants:" & vbCrLf & "{0}" & vbCrLf & " or other"
        Private Const UPDATE_CUSTOMDATA_RESULT_ERROR_ON_CREATE_LASTEDITED_NODE As String = "Error on create node LastEditedBy"
        Private Const UPDATE_CUSTOMDATA_RESULT_ERROR_ON_SAVE_FILE As String = "Error on save file to database. Returned FileId = {0}"
        Private Const UPDATE_CUSTOMDATA_RESULT_UNHANDLED_ERROR As String = "Unhandled Error in UpdateCustomData:" & vbCrLf & "{0}"

        ''' <summary>
        ''' Обновление метаполей с помощью Update без использования Полей-аргументов хранимки
        ''' Тут тоже будет возвращаться ошибка.
        ''' Содержимое строки запроса 'Update dbo.ObjectsX set CustomData=''<customdata>CODЕ</customdata>''' где CODE это XML
        ''' Пример 1
        ''' <customdata>
        '''	<row>
        '''		<contractor_x003f_>False</contractor_x003f_>
        '''	</row>
        '''	<systemdata>
        '''		<title>Pearls</title>
        '''		<summary>Sand</summary>
        '''		<description>IDENTIFICERING OSV.</description>
        ''' </customdata>
        ''' 
        ''' 
        ''' Пример 2
        ''' <customdata>
        '''	<row>
        '''		<contractor_x003f_>False</contractor_x003f_>
        '''	</row>
        ''' </customdata>
        '''  <systemdata>
        '''		<number>477470</number>
        '''		<title>Pearlss</title>
        '''		<summary>Sand</summary>
        '''		<description>IDENTIFICERING OSV.</description>
        ''' </systemdata>
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="projectNumber"></param>
        ''' <param name="fieldsXML">XML-строка, документ должен содержать 2 рута: 'customdata'-Основные поля дела и 'systemdata' с данными для системных полей.</param>
        '''  <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function UpdateCustomData(provider As Provider, ByVal projectNumber As String, ByVal fieldsXML As String) As String

            ' Пустое поле projectNumber
            If String.IsNullOrEmpty(projectNumber) Then
                ' An empty string is the success result. Every failure, including these argument
                ' checks, is returned as a message rather than thrown.
                Return UPDATE_CUSTOMDATA_RESULT_EMPTY_ARGUMENT_PROJECTNUMBER
            End If

            ' Пустая строка fieldsXML
            If String.IsNullOrEmpty(fieldsXML) Then
                Return UPDATE_CUSTOMDATA_RESULT_EMPTY_ARGUMENT_FIELDSXML
            End If

            ' Пустое поле provider
            If (provider Is Nothing) Then
                Return UPDATE_CUSTOMDATA_RESULT_NULL_PROVIDER
            End If

            ' Находим файл по номеру проекта
            Dim currentFile As File = File.LoadFilesByNumber(provider, projectNumber, False)

            ' The lookup passes a literal for the ByRef isExists argument, so its output is
            ' discarded and only a Nothing result is reported here.
            If (currentFile Is Nothing) Then
                Return String.Format(UPDATE_CUSTOMDATA_RESULT_FILE_NOT_FOUNDED, projectNumber)
            End If

            ' All work after the lookup runs inside this Try. Any unexpected exception, including
            ' those thrown on purpose further down, becomes the unhandled-error message with
            ' ex.ToString appended.
            Try
                ' check permission
                If Not provider.[Function].HasPermissionOnObject(provider.UserId, Enums.[Function].File_EditProperties, Enums.TableId.File_TableId, currentFile.Id) Then
                    Return String.Format(UPDATE_CUSTOMDATA_RESULT_HAVENT_EDIT_PERMISSION, projectNumber)
                End If

                ' Тут хранится отредактированный проект
                Dim projectDoc As XmlDocument = New XmlDocument()
                ' Setting XmlResolver to Nothing stops LoadXml from resolving external resources
                ' referenced in the caller's XML.
                projectDoc.XmlResolver = Nothing
                Try
                    projectDoc.LoadXml(fieldsXML)
                Catch
                    Return UPDATE_CUSTOMDATA_RESULT_INCORRECT_FORMAT_FIELDSXML
                End Try
                ' Проверка наличия в хмл-строке структуры для обновления проекта
                If (Not projectDoc.HasChildNodes) Then
                    Return UPDATE_CUSTOMDATA_RESULT_INCORRECT_FORMAT_FIELDSXML
                End If
                ' Тут обновляемые данные для поля 'CustomData'
                Dim customData As XmlElement = TryCast(projectDoc.SelectSingleNode("//customdata"), XmlElement)
                ' Тут обновляемые данные для системные поля изменяемого проекта
                Dim systemData As XmlElement = TryCast(projectDoc.SelectSingleNode("//systemdata"), XmlElement)

                ' Создание объекта для сохранения проекта
                Dim UpdateFileDoc As XmlDocument = New XmlDocument()
                ' Добавляем рут проекта
                Dim objNode As XmlElement = UpdateFileDoc.CreateElement(FILE_ROOT_ELEMENT_NAME)
                ' The file's current state goes under an "object" root. systemdata can then be
                ' merged at //object/File, and FromXml can rebuild a File from the result.
                UpdateFileDoc.AppendChild(objNode)

                ' Собираем основные данные проекта в UpdateFileDoc
                currentFile.ToXml(objNode)

                ' показывает - изменился ли элемент <customData>
                Dim isCustomDataChanged As Boolean = False
                ' показывает - изменился ли элемент <systemdata>
                Dim isSystemDataChanged As Boolean = False

                '**** Обновляем CustomData *****
                Dim customDataDoc As XmlDocument = New XmlDocument()
                ' Stored CustomData is parsed so that incoming customdata children can replace its
                ' elements. A malformed stored value stops the update with an error instead of
                ' being overwritten.
                If Not String.IsNullOrEmpty(currentFile.CustomData) Then
                    Try
                        customDataDoc.LoadXml(currentFile.CustomData)
                    Catch
                        Return String.Format(UPDATE_CUSTOMDATA_RESULT_INCORRECT_FORMAT_FILE_CUSTOMDATA, projectNumber)
                    End Try
                End If

                'Собираем ошибки для системных полей
                Dim resultStringWrongXMLNodeSystemDataName As String = String.Empty
                'Проверяем наличие XML структуры. Присоединяем XML к имеющемуся
                If (customData IsNot Nothing) AndAlso customData.HasChildNodes Then
                    ' A file without CustomData first gets a skeleton of customdata holding an
                    ' empty row. Merging needs a //customdata element to append to.
                    If customDataDoc.DocumentElement Is Nothing Then
                        ' Тут обновляемые данные для поля 'CustomData'
                        Dim cd As XmlElement = customDataDoc.CreateElement(CUSTOMDATA_FIELDSXML_ELEMENT_NAME)
                        Dim r As XmlElement = customDataDoc.CreateElement("row")

                        cd.AppendChild(r)
                        customDataDoc.AppendChild(cd)
                    End If
                    ' Each child of the incoming customdata, such as row, replaces the element of
                    ' the same name under //customdata as a whole. A row sent with one field
                    ' therefore drops the other fields of the stored row. The result is True
                    ' whenever at least one element was written; old and new values are not
                    ' compared.
                    isCustomDataChanged = MergeXMLElementToFile(customDataDoc, customData, TypeXMLInfo.CustomInfo)
                    If isCustomDataChanged Then


                        ' The merged CustomData is copied back as the customData attribute of the
                        ' file element. The old attribute is removed first so that only one
                        ' remains.
                        Dim fileCustomXNode As XmlNode = UpdateFileDoc.SelectSingleNode(OBJECT_FILE_XPATH)
                        If (fileCustomXNode Is Nothing) Then
                            Return String.Format(UPDATE_CUSTOMDATA_RESULT_INCORRECT_FORMAT_CREATED_XMLDOC, projectNumber)
                        End If

                        ' Удаляем старый
                        fileCustomXNode.Attributes.RemoveNamedItem(FILE_ATTRIBUTE_NAME)

                        ' Создаем новый элемент
                        Dim customxAttibute As XmlAttribute = Nothing
                        customxAttibute = UpdateFileDoc.CreateAttribute(FILE_ATTRIBUTE_NAME)
                        ' OuterXml puts the whole merged document, root included, into the
                        ' attribute value as text.
                        customxAttibute.Value = customDataDoc.OuterXml
                        fileCustomXNode.Attributes.Append(customxAttibute)
                    End If
                End If

                '**** Обновляем SystemData *****
                If (systemData IsNot Nothing) AndAlso (systemData.HasChildNodes Or systemData.HasAttributes) Then

                    ' Валидация SystemData
                    If Not CheckContaineIgnoreNodeNames(systemData, resultStringWrongXMLNodeSystemDataName) Then
                        ' Fields that callers may not set, listed in IgnoreNodeNames, fail the
                        ' whole update. The message names the offending fields and then the full
                        ' ignore list.
                        Return String.Format(UPDATE_CUSTOMDATA_RESULT_FIELDSXML_CONTAINE_WRONG_NAMES, resultStringWrongXMLNodeSystemDataName, IgnoreNodeNamesToString)
                    End If

                    Dim resultValidating As String = String.Empty
                    ' Validating checks attributes only. number and title must not be blank, and a
                    ' number must be accepted by ValidateNumber for this file.
                    If Not Validating(provider, systemData, currentFile.Id, resultValidating) Then
                        Return resultValidating
                    End If

                    ' Добавляем элементы LastEdited
                    If Not CreateLastEditNodeAndAttributes(provider, systemData) Then
                        Return UPDATE_CUSTOMDATA_RESULT_ERROR_ON_CREATE_LASTEDITED_NODE
                    End If

                    ' The lastEdited data is added only after the ignore-list check, because
                    ' lastEditedBy and its name fields are on that list; added earlier, they would
                    ' fail every request. Merging then writes systemdata children as child
                    ' elements and its attributes as attributes of the file element, replacing
                    ' those with the same name.
                    isSystemDataChanged = MergeXMLElementToFile(UpdateFileDoc, systemData, TypeXMLInfo.SystemInfo)
                End If

                ' Обновляем дело только когда systemData или customData были изменены
                If Not (isSystemDataChanged Or isCustomDataChanged) Then
                    ' В принимаемой строке один раздел <customData> и <SystemData>.
                    ' Если оба путые, то ничего сохранять не надо
                    Return String.Format(UPDATE_CUSTOMDATA_RESULT_PROJECT_WASNT_CHANGED, projectNumber)
                End If

                ' The merged file element is read back here. FromXml then takes its attributes and
                ' the child lists it knows, so values sent as systemdata attributes reach the
                ' rebuilt file.
                Dim UpdatedRootElement As XmlElement = TryCast(UpdateFileDoc.SelectSingleNode(OBJECT_FILE_XPATH), XmlElement)
                If UpdatedRootElement Is Nothing Then
                    Throw New ArgumentNullException("Method ""MergeStringToFile"" - element ""UpdatedRootElement"" - cannot be empty")
                End If

                Dim UpdatedFile As File = File.FromXml(provider, UpdatedRootElement)
                If UpdatedFile Is Nothing Then
                    Throw New ArgumentNullException("Method ""MergeStringToFile"" - updated file ""UpdatedFile"" - cannot be empty")
                End If

                ' Сохраняем  проект
                Dim saveResult As Integer = UpdatedFile.Save(True, True, False, False, False, False, "", GartaNia.Fundamentals.Enums.CallerSource.General)

                ' The rebuilt file was saved with parts and taxonomy included. A result of 0 or
                ' below is reported as a save error carrying the returned value.
                If (saveResult <= 0) Then
                    Return (String.Format(UPDATE_CUSTOMDATA_RESULT_ERROR_ON_SAVE_FILE, saveResult))

                Else
                    Return String.Empty
                End If

            Catch ex As Exception
                ' ex.ToString includes the stack trace, so the caller receives the full exception
                ' text.
                Return String.Format(UPDATE_CUSTOMDATA_RESULT_UNHANDLED_ERROR, ex.ToString())
            End Try

        End Function
        ''' <summary>
        ''' Returns False when any child node or attribute of the element has a name in
        ''' IgnoreNodeNames. listWrongNames then gets the quoted names separated by "; ", with the
        ''' last separator cut. Example: children title and id give False and the quoted id. An
        ''' empty element or an empty ignore list passes, and listWrongNames stays untouched
        ''' whenever the result is True.
        ''' </summary>
        Private Shared Function CheckContaineIgnoreNodeNames(ByVal fieldsXMLElement As XmlElement, ByRef listWrongNames As String) As Boolean
            If fieldsXMLElement Is Nothing OrElse Not (fieldsXMLElement.HasChildNodes Or fieldsXMLElement.HasAttributes) OrElse IgnoreNodeNames Is Nothing OrElse IgnoreNodeNames.Count = 0 Then
                Return True
            End If
            Dim wrongNamesSB As StringBuilder = New StringBuilder()
            Dim result As Boolean = True
            Dim currentNode As XmlNode
            For Each currentNode In fieldsXMLElement.ChildNodes
                If Not currentNode Is Nothing Then
                    ' List.Contains compares case-sensitively, so a child named "ID" is not
                    ' rejected while "id" is.
                    If IgnoreNodeNames.Contains(currentNode.Name) Then
                        wrongNamesSB.Append("""" + currentNode.Name + """" + ITEM_DIVIDER)
                        result = False
                    End If
                End If
            Next

            Dim currentAttribute As XmlAttribute
            For Each currentAttribute In fieldsXMLElement.Attributes
                If Not currentAttribute Is Nothing Then
                    If IgnoreNodeNames.Contains(currentAttribute.Name) Then
                        wrongNamesSB.Append("""" + currentAttribute.Name + """" + ITEM_DIVIDER)
                        result = False
                    End If
                End If
            Next

            If Not result Then
                wrongNamesSB.Length = wrongNamesSB.Length - ITEM_DIVIDER.Length
                listWrongNames = wrongNamesSB.ToString
            End If
            Return result
        End Function

        ''' <summary>
        ''' Copies every child of fieldsXMLElement into destinationXMLDoc: under //customdata for
        ''' CustomInfo, or under //object/File for SystemInfo. For SystemInfo every attribute is
        ''' also copied onto the file element; attributes on customdata throw
        ''' NotImplementedException. Returns True if any node was written, and False for an element
        ''' with neither children nor attributes.
        ''' </summary>
        Private Shared Function MergeXMLElementToFile(ByRef destinationXMLDoc As XmlDocument, ByVal fieldsXMLElement As XmlElement, ByVal typeInfo As TypeXMLInfo) As Boolean
            If destinationXMLDoc Is Nothing Then
                Throw New ArgumentNullException("destinationXMLDoc cannot be null")
            End If
            If fieldsXMLElement Is Nothing OrElse Not (fieldsXMLElement.HasChildNodes Or fieldsXMLElement.HasAttributes) Then
                Return False
            End If

            Dim CustomDataSectionChanged As Boolean = False

            Dim currentNode As XmlNode
            For Each currentNode In fieldsXMLElement.ChildNodes
                If Not currentNode Is Nothing Then
                    If typeInfo = TypeXMLInfo.CustomInfo Then
                        ' Or, unlike OrElse, still calls the helper for every child after the flag
                        ' turns True, so all nodes are merged.
                        CustomDataSectionChanged = CustomDataSectionChanged Or AddOrReplaceNodeInXMLDocument(destinationXMLDoc, currentNode, "//customdata")
                    Else
                        CustomDataSectionChanged = CustomDataSectionChanged Or AddOrReplaceNodeInXMLDocument(destinationXMLDoc, currentNode, OBJECT_FILE_XPATH)
                    End If
                End If
            Next

            Dim currentAttribute As XmlAttribute
            For Each currentAttribute In fieldsXMLElement.Attributes
                If Not currentAttribute Is Nothing Then
                    If typeInfo = TypeXMLInfo.SystemInfo Then
                        CustomDataSectionChanged = CustomDataSectionChanged Or AddOrReplaceNodeInXMLDocument(destinationXMLDoc, currentAttribute, OBJECT_FILE_XPATH)
                    Else
                        Throw New NotImplementedException("Not implemented handler for custom attributes")
                    End If
                End If
            Next

            Return CustomDataSectionChanged
        End Function
        ''' <summary>
        ''' Добавляет элемент типа node в определённое место в DocXML. А именно к parent блоку, путь к которому принимает xPathToParentNode.
        ''' </summary>
        ''' <param name="destinationXMLDoc">Приёмник. В него записываем node</param>
        ''' <param name="node">XML-нода-источник, которую добавляем в приёмник</param>
        ''' <param name="xPathToParentNode">xPath к блоку, в который добавляем node</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function AddOrReplaceNodeInXMLDocument(ByRef destinationXMLDoc As XmlDocument, ByVal node As XmlNode, ByVal xPathToParentNode As String) As Boolean
            ' Returns False without changes when an argument is missing or the parent path matches
            ' nothing; otherwise it returns True, even when the value did not change. An element
            ' replaces the first child of the same name under the parent, and an attribute
            ' replaces any same-named attribute with its value trimmed. Other node kinds, such as
            ' text or comments, change nothing but still return True.
            If String.IsNullOrEmpty(xPathToParentNode) OrElse destinationXMLDoc Is Nothing OrElse node Is Nothing Then
                Return False
            End If

            Dim parentNode As XmlElement = TryCast(destinationXMLDoc.SelectSingleNode(xPathToParentNode), XmlElement)
            If (parentNode Is Nothing) Then
                Return False
            End If

            If TypeOf node Is XmlElement Then
                ' Удаляем старый
                Dim oldItem As XmlNode = destinationXMLDoc.SelectSingleNode(xPathToParentNode + "/" + node.Name)
                If oldItem IsNot Nothing Then
                    parentNode.RemoveChild(oldItem)
                End If
                ' The element is rebuilt in the destination document, because a node owned by
                ' another XmlDocument cannot be appended directly.
                Dim newElement As XmlElement = destinationXMLDoc.CreateElement(node.Name)
                CloneXMLElement(newElement, DirectCast(node, XmlElement))
                ' Добавляем новый элемент
                parentNode.AppendChild(newElement)

            ElseIf TypeOf node Is XmlAttribute Then
                ' Удаляем старый
                parentNode.Attributes.RemoveNamedItem(node.Name)
                Dim newAttribute As XmlAttribute = destinationXMLDoc.CreateAttribute(node.Name)
                newAttribute.Value = node.Value.Trim()
                ' Добавляем новый элемент
                parentNode.Attributes.Append(newAttribute)
            End If

            Return True
        End Function
        ''' <summary>
        ''' Copies source's inner XML and attributes into destination, which must belong to the
        ''' target document. The inner XML is moved as text and parsed again, so child nodes cross
        ''' documents without an import step. Attributes are created in destination's document, and
        ''' Append replaces one of the same name.
        ''' </summary>
        Private Shared Sub CloneXMLElement(ByRef destination As XmlElement, source As XmlElement)
            If destination Is Nothing Then
                Return
            End If
            If source Is Nothing Then
                Return
            End If

            'Дублирование всего XML, входящего в элемент source, в элемент destination
            If Not String.IsNullOrEmpty(source.InnerXml) Then
                ' Child Elements
                destination.InnerXml = source.InnerXml
            End If

            ' Attributes
            Dim _Doc As XmlDocument = destination.OwnerDocument

            If Not source.Attributes Is Nothing AndAlso source.Attributes.Count > 0 Then
                Dim currentAttribute As XmlAttribute
                For Each currentAttribute In source.Attributes
                    Dim newAttribute As XmlAttribute = _Doc.CreateAttribute(currentAttribute.Name)
                    newAttribute.Value = currentAttribute.Value
                    destination.Attributes.Append(newAttribute)
                Next
            End If
        End Sub

        ' Проверка на систем делимитеры
        Private Shared Function Validating(provider As Provider, ByVal fieldsXMLElement As XmlElement, ByVal id As Integer, ByRef resultValidating As String) As Boolean
            ' Checks only the attributes of systemdata. Mandatory ones (number, title) must not be
            ' blank after trimming, and a number attribute must make ValidateNumber return exactly
            ' one entry equal to "0". All problems are collected before returning, and
            ' resultValidating gets the combined message, which is empty when valid. Example:
            ' title set to a single space, with an accepted number, gives False with the
            ' mandatory-value message naming title.
            If (fieldsXMLElement Is Nothing OrElse Not (fieldsXMLElement.HasChildNodes Or fieldsXMLElement.HasAttributes)) Then
                Return True
            End If

            Dim ErrorMessages As StringBuilder = New StringBuilder()
            Dim emptyValues As StringBuilder = New StringBuilder()
            Dim wrongFormatValues As StringBuilder = New StringBuilder()

            Dim emptyMandatoryFields As Boolean = False

            Dim wrongFileNumber As Boolean = False

            Dim currentAttribute As XmlAttribute
            For Each currentAttribute In fieldsXMLElement.Attributes

                ' Skip
                If currentAttribute Is Nothing Or String.IsNullOrEmpty(currentAttribute.Name) Then
                    Continue For
                End If

                ' Проверяем наличие пустых значений
                If File.MandatoryFieldNames.Contains(currentAttribute.Name) AndAlso Not ValidatingMandatoryXMLNode(currentAttribute) Then

                    ' An absent mandatory attribute is never checked, because the loop only visits
                    ' attributes that are present.
                    emptyValues.Append("""" + currentAttribute.Name + """" + File.ITEM_DIVIDER)
                    emptyMandatoryFields = True
                End If

                ' Проверяем верный ли формат номера проекта

                If currentAttribute.Name = "number" Then
                    Dim currentFileNumber As String = currentAttribute.Value.ToString().Trim()

                    ' Any reply other than the single entry "0" rejects the number. Example: a
                    ' reply of "A-1" and "A-2" lists both alternatives in the message, each quoted
                    ' and followed by "; " and a line break; CutEndOfStringBuilder then removes
                    ' the last of these endings.
                    Dim acceptableNumbers As String() = ValidateNumber(provider, id, currentFileNumber)
                    If acceptableNumbers Is Nothing OrElse Not acceptableNumbers.Length = 1 OrElse Not acceptableNumbers(0) = "0" Then
                        wrongFileNumber = True
                        Dim acceptableNumbersSB As StringBuilder = New StringBuilder()
                        If Not acceptableNumbers Is Nothing AndAlso acceptableNumbers.Length > 0 Then
                            For Each number As String In acceptableNumbers
                                If Not String.IsNullOrEmpty(number.Trim()) Then
                                    acceptableNumbersSB.Append("""" + number.Trim() + """" + "; " + vbNewLine)
                                End If
                            Next
                            CutEndOfStringBuilder(acceptableNumbersSB)
                        End If
                        wrongFormatValues.Append(String.Format(UPDATE_CUSTOMDATA_RESULT_FILE_NUMBER_CAN_HAVE_THIS_VALUES, acceptableNumbersSB.ToString()) + vbNewLine)
                    End If

                End If
            Next

            ' Each group of messages loses its trailing divider before it is joined, and the
            ' joined text is trimmed once more. An empty message is therefore left when the values
            ' are valid.
            Dim isValid As Boolean = Not (emptyMandatoryFields Or wrongFileNumber)
            If Not isValid Then

                If emptyMandatoryFields Then
                    ' Cut last "; "
                    CutEndOfStringBuilder(emptyValues)
                    ErrorMessages.Append(String.Format(UPDATE_CUSTOMDATA_RESULT_VALUE_IS_MANDATORY, emptyValues.ToString()) + vbNewLine)
                End If

                If wrongFileNumber Then
                    ' Cut last "; "
                    CutEndOfStringBuilder(wrongFormatValues)
                    ErrorMessages.Append(wrongFormatValues)
                End If

            End If
            CutEndOfStringBuilder(ErrorMessages)
            resultValidating = ErrorMessages.ToString()
            Return isValid

        End Function
        ''' <summary>
        ''' Only attributes are supported, and a value that is Nothing or blank after trimming
        ''' fails. Any other node type throws NotImplementedException, which the outer Try in
        ''' UpdateCustomData turns into the unhandled-error message.
        ''' </summary>
        Private Shared Function ValidatingMandatoryXMLNode(ByVal node As XmlNode) As Boolean
            If node Is Nothing Then
                Throw New NullReferenceException("Method ""ValidatingMandatoryXMLNode"" - argument ""node"" cannot be empty")
            End If

            If TypeOf node Is XmlAttribute Then

                ' Проверка на пустоту
                If node.Value Is Nothing OrElse String.IsNullOrEmpty(node.Value.ToString().Trim()) Then
                    Return False
                Else
                    Return True
                End If
            Else
                Throw New NotImplementedException(String.Format("Method ""ValidatingMandatoryXMLNode"" - not implemented for type {0}", node.GetType().Name))
            End If
        End Function
        ''' <summary>
        ''' Stamps the current user onto systemdata. It adds a lastEditedBy child written by
        ''' UserInformation.ToXml, plus attributes lastEditedBy (user id), lastEditedByName
        ''' (Domain\Account) and lastEditedByDisplayName. Attributes.Append replaces attributes of
        ''' the same name. Any exception, such as a missing current user, returns False.
        ''' </summary>
        Private Shared Function CreateLastEditNodeAndAttributes(provider As Provider, ByVal fieldsXMLElement As XmlElement) As Boolean
            If fieldsXMLElement Is Nothing Then
                Throw New NullReferenceException("CreateLastEditNodeAndAttributes - parameter fieldsXMLElement cannot be null")
            End If
            Try
                Dim editUser As GartaNia.Fundamentals.Model.Users.UserInformation = Model.Users.UserInformation.LoadById(provider, provider.CurrentUser.UserId)

                editUser.ToXml(fieldsXMLElement, "lastEditedBy")

                With fieldsXMLElement
                    .Attributes.Append(.OwnerDocument.CreateAttribute("lastEditedBy")).Value = editUser.UserId.ToString()
                    .Attributes.Append(.OwnerDocument.CreateAttribute("lastEditedByName")).Value = editUser.Domain & "\" & editUser.Account
                    .Attributes.Append(.OwnerDocument.CreateAttribute("lastEditedByDisplayName")).Value = editUser.DisplayName
                End With

                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Поля которые не обновляются при обновлении
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared ReadOnly Property IgnoreNodeNames As List(Of String)
            Get
                ' Built once on first use and kept in the shared field. The list holds identity,
                ' ownership, audit and status names that callers may not send in systemdata.
                If _IgnoreNodeNames Is Nothing Then
                    _IgnoreNodeNames = New List(Of String)
                    _IgnoreNodeNames.Add("row")
                    _IgnoreNodeNames.Add("id")
                    _IgnoreNodeNames.Add(FILE_ATTRIBUTE_NAME)

                    _IgnoreNodeNames.Add("documentCount")

                    _IgnoreNodeNames.Add("ouId")
                    _IgnoreNodeNames.Add("fileId")
                    _IgnoreNodeNames.Add("typeId")
                    _IgnoreNodeNames.Add("guid")
                    _IgnoreNodeNames.Add("NodeType")

                    _IgnoreNodeNames.Add("RefNodeId")

                    _IgnoreNodeNames.Add("created")
                    _IgnoreNodeNames.Add("createdBy")
                    _IgnoreNodeNames.Add("createdByName")
                    _IgnoreNodeNames.Add("createdByDisplayName")

                    _IgnoreNodeNames.Add("lastEdited")
                    _IgnoreNodeNames.Add("lastEditedBy")
                    _IgnoreNodeNames.Add("lastEditedByName")
                    _IgnoreNodeNames.Add("lastEditedByDisplayName")

                    _IgnoreNodeNames.Add("isOffline")
                    _IgnoreNodeNames.Add("status")
                    _IgnoreNodeNames.Add("statusChanged")

                    _IgnoreNodeNames.Add("statusChanged")
                    _IgnoreNodeNames.Add("statusChangedBy")
                    _IgnoreNodeNames.Add("statusChangedByName")
                    _IgnoreNodeNames.Add("statusChangedByDisplayName")
                End If
                Return _IgnoreNodeNames
            End Get
        End Property

        Private Shared _IgnoreNodeNames As List(Of String)

        Private Shared ReadOnly Property MandatoryFieldNames As List(Of String)
            Get
                ' Attribute names whose values must not be blank in systemdata. Validating tests
                ' only attributes that are present.
                If _MandatoryFieldNames Is Nothing Then
                    _MandatoryFieldNames = New List(Of String)
                    _MandatoryFieldNames.Add("number")
                    _MandatoryFieldNames.Add("title")
                End If
                Return _MandatoryFieldNames
            End Get
        End Property
        Private Shared _MandatoryFieldNames As List(Of String)

        Private Shared ReadOnly Property IgnoreNodeNamesToString As String
            Get
                ' Produces the quoted names joined by "; " for the wrong-names message. Example: a
                ' list of row and id gives the quoted row, then "; ", then the quoted id.
                If (IgnoreNodeNames Is Nothing OrElse IgnoreNodeNames.Count = 0) Then
                    Return String.Empty
                End If
                Dim sbElements As StringBuilder = New StringBuilder()
                For Each itemName As String In IgnoreNodeNames
                    sbElements.Append("""" + itemName + """" + ITEM_DIVIDER)
                Next

                ' Удаляем последнюю ITEM_DIVIDER
                sbElements.Length = sbElements.Length - ITEM_DIVIDER.Length

                Return sbElements.ToString
            End Get
        End Property

        Private Shared ReadOnly Property PossibleDividers As String()
            Get
                If _PossibleDividers Is Nothing Then
                    ' The order matters because CutEndOfStringBuilder tries each entry in turn.
                    ' Text ending in "; " plus a line break loses that whole ending at the third
                    ' entry, and a plain trailing line break is removed by the fourth.
                    _PossibleDividers = New String() {";", ITEM_DIVIDER, "; " & vbNewLine, vbNewLine}
                End If
                Return _PossibleDividers
            End Get
        End Property
        Private Shared _PossibleDividers As String()
        ''' <summary>
        ''' тут == ";"
        ''' </summary>
        ''' <param name="sB"></param>
        ''' <remarks></remarks>
        Private Shared Sub CutEndOfStringBuilder(ByRef sB As StringBuilder)
            ' Removes trailing separators by testing the dividers in order on the current text.
            ' Each match shortens the builder, so later entries test the shortened text. Example:
            ' "a; " fails ";", matches "; " and becomes "a". Nothing happens for Nothing or an
            ' empty builder.
            If sB Is Nothing OrElse sB.Length = 0 Then
                Return
            End If

            For Each deliniter As String In PossibleDividers
                If sB.ToString().EndsWith(deliniter) Then
                    sB.Length = sB.Length - deliniter.Length
                End If
            Next
        End Sub
#End Region

#Region "ICustomData"
        ''' <summary>
        ''' Saves only the file record, passing False for parts, taxonomy and keywords.
        ''' </summary>
        Public Sub CustomDataObjectSave() Implements Interfaces.Designer.ICustomData.CustomDataObjectSave
            Me.Save(False, False, False)
        End Sub

        Public Sub CustomDataObjectSaveByUserId(userId As Integer) Implements GartaNia.Fundamentals.Interfaces.Designer.ICustomData.CustomDataObjectSaveByUserId
            Throw New NotImplementedException("CustomDataObjectSaveByUserId")
        End Sub
#End Region


        ''' <summary>
        ''' errorMessage is ByRef for the provider to fill. The returned Document comes from
        ''' provider.File.CreateReport unchanged.
        ''' </summary>
        Public Overloads Shared Function CreateReport(ByVal provider As Provider, ByVal fileId As Integer, ByVal reportTemplateId As Integer, cultureName As String, ByRef errorMessage As String) As Model.Document
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.File.CreateReport(fileId, reportTemplateId, cultureName, errorMessage)
            End If
        End Function

        Public Overloads Shared Function ChangeChildrenByFileTypeFolderStruct(ByVal provider As GartaNia.Fundamentals.Model.Provider, fileRolloutHistory As GartaNia.Fundamentals.Model.DocumentsAndFiles.FileRolloutHistory, ByVal countExecuteByOneBatch As Integer) As GartaNia.Fundamentals.Model.DocumentsAndFiles.FileRolloutResult
            If (fileRolloutHistory Is Nothing) Then
                Return Nothing
            End If

            CheckProvider(provider, "ChangeChildrenByFileTypeFolderStruct")
            ' Batch sizes of 5 or less, or above 1000, fall back to 200: 5 gives 200, 6 stays 6,
            ' 1000 stays 1000 and 1001 gives 200. A missing rollout history returns Nothing even
            ' before the provider is checked.
            If (countExecuteByOneBatch <= 5 OrElse countExecuteByOneBatch > 1000) Then
                countExecuteByOneBatch = 200
            End If
            Return provider.File.ChangeChildrenByFileTypeFolderStruct(fileRolloutHistory, countExecuteByOneBatch)
        End Function


        ''' <summary>
        ''' Do copy of field to new file. Link on contact don't copy. 
        ''' if destCustomDataDoc is empty then will create.
        ''' Дефолтовый шаблон изображения при создании дела как копии тут не устанавливается, устанавливаем только в случае, если соответствующая метка в designe установлена
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="sourceFile"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function FillFieldsForCopiedFile(ByVal provider As Provider, ByVal sourceFile As File, ByRef newFile As File, formXaml As String, ByVal designId As Integer) As Boolean
            ' Process tabs
            Dim fieldNameAndBaseField As GartaNiaDictionary(Of String, Model.MetaForms.Field) = Nothing
            ' Walks every control of the form given as XAML. For each control marked
            ' IncludeInCopy, it copies the matching value from sourceFile to newFile according to
            ' the control's BuiltInField. Source CustomData is parsed here, and a malformed value
            ' throws. Copied parts get RecordId and PartId 0, so they carry none of the source's
            ' ids. The method always returns True.
            Dim tabControl = Designer.TabControl.FromXmlString(provider, formXaml)
            Dim CustomDataDoc As XmlDocument = New XmlDocument()
            If (Not String.IsNullOrEmpty(sourceFile.CustomData)) Then
                CustomDataDoc.LoadXml(sourceFile.CustomData)
            End If
            ' SelectSingleNode on the document with a bare name matches only a root element called
            ' customdata. When the source has no CustomData the result is Nothing, and no custom
            ' values are copied.
            Dim projectCustomDataElement As XmlElement = TryCast(CustomDataDoc.SelectSingleNode(CUSTOMDATA_FIELDSXML_ELEMENT_NAME), XmlElement)

            ' Field dictionary of the design, keyed by control alias. The Responsible branch looks
            ' up each picker's alias here to find the form field id of the parts to copy.
            fieldNameAndBaseField = (Model.MetaForms.Field.LoadByFormIdToDictionary(provider, designId))
            ' These flags mark newFile as a copy of sourceFile for the code that later saves it.
            newFile.IsCreatingAsCopy = True
            newFile.CopySourceFileId = sourceFile.Id
            Dim xmlElem As XmlElement

            For Each item As TabItem In tabControl.Items
                For Each ctrl As XamlControl In item.Controls

                    If ctrl.IncludeInCopy Then

                        Select Case ctrl.BuiltInField
                            Case Enums.Designer.BuiltInField.Responsible
                                If TypeOf (ctrl) Is PartPicker OrElse
                                    TypeOf (ctrl) Is GroupPicker OrElse
                                    TypeOf (ctrl) Is UserPicker Then


                                    ' Parts come from sourceFile.PartList, which loads them if
                                    ' needed, and are chosen by form field id rather than by field
                                    ' name.
                                    For Each _part As Part.Part In
                                        From p As Part.Part In sourceFile.PartList Where p.FormFieldId = fieldNameAndBaseField(ctrl.BaseFieldAlias).FieldId

                                        Dim copyPart = _part.Clone()
                                        copyPart.RecordId = 0
                                        copyPart.PartId = 0

                                        newFile.PartList.Add(copyPart)
                                    Next
                                    ' Picker controls end here and move on to the next control, so
                                    ' the CustomData copy below applies only to controls of this
                                    ' case that are not pickers.
                                    Continue For

                                End If

                                If projectCustomDataElement IsNot Nothing Then
                                    ' The value is looked up first by the lower-cased alias and
                                    ' then by the alias as written; when neither exists, the
                                    ' control is skipped. Currency fields also copy the companion
                                    ' element named after the alias plus
                                    ' "_servcustdatecurrencycode", found the same way.
                                    xmlElem = TryCast(projectCustomDataElement.SelectSingleNode(ctrl.BaseFieldAlias.ToLower()), XmlElement)
                                    If (xmlElem Is Nothing) Then

                                        xmlElem = TryCast(projectCustomDataElement.SelectSingleNode(ctrl.BaseFieldAlias), XmlElement)
                                    End If

                                    If (xmlElem IsNot Nothing) Then
                                        newFile.AddCustomDataValue(ctrl.BaseFieldAlias, xmlElem.InnerText, False)
                                    Else
                                        Continue For
                                    End If

                                    If ctrl.FieldType = Enums.Designer.BaseFieldType.Currency AndAlso xmlElem IsNot Nothing Then
                                        ' Дополнительно копируем код валюты
                                        xmlElem = TryCast(projectCustomDataElement.SelectSingleNode(ctrl.BaseFieldAlias.ToLower() & "_servcustdatecurrencycode"), XmlElement)
                                        If (xmlElem Is Nothing) Then

                                            xmlElem = TryCast(projectCustomDataElement.SelectSingleNode(ctrl.BaseFieldAlias & "_servcustdatecurrencycode"), XmlElement)
                                        End If

                                        If (xmlElem IsNot Nothing) Then
                                            newFile.AddCustomDataValue(ctrl.BaseFieldAlias & "_servcustdatecurrencycode", xmlElem.InnerText, False)
                                        End If
                                    End If
                                End If

                            Case Enums.Designer.BuiltInField.State
                                newFile.Status = sourceFile.Status

                            Case Enums.Designer.BuiltInField.Description
                                newFile.Description = sourceFile.Description
                            Case Enums.Designer.BuiltInField.AutomaticDiscarding
                                newFile.AutomaticDiscardingCodeId = sourceFile.AutomaticDiscardingCodeId

                            Case Enums.Designer.BuiltInField.Codeofarchiving

                                newFile.ArchivingAction = sourceFile.ArchivingAction
                            Case Enums.Designer.BuiltInField.Vkoriginal
                                ' JournalItems(False) reads the source's list without loading it,
                                ' so only items already in memory, or a new empty list, are passed
                                ' on. The same list instance then belongs to both files.
                                newFile.JournalItems(False) = sourceFile.JournalItems(False)

                            Case Enums.Designer.BuiltInField.Title
                                newFile.Title = sourceFile.Title
                            Case Enums.Designer.BuiltInField.Currency
                                newFile.CurrencyId = sourceFile.CurrencyId
                            Case Enums.Designer.BuiltInField.FinishDate
                                newFile.FinishDate = sourceFile.FinishDate
                            Case Enums.Designer.BuiltInField.SubjectInstitution
                                ' The target list is created even when the source has no subjects,
                                ' so newFile.Subjects is non-null after this case. Each subject is
                                ' cloned rather than shared, and Activities follow the same rule.
                                If newFile.Subjects Is Nothing Then
                                    newFile.Subjects = New GartaNiaObjectList(Of Subject)()

                                End If
                                If sourceFile.Subjects Is Nothing Then Continue For
                                newFile.Subjects.AddRange(From subject As Subject In sourceFile.Subjects Select subject.Clone())

                            Case Enums.Designer.BuiltInField.Activities
                                If newFile.Activities Is Nothing Then
                                    newFile.Activities = New GartaNiaObjectList(Of Activity)()

                                End If
                                If sourceFile.Activities Is Nothing Then Continue For
                                newFile.Activities.AddRange(From activity As Activity In sourceFile.Activities Select activity.Clone())

                            Case Enums.Designer.BuiltInField.BuildingLocalization
                                newFile.Localization = sourceFile.Localization

                            Case Enums.Designer.BuiltInField.Address
                                ' Address parts are recognised by form field id -3 and copied with
                                ' their ids cleared, like the responsible parts.
                                For Each _part As Part.Part In From p As Part.Part In sourceFile.PartList Where p.FormFieldId = -3
                                    Dim copyPart = _part.Clone()
                                    copyPart.RecordId = 0
                                    copyPart.PartId = 0

                                    newFile.PartList.Add(copyPart)
                                Next

                            Case Enums.Designer.BuiltInField.Picture
                                ' Only the flag is set here; the picture itself is not copied in
                                ' this method.
                                newFile.CopyPictureFromSourceFile = True

                            Case Enums.Designer.BuiltInField.PublicAccess
                                newFile.PublicAccess = sourceFile.PublicAccess

                        End Select


                    End If
                Next
            Next
            Return True
        End Function

        ''' <summary>
        ''' Starts from the form metaFormId. For any formKind other than All, it switches to the
        ''' attached form of that kind, reloaded by id, or to the default form of that kind for
        ''' FormType.None when none is attached. customFields receives the field dictionary of the
        ''' form actually chosen, so the form and its fields always match.
        ''' </summary>
        Public Overloads Shared Function GetCaseMetaFormByDesignAndType(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal metaFormId As Integer, ByVal formKind As Enums.Designer.FormKind, ByRef customFields As GartaNiaDictionary(Of String, Model.MetaForms.Field)) As Model.MetaForms.Form

            Dim metaFormByTypeAndFormKind As Model.MetaForms.Form = Nothing
            metaFormByTypeAndFormKind = Model.MetaForms.Form.LoadById(provider, metaFormId)
            ' Ищем случай с закладками списка дел
            If formKind <> Enums.Designer.FormKind.All Then
                metaFormByTypeAndFormKind = (From m As Model.MetaForms.Form In metaFormByTypeAndFormKind.AttachedForms Where m.FormKind = formKind).FirstOrDefault()
                If metaFormByTypeAndFormKind IsNot Nothing Then
                    metaFormByTypeAndFormKind = Model.MetaForms.Form.LoadById(provider, metaFormByTypeAndFormKind.FormId)

                Else
                    metaFormByTypeAndFormKind = Model.MetaForms.Form.LoadDefault(provider, Enums.Designer.FormType.None, formKind)
                End If
            End If

            customFields = Model.MetaForms.Field.LoadByFormIdToDictionary(provider, metaFormByTypeAndFormKind.FormId)
            Return metaFormByTypeAndFormKind
        End Function


        ''' <param name="provider"></param>
        ''' <param name="file"></param>
        ''' <param name="extraCustomData">1. Пустое значение</param>
        ''' <param name="formKind"></param>
        ''' <remarks></remarks>
        Public Overloads Shared Sub CreateCustomDataAndParts(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByRef file As GartaNia.Fundamentals.Model.File, ByVal extraCustomData As String, formKind As Enums.Designer.FormKind)
            Dim customFields As GartaNiaDictionary(Of String, Model.MetaForms.Field) = Nothing
            ' Builds the file's CustomData and default parts from the form of its type's design,
            ' so file.FileType must resolve to a type. The XML is written as text: an opening
            ' customdata tag, an empty row entry, the extra data, one entry per control default,
            ' then the closing tag. Picker defaults become parts added through AddPartToParts, and
            ' a few built-in controls set file properties directly.
            Dim metaForm = GetCaseMetaFormByDesignAndType(provider, file.FileType.DesignId, formKind, customFields)
            Dim tabControl = Designer.TabControl.FromXmlString(provider, metaForm.Xaml)

            '' CustomData
            'Создание базового CustomData, на котором будут обновляться
            Dim customDataWriter = New System.IO.StringWriter()
            ' Setting NewLine to empty means any WriteLine on this writer adds no line break,
            ' keeping the XML text on one line.
            customDataWriter.NewLine = ""
            customDataWriter.Write("<customdata>")
            AddEmptyValue(customDataWriter, "row", extraCustomData)
            If Not String.IsNullOrEmpty(extraCustomData) Then
                ' Only the wrapper and empty row tags are removed, so any other content is inlined
                ' as it is. Example: "<customdata><row /><a>1</a></customdata>" adds "<a>1</a>". A
                ' row with content keeps its tags.
                customDataWriter.Write(extraCustomData.Replace("<customdata>", "").Replace("<row />", "").Replace("</customdata>", "").Replace("<row/>", ""))
            End If

            ' Every control on every tab is visited in order. The three blocks below act on the
            ' field type in turn: built-in properties, a CustomData entry, then parts.
            For Each item As TabItem In tabControl.Items
                For Each ctrl As XamlControl In item.Controls

                    If ctrl.FieldType = Enums.Designer.BaseFieldType.Custom Then
                        Select Case ctrl.BuiltInField
                            Case Enums.Designer.BuiltInField.AutomaticDiscarding
                                file.AutomaticDiscardingCodeId = DirectCast(ctrl, Designer.AutomaticDiscardingCode).DefaultValue

                            Case Enums.Designer.BuiltInField.Identity
                                ' Identity is copied only when the control asks for it, the file
                                ' has no identity yet and the control does not fix a type. A file
                                ' without a positive ParentFileId has no parent to copy from, and
                                ' nothing changes.
                                If DirectCast(ctrl, IdentityControl).CopyFromParent AndAlso file.IdentityType = Enums.Identity.IdentityType.Unknown AndAlso DirectCast(ctrl, IdentityControl).FixTo = Enums.Identity.IdentityType.Unknown Then
                                    Dim ParentFile As GartaNia.Fundamentals.Model.File
                                    If file.ParentFileId > 0 Then
                                        ParentFile = Model.File.LoadById(provider, file.ParentFileId)
                                    End If
                                    If (ParentFile IsNot Nothing) Then
                                        file.IdentityType = ParentFile.IdentityType
                                        file.IdentityContactId = ParentFile.IdentityContactId
                                        file.IdentityValue = ParentFile.IdentityValue
                                        ' 7. Cписок контактов
                                        If (ParentFile IsNot Nothing AndAlso (file.IdentityType = Enums.Identity.IdentityType.CVR Or file.IdentityType = Enums.Identity.IdentityType.CPR)) Then
                                            Dim contact As GartaNia.Fundamentals.Model.AddressBook.Contact
                                            If (file.IdentityContactId > 0) Then
                                                contact = AddressBook.Contact.LoadById(provider, file.IdentityContactId, False, False)

                                            Else
                                                If file.IdentityType = Enums.Identity.IdentityType.CVR Then
                                                    contact = AddressBook.Contact.LoadByCVR_WithoutEmpty(provider, -1, file.IdentityValue)
                                                End If
                                                If file.IdentityType = Enums.Identity.IdentityType.CPR Then
                                                    contact = AddressBook.Contact.LoadByCpr(provider, file.IdentityValue)
                                                End If

                                            End If
                                            If (contact IsNot Nothing) Then

                                                Dim identityPart As GartaNia.Fundamentals.Model.Part.Part = Part.PersonPart.Create(provider)
                                                identityPart.PartTableId = Enums.TableId.Journal_TableId
                                                If (ParentFile.IdentityType = Enums.Identity.IdentityType.CVR) Then
                                                    identityPart = Part.CompanyPart.Create(provider)
                                                    identityPart.PartTableId = Enums.TableId.Company_TableId
                                                End If
                                                identityPart.PartRecordId = contact.ContactId
                                                identityPart.DisplayName = contact.DisplayName
                                                identityPart.TableId = Enums.TableId.Case_TableId
                                                identityPart.FormFieldId = Enums.Designer.BuiltInField.Lead
                                                identityPart.FieldName = "Identity"
                                                AddPartToParts(identityPart, file.PartList)
                                            End If
                                        End If
                                    End If
                                End If
                            Case Enums.Designer.BuiltInField.PublicAccess
                                file.PublicAccess = DirectCast(ctrl, Designer.PublicAccess).DefaultValue
                        End Select
                    End If

                    ' Defaults are turned into text by System.Convert.ToString under the current culture.
                    ' Decimal values therefore use that culture's separator, for example 2.5
                    ' becomes "2,5" under a comma culture.
                    If ctrl.FieldType = Enums.Designer.BaseFieldType.Currency Then
                        AddControlValue(customDataWriter, DirectCast(ctrl, Designer.[Double]).BaseFieldAlias.ToLower, System.Convert.ToString(DirectCast(ctrl, Designer.[Double]).DefaultValue), extraCustomData)

                    ElseIf ctrl.FieldType = Enums.Designer.BaseFieldType.Number Then
                        AddControlValue(customDataWriter, DirectCast(ctrl, Designer.[Integer]).BaseFieldAlias.ToLower, System.Convert.ToString(DirectCast(ctrl, Designer.[Integer]).DefaultValue), extraCustomData)
                    ElseIf ctrl.FieldType = Enums.Designer.BaseFieldType.MultiLineText Then
                        AddControlValue(customDataWriter, DirectCast(ctrl, MultiLineText).BaseFieldAlias.ToLower, System.Convert.ToString(DirectCast(ctrl, MultiLineText).DefaultValue), extraCustomData)
                    ElseIf ctrl.FieldType = Enums.Designer.BaseFieldType.Str Then
                        AddControlValue(customDataWriter, DirectCast(ctrl, Textbox).BaseFieldAlias.ToLower, System.Convert.ToString(DirectCast(ctrl, Textbox).DefaultValue), extraCustomData)
                    ElseIf ctrl.FieldType = Enums.Designer.BaseFieldType.CheckBox Then
                        ' Checkbox defaults are stored as -1 for checked and 0 for unchecked. A
                        ' default other than 1 or 0 writes no entry.
                        If DirectCast(ctrl, CheckBox).DefaultValue = 1 Then
                            AddControlValue(customDataWriter, DirectCast(ctrl, CheckBox).BaseFieldAlias.ToLower, "-1", extraCustomData)

                        ElseIf DirectCast(ctrl, CheckBox).DefaultValue = 0 Then
                            AddControlValue(customDataWriter, DirectCast(ctrl, CheckBox).BaseFieldAlias.ToLower, "0", extraCustomData)

                        End If
                    ElseIf ctrl.FieldType = Enums.Designer.BaseFieldType.RadioButtonList Then
                        AddControlValue(customDataWriter, DirectCast(ctrl, RadioButtonList).BaseFieldAlias.ToLower, System.Convert.ToString(DirectCast(ctrl, RadioButtonList).DefaultValue), extraCustomData)
                    ElseIf ctrl.FieldType = Enums.Designer.BaseFieldType.ItemSelector Then
                        ' Selected taxonomy type ids are stored separated by spaces: 4 and 7
                        ' become "4 7", and an empty selection stores an empty string.
                        Dim listIds As String = String.Empty
                        For Each taxonomyTypeId As Integer In DirectCast(ctrl, ItemSelector).DefaultValue
                            listIds += taxonomyTypeId.ToString() & " "
                        Next
                        listIds = listIds.TrimEnd(" "c)
                        AddControlValue(customDataWriter, DirectCast(ctrl, ItemSelector).BaseFieldAlias.ToLower, listIds, extraCustomData)
                    ElseIf ctrl.FieldType = Enums.Designer.BaseFieldType.Link Then
                        AddLinkValue(customDataWriter, DirectCast(ctrl, Link).BaseFieldAlias.ToLower, DirectCast(ctrl, Link).DefaultValueType, DirectCast(ctrl, Link).DefaultValueLinkPath, extraCustomData)
                    ElseIf ctrl.FieldType = Enums.Designer.BaseFieldType.DateTime Then
                        ' The fallback DateTime.FromOADate(3) also serves as a sentinel: when
                        ' GetDateTime returns it, no default is written. Any other date is stored
                        ' as its OLE Automation number.
                        Dim dtpDate As DateTime = DateTimePicker.GetDateTime(DirectCast(ctrl, DateTimePicker).DefaultValueType, DirectCast(ctrl, DateTimePicker).DefaultValue, DateTime.FromOADate(3))
                        If dtpDate <> DateTime.FromOADate(3) Then
                            AddControlValue(customDataWriter, DirectCast(ctrl, DateTimePicker).BaseFieldAlias.ToLower, System.Convert.ToString(dtpDate.ToOADate()), extraCustomData)
                        End If
                    ElseIf ctrl.FieldType = Enums.Designer.BaseFieldType.ComboBox Then
                        AddControlValue(customDataWriter, DirectCast(ctrl, ComboBox).BaseFieldAlias.ToLower, System.Convert.ToString(DirectCast(ctrl, ComboBox).DefaultValue), extraCustomData)
                    End If


                    ' Picker fields get an empty value entry here; their defaults become parts
                    ' below instead.
                    If ctrl.FieldType = Enums.Designer.BaseFieldType.SingleUserPicker Then
                        AddEmptyValue(customDataWriter, DirectCast(ctrl, UserPicker).BaseFieldAlias.ToLower, extraCustomData)
                    ElseIf ctrl.FieldType = Enums.Designer.BaseFieldType.PartPicker Then
                        AddEmptyValue(customDataWriter, DirectCast(ctrl, PartPicker).BaseFieldAlias.ToLower, extraCustomData)
                    ElseIf ctrl.FieldType = Enums.Designer.BaseFieldType.UserGroupPicker Then
                        AddEmptyValue(customDataWriter, DirectCast(ctrl, GroupPicker).BaseFieldAlias.ToLower, extraCustomData)
                    End If
                    ' Create Parts
                    If ctrl.FieldType = Enums.Designer.BaseFieldType.SingleUserPicker Then
                        Dim usPicker As UserPicker = DirectCast(ctrl, UserPicker)

                        ' For the picker whose alias is responsible, in any case, the first
                        ' default is overwritten with -102 on the control itself, so the current
                        ' user becomes the default. The control must have at least one default
                        ' entry.
                        If usPicker.BaseFieldAlias.ToLower = "responsible" Then
                            usPicker.DefaultValue(0) = New GartaNia.Fundamentals.Model.Designer.XamlControl.PickerDefaultValue(-102)
                        End If
                        For Each user As Designer.XamlControl.PickerDefaultValue In DirectCast(ctrl, UserPicker).DefaultValue
                            ' Entries of -101 are skipped. -103 takes the current user's manager
                            ' and -102 the current user, each left unfilled when there is no
                            ' current user. 0 is skipped, and any other id is used with its own
                            ' name.
                            If user.Id = -101 Then
                                ' В xaml используется -111 -110
                                ' В Part.Part используется 109 Person 108 Company
                                Continue For
                            End If
                            Dim up As Part.UserPart = Part.UserPart.Create(provider)
                            Select Case user.Id
                                Case -103  ' Управляющий  
                                    If provider.CurrentUser Is Nothing Then
                                        Exit Select
                                    End If

                                    up.PartRecordId = provider.CurrentUser.ManagerId
                                    up.DisplayName = provider.CurrentUser.ManagerName
                                Case -102  ' Текущий пользователь

                                    If provider.CurrentUser Is Nothing Then
                                        Exit Select
                                    End If

                                    up.PartRecordId = provider.CurrentUser.UserId
                                    up.DisplayName = provider.CurrentUser.UserName
                                Case 0
                                    Continue For
                                Case Else
                                    Dim user1 As XamlControl.PickerDefaultValue = user
                                    up.PartRecordId = user1.Id
                                    up.DisplayName = user1.Name
                            End Select

                            up.PartTableId = Enums.TableId.Personel_TableId
                            up.TableId = Enums.TableId.Case_TableId
                            ' A user part is kept only when the picker's alias is in the field
                            ' dictionary and a non-zero record id was set, so a missing current
                            ' user or manager drops the entry. The picker's Field is filled from
                            ' the dictionary along the way.
                            If customFields.ContainsKey(DirectCast(ctrl, UserPicker).BaseFieldAlias) Then
                                DirectCast(ctrl, UserPicker).Field = customFields(DirectCast(ctrl, UserPicker).BaseFieldAlias)
                                up.FormFieldId = DirectCast(ctrl, UserPicker).Field.FieldId
                                up.FieldName = DirectCast(ctrl, UserPicker).Field.Name
                                up.FieldLabel = DirectCast(ctrl, UserPicker).Field.Label
                                If up.PartRecordId <> 0 Then
                                    AddPartToParts(up, file.PartList)
                                End If
                            End If


                        Next
                    End If

                    If ctrl.FieldType = Enums.Designer.BaseFieldType.PartPicker Then
                        For Each pickerValue As Designer.XamlControl.PickerDefaultValue In DirectCast(ctrl, PartPicker).DefaultValue
                            If pickerValue.Id = -101 Then
                                ' В xaml используется -111 -110
                                ' В Part.Part используется 109 Person 108 Company
                                Continue For
                            End If

                            ' Contacts from Journal_TableId become person parts and those from
                            ' Company_TableId company parts; other table ids add nothing. Here the
                            ' dictionary is indexed directly, so the alias must be present. IconId
                            ' is copied into AlteredByUser.
                            If pickerValue.TableId = Enums.TableId.Journal_TableId Then
                                Dim pp As Part.PersonPart = Part.PersonPart.Create(provider)
                                pp.PartRecordId = pickerValue.Id
                                pp.PartTableId = Enums.TableId.Journal_TableId
                                pp.DisplayName = pickerValue.Name
                                pp.TableId = Enums.TableId.Case_TableId

                                DirectCast(ctrl, PartPicker).Field = customFields(DirectCast(ctrl, PartPicker).BaseFieldAlias)
                                pp.FormFieldId = DirectCast(ctrl, PartPicker).Field.FieldId
                                pp.FieldName = DirectCast(ctrl, PartPicker).Field.Name
                                pp.FieldLabel = DirectCast(ctrl, PartPicker).Field.Label
                                pp.AlteredByUser = pickerValue.IconId

                                AddPartToParts(pp, file.PartList)
                            ElseIf pickerValue.TableId = Enums.TableId.Company_TableId Then
                                Dim pp As Part.CompanyPart = Part.CompanyPart.Create(provider)
                                pp.PartRecordId = pickerValue.Id
                                pp.PartTableId = Enums.TableId.Company_TableId
                                pp.DisplayName = pickerValue.Name
                                pp.TableId = Enums.TableId.Case_TableId

                                DirectCast(ctrl, PartPicker).Field = customFields(DirectCast(ctrl, PartPicker).BaseFieldAlias)
                                pp.FormFieldId = DirectCast(ctrl, PartPicker).Field.FieldId
                                pp.FieldName = DirectCast(ctrl, PartPicker).Field.Name
                                pp.FieldLabel = DirectCast(ctrl, PartPicker).Field.Label
                                pp.AlteredByUser = pickerValue.IconId

                                AddPartToParts(pp, file.PartList)
                            End If
                        Next
                    End If

                    If ctrl.FieldType = Enums.Designer.BaseFieldType.UserGroupPicker Then
                        For Each agroup As Designer.XamlControl.PickerDefaultValue In DirectCast(ctrl, GroupPicker).DefaultValue
                            If agroup.Id = -101 Then
                                ' В xaml используется -111 -110
                                ' В Part.Part используется 109 Person 108 Company
                                Continue For
                            End If

                            ' Each group becomes a group part on Groups_TableId, keeping whether
                            ' the default was a local group.
                            Dim gp As Part.GroupPart = Part.GroupPart.Create(provider)
                            gp.PartRecordId = agroup.Id
                            gp.PartTableId = Enums.TableId.Groups_TableId
                            gp.DisplayName = agroup.Name
                            gp.TableId = Enums.TableId.Case_TableId

                            DirectCast(ctrl, GroupPicker).Field = customFields(DirectCast(ctrl, GroupPicker).BaseFieldAlias)
                            gp.FormFieldId = DirectCast(ctrl, GroupPicker).Field.FieldId
                            gp.FieldName = DirectCast(ctrl, GroupPicker).Field.Name
                            gp.FieldLabel = DirectCast(ctrl, GroupPicker).Field.Label
                            gp.Local = agroup.IsLocalGroup

                            AddPartToParts(gp, file.PartList)


                        Next
                    End If
                Next
            Next

            customDataWriter.Write("</customdata>")

            ' Assigned through ICustomData, which this class implements with its own CustomData
            ' property.
            DirectCast(file, Interfaces.Designer.ICustomData).CustomData = customDataWriter.ToString

        End Sub

        ''' <summary>
        ''' Do default value, part, adress
        ''' Default value is active
        ''' Блок обработки найдентификации для котетекстного меню при создании дела находится в CreateCustomDataAndParts
        ''' </summary>
        ''' <param name="file">Файл для добавления в него данных. Изменено это значение. ПОЭТОМУ ССЫЛКА</param>
        ''' <remarks></remarks>
        Public Overloads Shared Sub CreateCustomDataAndParts(ByVal provider As GartaNia.Fundamentals.Model.Provider, formKind As Enums.Designer.FormKind, ByRef file As GartaNia.Fundamentals.Model.File)
            ' Same as the main overload, with no extra custom data.
            CreateCustomDataAndParts(provider, file, String.Empty, formKind)
        End Sub

        Public Overloads Function SaveStatus(ByVal newStatus As Integer, Optional ByVal callerSource As Enums.CallerSource = Enums.CallerSource.General) As Boolean


            ' провайдер произведет все проверки и изменения в БД
            Return Provider.File.SaveStatus(Id, newStatus, callerSource)

        End Function
        Public Overloads Shared Function SaveStatus(ByVal provider As GartaNia.Fundamentals.Model.Provider, fileIds As String, ByVal newStatusId As Integer, Optional ByVal callerSource As Enums.CallerSource = Enums.CallerSource.General) As GartaNiaDictionary(Of Integer, String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")

            Else
                Return provider.File.SaveStatus(fileIds, newStatusId, callerSource)

            End If
        End Function


        ''' <summary>
        ''' Попробовать найти дело по наименованию и внутреннему номеру в текущей структуре
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="parentId"></param>
        ''' <param name="parentType"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function TryFindFileByName(provider As GartaNia.Fundamentals.Model.Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType, ByVal name As String) As Model.File
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.File.TryFindFileByName(parentId, parentType, name)
        End Function

        Public Overloads Shared Function RestoreFromAutomaticDiscardingRecycleBin(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal fileId As Integer, Optional ByVal parentId As Integer = 0, Optional ByVal parentType As Enums.NodeType = Enums.NodeType.Root) As Boolean
            '  move a record from automatic recycle bin to general archive
            If provider Is Nothing Then

                Throw New ArgumentNullException("provider")
            End If
            Return provider.File.RestoreFromAutomaticDiscardingRecycleBin(fileId, parentId, parentType)
        End Function

        Public Shared Sub UpdateJournalDate(provider As GartaNia.Fundamentals.Model.Provider, ByVal fileId As Integer)
            If provider Is Nothing Then

                Throw New ArgumentNullException("provider")
            Else
                provider.File.UpdateJournalDate(fileId)
            End If
        End Sub

        Public Shared Sub UpdateIdentityFromPart(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal fileId As Integer, ByVal part As GartaNia.Fundamentals.Model.Part.Part)
            ' Acts only on lead parts from Company_TableId or Journal_TableId; a missing provider
            ' or file id 0 returns quietly, and part must not be Nothing. A company part sets
            ' identity CVR from the company's CVR, and a journal part sets CPR from
            ' Contact.LoadCpr. Each branch reloads the file with parts off and saves it with
            ' parts, taxonomy and keywords off, so other File instances in memory are neither
            ' included nor refreshed.
            If provider Is Nothing OrElse fileId = 0 Then Return
            If (part.PartTableId = Enums.TableId.Company_TableId OrElse part.PartTableId = Enums.TableId.Journal_TableId) Then
                If part.FormFieldId = Enums.Designer.BuiltInField.Lead Then
                    If part.PartTableId = Enums.TableId.Company_TableId Then
                        Dim company As Model.AddressBook.Company = Model.AddressBook.Contact.LoadById(provider, part.PartRecordId, False, False)

                        Dim targetFile As File = File.LoadById(provider, fileId, False, False, True, True, False, False)
                        If (targetFile IsNot Nothing AndAlso company IsNot Nothing) Then
                            targetFile.IdentityType = Enums.Identity.IdentityType.CVR
                            targetFile.IdentityValue = company.CVR
                            targetFile.Save(False, False, False)
                        End If

                    End If
                    If part.PartTableId = Enums.TableId.Journal_TableId Then
                        Dim targetFile As File = File.LoadById(provider, fileId, False, False, True, True, False, False)
                        If (targetFile IsNot Nothing) Then

                            targetFile.IdentityType = Enums.Identity.IdentityType.CPR
                            targetFile.IdentityValue = Global.GartaNia.Fundamentals.Model.AddressBook.Contact.LoadCpr(provider, part.PartRecordId, True)
                            targetFile.Save(False, False, False)

                        End If
                    End If
                End If
            End If
        End Sub
        Public Overloads Shared Function LoadByIdentity(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal identity As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.File)
            ' There is no provider check here, so a Nothing provider fails with
            ' NullReferenceException.
            Return provider.File.LoadByIdentity(identity)

        End Function
        ''' <summary>
        ''' 1. Ответственный добавлен ->Дело Разрешено
        ''' 2. Событие пользовательский -> Файл -> Сотрудник
        ''' 3. ПОЛЬЗОВАТЕЛЬ=Ответственный(Файл)
        ''' Только для пользователя, который работает в системе
        ''' </summary>
        Public Function IsResponsible(ByVal userId As Integer) As Boolean
            ' True when PartList, loaded on demand, has a part with field name "Responsible" on
            ' Personel_TableId and File_TableId whose PartRecordId equals userId. Unlike the
            ' obsolete Responsible property, it does not cast the part, so any part type can
            ' match.
            If (PartList Is Nothing OrElse PartList.Count = 0) Then
                Return False
            End If
            For Each _part As Part.Part In PartList
                If (_part.FieldName = File.RESPONSIBLE_FIELDNAME AndAlso
                    _part.PartTableId = Enums.TableId.Personel_TableId AndAlso
                    _part.TableId = Enums.TableId.File_TableId AndAlso
                    _part.PartRecordId = userId) Then
                    Return True
                End If
            Next
            Return False
        End Function


        'Проверка на существоавние отношения между Делом и Тасками  Pac (Заметками)
        ''' <param name="provider"></param>
        ''' <param name="fileId">Идентификатор дела</param>
        ''' <param name="noteId">Идентификатор таска (заметки)</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function SavePACFileToNoteRelation(provider As Provider, ByVal fileId As Integer, noteId As Integer, ByVal publicAccessStatus As Integer) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.File.SavePACFileToNoteRelation(fileId, noteId, publicAccessStatus)
            End If
        End Function

        Public Overloads Shared Function DeletePACFileToNoteRelation(provider As Provider, ByVal fileId As Integer, noteId As Integer) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.File.DeletePACFileToNoteRelation(fileId, noteId)
            End If
        End Function

        'Сохраняем отношения между делом и подразумеваемыми идентификаторами таск-заметок (массовое сохранение)
        Public Overloads Shared Function SavePACFileToNoteRelationByIdString(provider As Provider, ByVal fileId As Integer, ByVal noteString As String, ByVal publicAccessStatus As Integer) As Boolean
            ' An empty note string returns False before the provider is checked. The delete
            ' counterpart below follows the same rule.
            If String.IsNullOrEmpty(noteString) Then
                Return False
            End If

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.File.SavePACFileToNoteRelationByIdString(fileId, noteString, publicAccessStatus)
            End If
        End Function

        Public Overloads Shared Function DeletePACFileToNoteRelationByIdString(provider As Provider, ByVal fileId As Integer, ByVal noteString As String) As Boolean
            If String.IsNullOrEmpty(noteString) Then
                Return False
            End If

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.File.DeletePACFileToNoteRelationByIdString(fileId, noteString)
            End If
        End Function

        'Получаем идентификаторы таск-заметок связанных с определенным файлом
        Public Overloads Shared Function LoadNoteIdByPACFileId(provider As Provider, ByVal fileId As Integer) As GartaNiaObjectList(Of Note)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.File.LoadNoteIdByPACFileId(fileId)
            End If
        End Function

        Public Overloads Shared Function PacToZip(provider As Provider, ByVal fileId As Integer) As String
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.File.PacToZip(fileId)
            End If
        End Function

        Public Overloads Shared Sub Lock(provider As Provider, ByVal fileId As Integer)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            Else
                ' Only the provider is told. The Locked flag of File objects already in memory
                ' stays as it was, and the same holds for Unlock and Discard.
                provider.File.Lock(fileId)
            End If
        End Sub

        Public Overloads Shared Sub Unlock(provider As Provider, ByVal fileId As Integer)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            Else
                provider.File.Unlock(fileId)
            End If
        End Sub

        Public Overloads Shared Sub Discard(provider As Provider, ByVal fileId As Integer)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            Else
                provider.File.Discard(fileId)
            End If
        End Sub

        ''' <summary>
        ''' Получение Дела по паре аргументов: SynchronizeSource И Id
        ''' </summary>
        Public Overloads Shared Function LoadBySynchronizeSourceAndId(provider As GartaNia.Fundamentals.Model.Provider, synchronizeSource As Integer, ByVal synchronizeId As String, Optional logViewProperties As Boolean = True) As File
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            Else
                Return provider.File.LoadBySynchronizeIdAndSource(synchronizeSource, synchronizeId, logViewProperties)
            End If
        End Function


        ''' <summary>
        ''' The single string goes in as the exception's parameter name and carries the calling
        ''' method's name.
        ''' </summary>
        Private Shared Sub CheckProvider(provider As Provider, nameOfMethod As String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
            End If
        End Sub

        Public Shadows Function Clone() As File
            ' Shadows only narrows the return type. The copy itself is whatever
            ' GartaNiaObject.Clone makes.
            Return DirectCast(MyBase.Clone(), File)
        End Function

        ''' <summary>
        ''' Picks the merge target in MergeXMLElementToFile: CustomInfo for the CustomData document,
        ''' SystemInfo for the file element, where attributes are accepted as well.
        ''' </summary>
        Private Enum TypeXMLInfo As Integer
            CustomInfo = 0
            SystemInfo = 1
        End Enum

    End Class

End Namespace
