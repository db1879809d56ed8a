' Holds the abstract base for explorer tree nodes: identity, parent, display state, ordering, XML
' round-tripping and column view resolution. Tree loading and moving are shared wrappers that
' check the provider and pass the call on to provider.NodeBase. The ColumnView getter resolves a
' view id from a per-user relation, the node's own record or a setting. It then keeps that id in
' _ColumnView until the setter or UpdateColumnView resets it. ToXml and FromXml must stay in step,
' because an attribute left out on write leaves the property default on read.
Imports CommonClasses
Imports CommonClasses.DnXmlDocument
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.NodeType
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Models.Treeview
Imports GartaNia.Fundamentals.PseudoTuples

Namespace Model.Nodes

#Disable Warning MF029 ' one providered class
    <System.Diagnostics.DebuggerDisplay("Name-{Name}; Id-{Id}; NodeType-{NodeType}; Parent-{Parent}; ParentNodeType-{ParentNodeType}; IsShortcut-{IsShortcut}")>
    Partial Public MustInherit Class NodeBase
#Enable Warning MF029 ' one providered class
        Inherits GartaNiaObject
        Implements IComparable, ICloneable

        ' Called once a loaded node's id, parent and permission fields are filled. The node
        ' types of this model hold no Active Directory group of their own, so there is nothing to
        ' set here; a node type that holds one overrides this.
        Public Overridable Sub SetADGroup()
        End Sub


        ''' <summary>
        ''' Each concrete node type supplies its own image; the base class gives no default, so
        ''' every derived class has to implement it.
        ''' </summary>
        MustOverride ReadOnly Property Image() As Images

        ''' <summary>
        ''' AttachAsDNOAllowed checks a node's NodeType against this list, not its runtime class.
        ''' The shortcut types pass only because they are listed here themselves. The field is
        ''' ReadOnly but the array elements can still be assigned, and since the array is shared, a
        ''' change to it affects every node at once.
        ''' </summary>
        Public Shared ReadOnly AllowedToAttachAsDNO() As NodeType = {NodeType.Document, NodeType.OU, NodeType.OUFolder, NodeType.File, NodeType.FileFolder, NodeType.FileShortCut, NodeType.DocumentShortcut}

        ''' <summary>
        ''' The base node keeps no state of its own to fetch again, so the override is empty; a
        ''' derived type can override it once more.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

        ''' <summary>
        ''' Builds a one-line description in the form 'Name - X; Id - 12; NodeType - File; Parent -
        ''' 3; ParentNodeType - OU; '. The TreeNodeFont getter puts this text into the message it
        ''' logs when the stored font string cannot be parsed.
        ''' </summary>
        Public Function NodeBaseToDebugString() As String
            Dim ret As New System.Text.StringBuilder()
            ret.Append(String.Format("Name - {0}; ", Name))
            ret.Append(String.Format("Id - {0}; ", Id))
            ret.Append(String.Format("NodeType - {0}; ", NodeType))
            ret.Append(String.Format("Parent - {0}; ", Parent))
            ret.Append(String.Format("ParentNodeType - {0}; ", ParentNodeType))
            Return ret.ToString()
        End Function

        ''' <summary>
        ''' Stays NodeKind.None unless set. ToXml writes nodeKind only for other values, and FromXml
        ''' reads it only when the attribute is present, so None survives a round trip by being left
        ''' out.
        ''' </summary>
        Property NodeKind() As NodeKind = NodeKind.None
        Property Index() As Integer
        ''' <summary>
        ''' Together with NodeType, Id identifies the node in IsEqualNodeTypeAndId, the = and
        ''' &lt;&gt; operators and CompareTo. It is also the record id that ColumnView uses when it
        ''' loads the node's own record and its user view relation.
        ''' </summary>
        Property Id() As Integer
        Overridable Property Name() As String

        Private _MobileImage As Images
        Overridable ReadOnly Property MobileImage() As Images
            Get
                Return _MobileImage
            End Get
        End Property
        Property ForMobileApi() As Boolean = False

        Property NodeType() As NodeType
        ''' <summary>
        ''' Parent id and parent type come from the loader or from the XML. When ParentNodeType is
        ''' DocumentShortcut, Parent holds the shortcut's id, which
        ''' ParentParentForParentAsDocumentShortcut follows to the shortcut's target node.
        ''' </summary>
        Property Parent() As Integer
        Property ParentNodeType() As NodeType


        ''' <summary>
        ''' We should not loose what was given as parent if it will be changed in ParentForParentAsShortcut
        ''' </summary>
        ''' <remarks>
        ''' Can be used to context help
        ''' If used global node for getting, we should store parent type from backend or from client, depends from needs
        ''' Changes from client: ParentNodeType for client, RealParentType for parent of DNO from local roots
        ''' If real parent node created only for getting address book with corresponding RootNodeType as realParentType
        ''' </remarks>
        Property RealParentType As NodeType = NodeType.Unknown

        ''' <summary>
        ''' Zero means unset. ToXml writes realParentId only when it is non-zero, and realParentType
        ''' only when it is not Unknown, so both keep their defaults after a round trip while unset.
        ''' </summary>
        Property RealParentId As Integer = 0

        Public Property ToolTip As String = ""
        ''' <summary>
        ''' HasImage and IsNeedLoadTreeLevel default to True, so ToXml writes them only when they
        ''' are False. Every other flag in this group defaults to False and is written only when
        ''' True. FromXml sets each flag only when its attribute is present, which keeps the default
        ''' otherwise.
        ''' </summary>
        Property HasImage As Boolean = True
        ''' <summary>
        ''' When False, GetNodes returns the in-memory ChildNodes instead of loading the tree level
        ''' through the provider on every call.
        ''' </summary>
        Property IsNeedLoadTreeLevel As Boolean = True
        Property IsOverrideColor As Boolean = False
        ''' <summary>
        ''' An unset Color gives ToArgb 0, so ToXml leaves it out. Any colour whose ARGB value is 0
        ''' is left out the same way and comes back from FromXml as the unset default.
        ''' </summary>
        Property Color As System.Drawing.Color
        Property HasSpecialOutlookColor As Boolean = False
        Property Bold As Boolean = False

        Property IsOverrideVisible As Boolean = False
        Property IsOverrideExpanded As Boolean = False

        Property Visible As Boolean = False
        Property Expanded As Boolean = False

        Property HasChildren As Boolean = False
        Property Disabled As Boolean = False
        ''' <summary>
        ''' Date.MinValue marks a node that has no last-used date; only other values are written to
        ''' the lastUsed attribute.
        ''' </summary>
        Property LastUsed As Date = Date.MinValue


        ' по свойству Order определяется порядок вывода элементов в проводнике
        Private ReadOnly Property Order() As Integer
            Get
                Dim ret As Integer
                ' Ranks node types for SortValue: OU 1, OUFolder 2, FileFolder 3, File and
                ' FileShortCut 4, FormFolder 5, Document and DocumentShortcut 6. Any other type
                ' falls through with ret still at 0, so it sorts ahead of OU nodes.
                Select Case NodeType
                    Case NodeType.OU
                        ret = 1
                    Case NodeType.OUFolder
                        ret = 2
                    Case NodeType.File, NodeType.FileShortCut
                        ret = 4
                    Case NodeType.FileFolder
                        ret = 3
                    Case NodeType.FormFolder
                        ret = 5
                    Case NodeType.Document, NodeType.DocumentShortcut
                        ret = 6
                End Select
                Return ret
            End Get
        End Property

        Public ReadOnly Property SortValue() As String
            'сортировка ужена для отображения папок , так как в таблицах базы данных порядок следования и 
            'нименование не установлены для всех заполнены
            Get
                Dim Res As String
                ' Builds a key that is compared as text. OU nodes get their Sorting number, padded
                ' to five digits, between the rank and the name: rank 1, Sorting 7 and name Sales
                ' give '1|00007|Sales', which sorts before Sorting 12 ('1|00012|...'). Other nodes
                ' get only the rank and the name; a file named Alpha gives '4|Alpha'. The padding
                ' keeps text order equal to number order for Sorting values from 0 to 99999.
                If NodeType = NodeType.OU Then
                    Res = Order.ToString & "|" & Sorting.ToString.PadLeft(5, "0"c) & "|" & Name

                Else
                    Res = Order.ToString & "|" & Name
                End If
                Return Res
            End Get
        End Property

        Private _ChildNodes As GartaNiaObjectList(Of NodeBase)
        Property ChildNodes() As GartaNiaObjectList(Of NodeBase)
            Get
                ' Creates the list on the first read, and again after the setter has stored
                ' Nothing, so every reader gets a list. ToXml and Debug_GetInfoForAdvTree
                ' therefore always see a non-null ChildNodes.
                If _ChildNodes Is Nothing Then
                    _ChildNodes = New GartaNiaObjectList(Of NodeBase)
                End If
                Return _ChildNodes
            End Get
            Set(ByVal Value As GartaNiaObjectList(Of NodeBase))
                _ChildNodes = Value
            End Set
        End Property

        Property AutoExpand As Boolean = False

        Property Description As String = ""
        Property Path As String = ""
        ''' <summary>
        ''' Raw XML text behind the TreeNodeFont property. This string is what ToXml and FromXml
        ''' carry, and the TreeNodeFont getter parses it again on every read.
        ''' </summary>
        Property TreeNodeFontString As String = ""

        Property TreeNodeFont As TreeNodeFont
            Get
                Dim Ret As TreeNodeFont

                ' Every read builds a new TreeNodeFont. An empty string yields a default font for
                ' the provider; otherwise FromXmlString parses the stored text. If parsing fails,
                ' the failure is logged with NodeBaseToDebugString and the bad value, and the
                ' getter still returns a default font instead of throwing.
                If String.IsNullOrEmpty(_TreeNodeFontString) Then
                    Ret = New TreeNodeFont(MyBase.Provider)
                Else
                    Try
                        Ret = TreeNodeFont.FromXmlString(MyBase.Provider, _TreeNodeFontString)
                    Catch ex As Exception
                        ' The logging has its own Try, so a failure while logging cannot escape
                        ' the getter; the default font below is still returned.
                        Try
                            Dim StrExceptionText As String = "Wrong string in property TreeNodeFont for node " & NodeBaseToDebugString() & vbCrLf
                            If String.IsNullOrEmpty(_TreeNodeFontString) Then
                                StrExceptionText &= " is empty"
                            Else
                                StrExceptionText &= String.Format("Value is: {0}", _TreeNodeFontString)
                            End If
                            StrExceptionText &= vbCrLf & ex.ToString
                            Log.LogException.LogFromClient(MyBase.Provider, StrExceptionText, True)
                        Catch ex_1 As Exception
                            ' else nobody will wee this exception
                        End Try
                        Ret = New TreeNodeFont(MyBase.Provider)
                    End Try
                End If
                Return Ret
            End Get
            Set(ByVal value As TreeNodeFont)
                ' Only the serialised form is stored. Because the getter builds a new object on
                ' each read, changing a font object obtained from the getter does not change the
                ' node until that object is assigned back.
                _TreeNodeFontString = value.ToXmlString()
            End Set
        End Property

        ''' <summary>
        ''' Both this property and TypeNamePlural return the same fixed placeholder text at this
        ''' level; a real type name comes only from an override.
        ''' </summary>
        Overridable ReadOnly Property TypeNameSingle() As String
            Get
                Return "XYZ says: override in derived class"
            End Get
        End Property

        Overridable ReadOnly Property TypeNamePlural() As String
            Get
                Return "XYZ says: override in derived class"
            End Get
        End Property

        ''' <summary>
        ''' Shows extended node type: separates non shortcuts and shortcuts
        ''' </summary>
        Overridable ReadOnly Property ExtendedNodeType() As NodeType
            Get
                ' The base simply returns NodeType. ColumnView passes this value as the node type
                ' for the user view relation lookup, so an override changes which relation record
                ' is found.
                Return NodeType
            End Get
        End Property

        ''' <summary>
        ''' Lets the column view lookup for OU, OUFolder, File, FileShortCut and FileFolder nodes
        ''' run with any non-null provider. Without it, only a web service provider starts that
        ''' lookup, and other providers get the stored _ColumnView back unchanged.
        ''' </summary>
        Property UseDefaultProviderToGetColumnView As Boolean

        ''' <summary>
        ''' Set to True by the ExplorerViewUserRelation setter and back to False by
        ''' ClearExplorerViewUserRelationCache. The ColumnView getter clears both at the start of
        ''' every read.
        ''' </summary>
        Private _ExplorerViewUserRelationCacheFilled As Boolean
        ''' <summary>
        ''' Cache the explorer view id for clicking several times on one node (OLE-19178)
        ''' </summary>
        Property ExplorerViewUserRelationCacheFilled As Boolean
            Get
                Return _ExplorerViewUserRelationCacheFilled
            End Get
            Private Set(ByVal value As Boolean)
                _ExplorerViewUserRelationCacheFilled = value
            End Set
        End Property

        Private _ExplorerViewUserRelation As ExplorerViewUserRelation
        Property ExplorerViewUserRelation As ExplorerViewUserRelation
            Get
                Return _ExplorerViewUserRelation
            End Get
            Private Set(ByVal value As ExplorerViewUserRelation)
                _ExplorerViewUserRelation = value
                ' Any assignment, even of Nothing, marks the cache as filled. That is why
                ' ClearExplorerViewUserRelationCache resets the flag after it assigns Nothing.
                ExplorerViewUserRelationCacheFilled = True
            End Set
        End Property
        ''' <summary>
        ''' -1 means no column view has been resolved yet. The ColumnView getter runs its lookups
        ''' only while _ColumnView holds this value, or 0 for a ContactTypeItemNode.
        ''' UpdateColumnView puts -1 back to force a new lookup, and ToXml leaves columnView out
        ''' when the getter returns -1.
        ''' </summary>
        Private Const NO_RELATION_USER_VIEW_IN_DB As Integer = -1

        Private _ColumnView As Integer = -1
        Property ColumnView As Integer
            Get
                Dim ret As Integer
                ' Clearing first means ExplorerViewUserRelation only reflects a lookup made during
                ' this read. When the stored value is returned at once, the relation stays
                ' Nothing.
                ClearExplorerViewUserRelationCache()

                ' Lookups run only for the unresolved value -1, or for 0 on a ContactTypeItemNode;
                ' any other stored value is returned at once. A ContactTypeItemNode stores 0 when
                ' nothing is found, so it repeats the whole lookup on every read. Other node types
                ' keep 0 once it has been stored.
                If _ColumnView = NO_RELATION_USER_VIEW_IN_DB OrElse (_ColumnView = 0 And NodeType = NodeType.ContactTypeItemNode) Then 'Performance if the id is not stored
                    ' These five types resolve through the user relation, then the node's own
                    ' record, then a setting. All other types go to the contact type and address
                    ' book branch further down.
                    If NodeType = NodeType.OU OrElse NodeType = NodeType.OUFolder OrElse NodeType = NodeType.File OrElse NodeType = NodeType.FileShortCut OrElse NodeType = NodeType.FileFolder Then
                        ' With no web service provider, and no UseDefaultProviderToGetColumnView
                        ' with a provider, the lookup is skipped and the stored value, still -1
                        ' here, is returned. Nothing is stored, so a later read with a suitable
                        ' provider can still resolve the view.
                        If TypeOf Me.Provider Is Providers.WebService.Provider OrElse (UseDefaultProviderToGetColumnView AndAlso Provider IsNot Nothing) Then
                            ''OLE-15812 - new view id for File, file Shortcut
                            Dim ty = ExtendedNodeType
                            If ty = NodeType.FileShortCut Then ty = NodeType.FileShortCut
                            ''
                            Dim permissionProvider As Provider = DirectCast(Me.Provider.Clone, Provider)
                            Dim relationProvider As Provider = Nothing
                            ' The permission check and the relation lookup each use their own
                            ' clone of the provider. The Finally disposes whichever clones were
                            ' made, even when a call throws. The relation is looked up only when
                            ' the current user holds Explorer_ChangeColumnsManually; otherwise it
                            ' stays Nothing and the lookup moves on to the node's record.
                            Try
                                If (Permission.AdministrativeFunction.HasPermission(permissionProvider, Me.Provider.UserId, [Function].Explorer_ChangeColumnsManually)) Then
                                    relationProvider = DirectCast(Me.Provider.Clone, Provider)
                                    ' The relation is looked up under ty, the extended node type.
                                    ' The user id comes from CurrentUser, while the permission
                                    ' check above uses Provider.UserId.
                                    ExplorerViewUserRelation = GetRelationForUserAndNode(relationProvider, Me.Provider.CurrentUser.UserId, Me.Id, ty)
                                End If
                            Finally
                                If permissionProvider IsNot Nothing Then permissionProvider.Dispose()
                                If relationProvider IsNot Nothing Then relationProvider.Dispose()
                            End Try
                            ' A relation counts only if it names a positive view id that
                            ' CheckColumnView accepts for this node type. A view that does not
                            ' allow this type is ignored, and the search goes on.
                            If Not ExplorerViewUserRelation Is Nothing AndAlso ExplorerViewUserRelation.ExplorerViewId > 0 AndAlso CheckColumnView(ExplorerViewUserRelation.ExplorerViewId) Then
                                _ColumnView = ExplorerViewUserRelation.ExplorerViewId
                                ret = ExplorerViewUserRelation.ExplorerViewId
                                Return ret
                            Else
                                ''OLE-15759 - new view for OUfolder
                                Dim modelFile As Model.File
                                Dim modelFileFolder As Model.FileFolder = Nothing
                                Dim settingValue As Setting.Value
                                Dim modelOU As OrganizationalUnit
                                Dim modelOUFolder As Model.OUFolder
                                ''''''''''

                                If NodeType = NodeType.File Then
                                    ' File, FileFolder, OU and OUFolder each load their own record
                                    ' next. The ColumnView stored there is used when it is
                                    ' positive and allowed for the type. FileShortCut has no
                                    ' record step and goes straight to the settings below.
                                    modelFile = Model.File.LoadById(Provider, Id, False, False, True, True, False, False)
                                    If Not modelFile Is Nothing Then
                                        If modelFile.ColumnView > 0 AndAlso CheckColumnView(modelFile.ColumnView) Then
                                            _ColumnView = modelFile.ColumnView
                                            ret = _ColumnView
                                            Return ret
                                        End If
                                    End If
                                End If

                                If NodeType = NodeType.FileFolder Then
                                    ' The loaded folder is kept on the node through
                                    ' ModelFileFolder even when its view cannot be used, because
                                    ' the setting choice below needs its FolderType to tell email
                                    ' folders from other folders. The DirectCast needs the object
                                    ' to be a FileFolder whenever NodeType is FileFolder.
                                    modelFileFolder = Model.FileFolder.LoadById(Provider, Id, False, 180)
                                    If Not modelFileFolder Is Nothing Then
                                        DirectCast(Me, FileFolder).ModelFileFolder = modelFileFolder
                                        If modelFileFolder.ColumnView > 0 AndAlso CheckColumnView(modelFileFolder.ColumnView) Then
                                            _ColumnView = modelFileFolder.ColumnView
                                            ret = _ColumnView
                                            Return ret
                                        End If
                                    End If
                                End If

                                If NodeType = NodeType.OU Then
                                    modelOU = OrganizationalUnit.LoadById(Provider, Id, False)
                                    If Not modelOU Is Nothing Then
                                        If modelOU.ColumnView > 0 AndAlso CheckColumnView(modelOU.ColumnView) Then
                                            _ColumnView = modelOU.ColumnView
                                            ret = _ColumnView
                                            Return ret
                                        End If
                                    End If
                                End If

                                If NodeType = NodeType.OUFolder Then
                                    modelOUFolder = Model.OUFolder.LoadById(Provider, Id, False)
                                    If Not modelOUFolder Is Nothing Then
                                        If modelOUFolder.ColumnView > 0 AndAlso CheckColumnView(modelOUFolder.ColumnView) Then
                                            _ColumnView = modelOUFolder.ColumnView
                                            ret = _ColumnView
                                            Return ret
                                        End If
                                    End If
                                End If

                                ' Falls back to one setting per type. OU, OUFolder and File each
                                ' have their own setting, and FileShortCut shares the File
                                ' setting. A FileFolder whose loaded record is an email folder
                                ' uses the email folder setting; every other folder uses the
                                ' general folder setting. Any other type stores and returns 0.
                                If NodeType = NodeType.OU Then
                                    settingValue = Setting.Value.GetValueNew(Provider, Setting.SettingEnum.OUVW_COLUMNS)
                                ElseIf NodeType = NodeType.OUFolder Then
                                    settingValue = Setting.Value.GetValueNew(Provider, Setting.SettingEnum.OUFLDRVW_COLUMNS)
                                ElseIf NodeType = NodeType.File Then
                                    settingValue = Setting.Value.GetValueNew(Provider, Setting.SettingEnum.FILEVW_COLUMNS)
                                ElseIf NodeType = NodeType.FileShortCut Then
                                    settingValue = Setting.Value.GetValueNew(Provider, Setting.SettingEnum.FILEVW_COLUMNS)
                                ElseIf NodeType = NodeType.MailListTypeNode Then
                                    settingValue = Setting.Value.GetValueNew(Provider, Setting.SettingEnum.MAILLISTVW_COLUMNS)
                                ElseIf NodeType = NodeType.FileFolder Then
                                    If modelFileFolder IsNot Nothing AndAlso modelFileFolder.FolderType = Model.FileFolder.FolderTypes.Email Then
                                        settingValue = Setting.Value.GetValueNew(Provider, Setting.SettingEnum.FileFolder_Emails_ColumnView)
                                    Else
                                        settingValue = Setting.Value.GetValueNew(Provider, Setting.SettingEnum.FLDRVW_COLUMNS)
                                    End If
                                Else
                                    _ColumnView = 0
                                    ret = 0
                                    Return ret
                                End If

                                Dim bSearchAdminSetting As Boolean = False

                                ' The user level value is read first; a user value of 14, for
                                ' example, is stored and returned. A user value of 0 or 10000
                                ' falls through to the admin level, whose value is stored and
                                ' returned as it is, without CheckColumnView. When the value is
                                ' not a user setting, 0 is stored.
                                If settingValue.IsUserSetting Then
                                    ' The setting value must be a GartaNiaObjectListValue(Of
                                    ' ExplorerView), or the DirectCast throws
                                    ' InvalidCastException. Its indexer yields the view id stored
                                    ' at the requested level.
                                    Dim viewId As Integer = DirectCast(settingValue, Setting.GartaNiaObjectListValue(Of ExplorerView))(Setting.TypeSetting.UserSetting, False)
                                    If viewId = 0 Or viewId = 10000 Then
                                        ' Switch to Admin setting value
                                        bSearchAdminSetting = True
                                    Else
                                        _ColumnView = viewId
                                        ret = viewId
                                        Return ret
                                    End If
                                End If

                                If bSearchAdminSetting Then
                                    Dim viewId As Integer = DirectCast(settingValue, Setting.GartaNiaObjectListValue(Of ExplorerView))(Setting.TypeSetting.AdminSetting, False)
                                    _ColumnView = viewId
                                    ret = viewId
                                    Return ret
                                End If

                                ' Reached when the setting is not a user setting. Storing 0 ends
                                ' lookups for these node types until UpdateColumnView or the
                                ' setter puts -1 back.
                                _ColumnView = 0
                                ret = _ColumnView
                                Return ret

                            End If
                        End If
                        ' Reached only when the provider test above failed, so this returns the
                        ' unresolved value without changing it.
                        ret = _ColumnView
                        Return ret
                    Else

                        ' Contact type item nodes resolve only with a web service provider; any
                        ' other provider gets the stored value, -1 or 0, back. The setting that
                        ' enables contact type columns must read Yes at user level. Otherwise the
                        ' getter jumps to NoColumnView and returns -1 without storing anything.
                        If NodeType = NodeType.ContactTypeItemNode Then
                            Dim webProvider = TryCast(Me.Provider, Providers.WebService.Provider)
                            If webProvider Is Nothing Then
                                ret = _ColumnView
                                Return ret
                            End If
                            If Not (DirectCast(Settings.AllSettings(Setting.SettingEnum.AB_USE_CONTACTTYPE_COLUMNS).Value, Setting.DropDownValueNew)(Setting.TypeSetting.UserSetting) = Setting.SettingDropDownItemNew.Yes) Then GoTo NoColumnView
                            ' Unlike the branch above, the permission check here uses the node's
                            ' own provider and the relation lookup uses the web provider directly.
                            ' No clones are made, so there is nothing to dispose. The relation is
                            ' looked up under the ContactTypeItemNode type.
                            If (Permission.AdministrativeFunction.HasPermission(Me.Provider, Me.Provider.UserId, [Function].Explorer_ChangeColumnsManually)) Then ExplorerViewUserRelation = GetRelationForUserAndNode(webProvider, webProvider.CurrentUser.UserId, Me.Id, NodeType.ContactTypeItemNode)
                            If Not ExplorerViewUserRelation Is Nothing AndAlso ExplorerViewUserRelation.ExplorerViewId > 0 AndAlso CheckColumnView(ExplorerViewUserRelation.ExplorerViewId) Then
                                _ColumnView = ExplorerViewUserRelation.ExplorerViewId
                                ret = ExplorerViewUserRelation.ExplorerViewId
                                Return ret
                            End If

                            Dim loadedContactType As AddressBook.ContactType
                            ' Next comes the contact type record itself. Its ColumnViewId is used
                            ' when it is positive and CheckColumnView confirms that it is an
                            ' address book view.
                            loadedContactType = AddressBook.ContactType.LoadById(Me.Provider, Me.Id)
                            If Not loadedContactType Is Nothing AndAlso loadedContactType.ColumnViewId > 0 AndAlso CheckColumnView(loadedContactType.ColumnViewId) Then
                                _ColumnView = loadedContactType.ColumnViewId
                                ret = _ColumnView
                                Return ret
                            End If

                            ' Last comes the address book search column setting, with the same
                            ' rule as in the branch above: a user value of 0 or 10000 defers to
                            ' the admin value, which is taken as it is.
                            Dim settingValue As Setting.Value = Setting.Value.GetValueNew(webProvider, Setting.SettingEnum.AB_SEARCH_COLUMNS)
                            Dim bSearchAdminSetting As Boolean = False


                            If settingValue.IsUserSetting Then
                                Dim viewId As Integer = DirectCast(settingValue, Setting.GartaNiaObjectListValue(Of ExplorerView))(Setting.TypeSetting.UserSetting, False)
                                If viewId = 0 Or viewId = 10000 Then
                                    ' Switch to Admin setting value
                                    bSearchAdminSetting = True
                                Else
                                    _ColumnView = viewId
                                    ret = viewId
                                    Return ret
                                End If
                            End If

                            If bSearchAdminSetting Then
                                Dim viewId As Integer = DirectCast(settingValue, Setting.GartaNiaObjectListValue(Of ExplorerView))(Setting.TypeSetting.AdminSetting, False)
                                _ColumnView = viewId
                                ret = viewId
                                Return ret
                            End If

                            ' Storing 0 does not end lookups for this node type, because the test
                            ' at the top of the getter runs them again whenever a
                            ' ContactTypeItemNode holds 0.
                            _ColumnView = 0
                            ret = _ColumnView
                            Return ret

                        End If

                        ' The all-contacts virtual node takes the column view of the first entry
                        ' in the user's most recently used address book search preferences. That
                        ' value is returned but not stored, so every read queries the preferences
                        ' again. A missing web provider, a setting other than Yes, or an empty
                        ' preference list leads to -1.
                        If TypeOf Me Is VirtualNode AndAlso DirectCast(Me, VirtualNode).VirtualNodeType = VirtualNodeType.AllContactsInAddressBook Then
                            Dim webProvider = TryCast(Me.Provider, Providers.WebService.Provider)
                            If webProvider Is Nothing Then GoTo NoColumnView
                            If Not (DirectCast(Settings.AllSettings(Setting.SettingEnum.AB_USE_CONTACTTYPE_COLUMNS).Value, Setting.DropDownValueNew)(Setting.TypeSetting.UserSetting) = Setting.SettingDropDownItemNew.Yes) Then GoTo NoColumnView
                            Dim MostRecentlyUsed = Preferences.AddressBookSearchUserPreferences.LoadByUserId(Me.Provider, webProvider.CurrentUser.UserId)
                            If Not MostRecentlyUsed Is Nothing AndAlso MostRecentlyUsed.Count > 0 Then
                                ret = MostRecentlyUsed(0).ColumnView
                                Return ret
                            End If
                        End If
                    End If
                Else
                    ret = _ColumnView
                    Return ret
                End If

' Common exit for the cases that find no view: -1 is returned, and _ColumnView is left as it was.
NoColumnView:
                Return -1
            End Get
            Set(ByVal Value As Integer)
                ' Assigning a value ends further lookups, unless the value is -1, or 0 on a
                ' contact type item node. Dropping the last loaded relation makes
                ' GetRelationForUserAndNode query the database next time instead of reusing its
                ' cached entry.
                _ColumnView = Value
                LastLoadedExplorerViewUserRelation = Nothing
            End Set
        End Property

        Property UserColumnView As Integer = 0

        Public ReadOnly Property IsDailyMailNode As Boolean
            Get
                Dim result As Boolean

                ' True only for a VirtualNode whose VirtualNodeType is DailyMailNode. AndAlso
                ' short-circuits, so the DirectCast never runs on other node classes.
                result = TypeOf Me Is VirtualNode AndAlso
                         DirectCast(Me, VirtualNode).VirtualNodeType = VirtualNodeType.DailyMailNode

                Return result
            End Get
        End Property

        Public ReadOnly Property IsDnoObjectWithoutParentRootNode As Boolean
            Get
                Dim result As Boolean

                ' Same test as IsDailyMailNode, for the DnoObjectWithoutParentRootNode virtual
                ' node type.
                result = TypeOf Me Is VirtualNode AndAlso
                         DirectCast(Me, VirtualNode).VirtualNodeType = VirtualNodeType.DnoObjectWithoutParentRootNode

                Return result
            End Get
        End Property

        ''' <summary>
        ''' SortValue uses this only for OU nodes, as the zero-padded middle part of the key.
        ''' </summary>
        Property Sorting() As Integer

        Private _ParentParentForParentAsDocumentShortcut As NodeBase
        ''' <remarks>
        ''' For DrawupManager.UpdateDrawupDocument needs, where parentParent is real parq, where was found nodeParent
        ''' if Parent is shortcut
        ''' Can be used only in model, not in view.
        ''' </remarks>
        ReadOnly Property ParentParentForParentAsDocumentShortcut As NodeBase
            Get
                ' Resolves at most once, because the flag is set before loading; after a failed
                ' load, later reads return Nothing without trying again. Work happens only when
                ' the parent is a DocumentShortcut with a positive id. The shortcut is loaded by
                ' Parent, and its NodeId and NodeType name the node to load, which is loaded
                ' without the shortcut flag.
                If _ParentParentForParentAsDocumentShortcut Is Nothing AndAlso ParentNodeType = NodeType.DocumentShortcut AndAlso Parent > 0 AndAlso Not WasParentParentForParentAsShortcut Then
                    WasParentParentForParentAsShortcut = True
                    Dim ShortCut = DocumentShortCut.LoadById(Provider, Parent)
                    If Not ShortCut Is Nothing Then _ParentParentForParentAsDocumentShortcut = NodeBase.LoadByIdAndType(Provider, ShortCut.NodeId, ShortCut.NodeType, False)
                    If _ParentParentForParentAsDocumentShortcut Is Nothing Then
                        Dim StrExceptionText As String = String.Format("Debug exception for developers (59964): QRS says: not loaded parent node for DocumentShortcut (ID= {0}) in ParentParentForParentAsShortcut ..\GartaNia\Fundamentals\Model\Nodes\Document.vb", Id)
                        Log.LogException.LogFromClient(Provider, StrExceptionText, False)
                    End If
                End If
                Return _ParentParentForParentAsDocumentShortcut
            End Get
        End Property

        ''' <summary>
        ''' Records that the single lookup in ParentParentForParentAsDocumentShortcut has been
        ''' tried. MemberwiseClone copies this flag, so a clone made after the lookup does not try
        ''' again.
        ''' </summary>
        Private WasParentParentForParentAsShortcut As Boolean = False


        ''' <summary>
        ''' Friend, so only types in the same assembly can call it. Derived classes pass the
        ''' provider up, and Provider then serves the loaders, the logging and ColumnView.
        ''' </summary>
        Friend Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Assigning Nothing through the private setter sets the filled flag to True, so the flag
        ''' has to be reset afterwards. Swapping these two lines would leave the cache marked as
        ''' filled.
        ''' </summary>
        Public Sub ClearExplorerViewUserRelationCache()
            ExplorerViewUserRelation = Nothing
            ExplorerViewUserRelationCacheFilled = False
        End Sub

        Public Function GetNodes(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal nodeType As NodeType, Optional ByVal treeType As TreeType = TreeType.general, Optional ByVal fileViewId As Integer = 0, Optional ByVal nextNodeId As Integer = 0, Optional ByVal nextNodeType As NodeType = nodeType.Unknown, Optional ByVal isOfflineNode As Boolean = False, Optional ByVal showFormFolders As Boolean = True, Optional ByVal showShortCuts As Boolean = True, Optional ByVal showFavouriteContentInTree As Boolean = False, Optional ByVal searchText As String = "", Optional ByVal skipPermissions As Boolean = False) As GartaNiaObjectList(Of NodeBase)
            ' A SearchCriteria parent yields Nothing instead of a list, so callers have to test
            ' for it. Otherwise a node marked IsNeedLoadTreeLevel loads the level through the
            ' provider on each call. That call uses partId -2, no destination folder, no MRU
            ' count, and documents, root skipping and loadAll all off. A node already holding its
            ' children returns ChildNodes as they are.
            If parentType = NodeType.SearchCriteria Then Return Nothing
            If Me.IsNeedLoadTreeLevel Then
                Return LoadTreeLevel(Me.Provider, parentId, parentType, nodeType, treeType, fileViewId, nextNodeId, nextNodeType, isOfflineNode, searchText, -2, 0, NodeType.Unknown, 0, showFormFolders, showShortCuts, showFavouriteContentInTree, False, False, False, skipPermissions, "")
            Else
                Return ChildNodes
            End If
        End Function

        Public Function GetExplorerViewId() As Integer
            ' Only OU, OUFolder, File and FileFolder objects report a view; they read ColumnView
            ' after casting to the derived class, which can start the full lookup in the getter.
            ' Any other node returns 0, not -1.
            If TypeOf Me Is OU Then
                Return DirectCast(Me, OU).ColumnView
            ElseIf TypeOf Me Is OUFolder Then
                Return DirectCast(Me, OUFolder).ColumnView
            ElseIf TypeOf Me Is File Then
                Return DirectCast(Me, File).ColumnView
            ElseIf TypeOf Me Is FileFolder Then
                Return DirectCast(Me, FileFolder).ColumnView
            End If
            Return 0
        End Function

        Public Shared Function LoadByIdAndType(ByVal provider As GartaNia.Fundamentals.Model.Provider,
                                               ByVal id As Integer,
                                               ByVal nodeType As NodeType,
                                               ByVal isShortcut As Boolean) As NodeBase
            ' This and the other shared wrappers below only check the provider and forward their
            ' arguments to provider.NodeBase, so any handling of the other arguments happens
            ' there.
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            Return provider.NodeBase.LoadByIdAndType(id, nodeType, isShortcut)
        End Function

        Public Shared Function GetTreeToNode(ByVal provider As GartaNia.Fundamentals.Model.Provider,
                                             ByVal id As Integer,
                                             ByVal nodeType As NodeType,
                                             ByVal isShortcut As Boolean,
                                             ByVal fileViewId As Integer,
                                             ByVal nextNodeId As Integer,
                                             ByVal nextNodeType As NodeType,
                                             ByVal isOfflineNode As Boolean,
                                             ByVal showFormFolders As Boolean,
                                             ByVal showShortCuts As Boolean,
                                             ByVal showDocuments As Boolean) As GartaNiaObjectList(Of NodeBase)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            Return provider.NodeBase.GetTreeToNode(id,
                                                   nodeType,
                                                   isShortcut,
                                                   fileViewId,
                                                   nextNodeId,
                                                   nextNodeType,
                                                   isOfflineNode,
                                                   showFormFolders,
                                                   showShortCuts,
                                                   showDocuments)
        End Function

        Public Shared Function LoadTreeLevel(ByVal provider As GartaNia.Fundamentals.Model.Provider,
                                                 ByVal parentId As Integer,
                                                 ByVal parentType As NodeType,
                                                 ByVal nodeType As NodeType,
                                                 Optional ByVal treeType As TreeType = treeType.general,
                                                 Optional ByVal fileViewId As Integer = 0,
                                                 Optional ByVal nextNodeId As Integer = 0,
                                                 Optional ByVal nextNodeType As NodeType = nodeType.Unknown,
                                                 Optional ByVal isOfflineNode As Boolean = False,
                                                 Optional ByVal searchText As String = "",
                                                 Optional ByVal partId As Integer = -2,
                                                 Optional ByVal destinationFolderId As Integer = 0,
                                                 Optional ByVal destinationFolderType As NodeType = nodeType.Unknown,
                                                 Optional ByVal numberOfMru As Integer = 0,
                                                 Optional showFormFolders As Boolean = True,
                                                 Optional showShortCuts As Boolean = True,
                                                 Optional showFavouriteContentInTree As Boolean = False,
                                                 Optional ByVal showDocuments As Boolean = False,
                                                 Optional ByVal skipRootNode As Boolean = False,
                                                 Optional ByVal loadAll As Boolean = False,
                                                 Optional ByVal skipPermissions As Boolean = False,
                                                 Optional ByVal recordIdString As String = "") As GartaNiaObjectList(Of NodeBase)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            ' The provider method takes recordIdString ahead of skipRootNode, loadAll and
            ' skipPermissions. The arguments are therefore passed in a different order than this
            ' signature lists them, and any new parameter has to follow the provider method's
            ' order.
            Return provider.NodeBase.LoadTreeLevel(parentId,
                                            parentType,
                                            nodeType,
                                            treeType,
                                            fileViewId,
                                            nextNodeId,
                                            nextNodeType,
                                            isOfflineNode,
                                            searchText,
                                            partId,
                                            destinationFolderId,
                                            destinationFolderType,
                                            numberOfMru,
                                            showFormFolders,
                                            showShortCuts,
                                            showFavouriteContentInTree,
                                            showDocuments,
                                            recordIdString,
                                            skipRootNode,
                                            loadAll,
                                            skipPermissions)
        End Function

        Public Shared Function GetTreePath(ByVal provider As GartaNia.Fundamentals.Model.Provider,
                                           ByVal parentId As Integer,
                                           ByVal parentType As NodeType,
                                           ByVal nodeType As NodeType) As GartaNiaObjectList(Of NodeBase)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            Dim Ret As GartaNiaObjectList(Of NodeBase)
            Dim Provider1 As GartaNia.Fundamentals.Model.Provider = Nothing
            'For some unknown reason this function does not work correctly in the web client 
            If TypeOf provider Is Providers.WebService.Provider Then
                Provider1 = DirectCast(provider, Providers.WebService.Provider).Clone
            Else
                Provider1 = provider
            End If
            Dim Result As GartaNiaObjectList(Of NodeBase)
            If Provider1 IsNot Nothing Then
                Result = Provider1.NodeBase.GetTreePath(parentId, parentType, nodeType)
            Else
                Result = provider.NodeBase.GetTreePath(parentId, parentType, nodeType)
            End If
            ' Disposes only a provider that this method created, never the one the caller passed
            ' in.
            If Provider1 IsNot Nothing AndAlso Provider1 IsNot provider Then
                Provider1.Dispose()
            End If
            Provider1 = Nothing
            Ret = Result
            Return Ret
        End Function


        Public Shared Function LoadTreeLevelPart(ByVal provider As GartaNia.Fundamentals.Model.Provider,
                                                 ByVal nodeType As NodeType,
                                                 ByVal emailAddress As String,
                                                 ByVal treeType As TreeType,
                                                 ByVal parentId As Integer,
                                                 ByVal parentType As NodeType,
                                                 ByVal ContactTableId As TableId,
                                                 ByVal ContactRecordId As Integer) As GartaNiaObjectList(Of NodeBase)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            Return provider.NodeBase.LoadTreeLevelPart(nodeType,
                                              emailAddress,
                                              treeType,
                                              parentId,
                                              parentType,
                                              ContactTableId,
                                              ContactRecordId)
        End Function

        ''' <summary>
        ''' &lt; and &gt; order by NodeType first and compare Name only between nodes of the same
        ''' type. For nodes of different types, the NodeType enum value alone decides, whatever
        ''' their names are.
        ''' </summary>
        Public Shared Operator <(ByVal node1 As NodeBase, ByVal node2 As NodeBase) As Boolean
            Return ((node1.NodeType < node2.NodeType) OrElse
                    ((node1.NodeType = node2.NodeType) AndAlso (node1.Name < node2.Name)))
        End Operator

        Public Shared Operator >(ByVal node1 As NodeBase, ByVal node2 As NodeBase) As Boolean
            Return ((node1.NodeType > node2.NodeType) OrElse
                    ((node1.NodeType = node2.NodeType) AndAlso (node1.Name > node2.Name)))
        End Operator

        ''' <summary>
        ''' &lt;= and &gt;= combine the name ordering with =, which compares Id and stored column
        ''' view, not Name. Two nodes of one type with the same Id and the same stored column view
        ''' count as both &lt;= and &gt;= even when their names differ.
        ''' </summary>
        Public Shared Operator <=(ByVal node1 As NodeBase, ByVal node2 As NodeBase) As Boolean
            Return ((node1 < node2) OrElse (node1 = node2))
        End Operator

        Public Shared Operator >=(ByVal node1 As NodeBase, ByVal node2 As NodeBase) As Boolean
            Return ((node1 > node2) OrElse (node1 = node2))
        End Operator

        ''' <summary>
        ''' = and &lt;&gt; compare NodeType, Id and the raw _ColumnView field, which is read
        ''' directly so that no lookup starts. Two loads of the same node, one with its view
        ''' resolved and one still at -1, are therefore not equal. IsEqualNodeTypeAndId ignores the
        ''' view.
        ''' </summary>
        Public Shared Operator =(ByVal node1 As NodeBase, ByVal node2 As NodeBase) As Boolean
            Return ((node1.NodeType = node2.NodeType) AndAlso (node1.Id = node2.Id) AndAlso (node1._ColumnView = node2._ColumnView))
        End Operator

        Public Shared Function IsEqualNodeTypeAndId(ByVal node1 As NodeBase, ByVal node2 As NodeBase) As Boolean
            ' Two Nothing values count as equal and a single Nothing as unequal. This helper can
            ' therefore be used where the operators, which read members of both sides, would throw
            ' on Nothing.
            If node1 Is Nothing AndAlso node2 Is Nothing Then
                Return True
            End If
            If (node1 Is Nothing AndAlso node2 IsNot Nothing) OrElse
               (node1 IsNot Nothing AndAlso node2 Is Nothing) Then
                Return False
            End If
            Return (node1.NodeType = node2.NodeType) AndAlso (node1.Id = node2.Id)
        End Function

        Public Shared Operator <>(ByVal node1 As NodeBase, ByVal node2 As NodeBase) As Boolean
            Return ((node1.NodeType <> node2.NodeType) OrElse (node1.Id <> node2.Id) OrElse (node1._ColumnView <> node2._ColumnView))
        End Operator

        Public Function [CompareTo](ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim Ret As Integer
            If Not (TypeOf (obj) Is NodeBase) Then
                Throw New InvalidCastException("Unable to cast obj to NodeBase")
            End If
            Dim node As NodeBase = CType(obj, NodeBase)
            ' Input that is not a NodeBase throws InvalidCastException. For types accepted by
            ' CanCovertNodeTypeToAgendaCommitteeChild, the same type and Parent give 0 whatever
            ' the Ids are. Otherwise the same type and Id give 0; the same type compares by Name,
            ' with identical names giving -1 instead of 0; different types compare by NodeType.
            ' Two File nodes with Ids 4 and 9, both named Report, give -1 whichever is compared
            ' first.
            If (Enums.Convert.CanCovertNodeTypeToAgendaCommitteeChild(NodeType)) AndAlso ((NodeType) = node.NodeType) AndAlso (Parent = node.Parent) Then
                Ret = 0
            ElseIf ((NodeType) = node.NodeType) AndAlso (Id = node.Id) Then
                Ret = 0
            ElseIf (node.NodeType = NodeType) Then
                If (Name.CompareTo(node.Name)) = 0 Then
                    Ret = -1
                Else
                    Ret = Name.CompareTo(node.Name)
                End If
            Else
                Ret = NodeType.CompareTo(node.NodeType)
            End If
            Return Ret

        End Function

        Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            ' The base class's ToXml creates the element, and this method adds the node fields as
            ' attributes. id, name, parent, parentNodeType and nodeType are always written. Most
            ' other attributes are written only when they differ from their default, so FromXml
            ' has to read them with a presence check for the default to survive.
            Dim elem As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(elem, "id", Id)
            SetAttribute(elem, "name", Name)
            SetAttribute(elem, "parent", Parent)
            ' Enum values are written as integers, so renumbering NodeType or the other enums
            ' would change the meaning of XML written before the change.
            SetAttribute(elem, "parentNodeType", CType(ParentNodeType, Integer))
            If (String.IsNullOrEmpty(ToolTip) = False) Then
                SetAttribute(elem, "toolTip", ToolTip)
            End If
            If (HasChildren) Then
                SetAttribute(elem, "hasChildren", HasChildren)
            End If
            If (Disabled) Then
                SetAttribute(elem, "disabled", Disabled)
            End If

            SetAttribute(elem, "nodeType", CType(NodeType, Integer))

            If (IsNeedLoadTreeLevel = False) Then
                SetAttribute(elem, "isNeedLoadTreeLevel", IsNeedLoadTreeLevel)
            End If
            If (IsOverrideExpanded) Then
                SetAttribute(elem, "isOverrideExpanded", IsOverrideExpanded)
            End If
            If (IsOverrideVisible) Then
                SetAttribute(elem, "isOverrideVisible", IsOverrideVisible)
            End If
            If (Expanded) Then
                SetAttribute(elem, "expanded", Expanded)
            End If
            If (Visible) Then
                SetAttribute(elem, "visible", Visible)
            End If
            If (HasImage = False) Then
                SetAttribute(elem, "hasImage", HasImage)
            End If
            If (IsOverrideColor) Then
                SetAttribute(elem, "isOverrideColor", IsOverrideColor)
            End If
            If (Color.ToArgb <> 0) Then
                SetAttribute(elem, "color", Color.ToArgb)
            End If
            If (LastUsed <> Date.MinValue) Then
                SetAttribute(elem, "lastUsed", LastUsed)
            End If
            If (NodeKind <> NodeKind.None) Then
                SetAttribute(elem, "nodeKind", CInt(NodeKind))
            End If
            If (String.IsNullOrEmpty(Description) = False) Then
                SetAttribute(elem, "description", Description)
            End If
            If (String.IsNullOrEmpty(Path) = False) Then
                SetAttribute(elem, "path", Path)
            End If

            If (HasSpecialOutlookColor) Then
                SetAttribute(elem, "hasSpecialOutlookColor", HasSpecialOutlookColor)
            End If
            ' This reads the ColumnView getter, so serialising a node whose view is unresolved
            ' runs the lookups, and their database loads, first. A result of -1 is left out, and
            ' FromXml then keeps -1.
            If (ColumnView <> NO_RELATION_USER_VIEW_IN_DB) Then
                SetAttribute(elem, "columnView", ColumnView)
            End If
            If (RealParentId <> 0) Then
                SetAttribute(elem, "realParentId", RealParentId)
            End If
            If (RealParentType <> nodeType.Unknown) Then
                SetAttribute(elem, "realParentType", CInt(RealParentType))
            End If

            If (String.IsNullOrEmpty(TreeNodeFontString) = False) Then
                SetAttribute(elem, "treeNodeFontString", TreeNodeFontString)
            End If
            If (Bold) Then
                SetAttribute(elem, "bold", Bold)
            End If
            ' ChildNodes is never Nothing, so every node hands its list, empty or not, to the
            ' list's ToXml under the childNodes name.
            If ChildNodes IsNot Nothing Then
                ChildNodes.ToXml(elem, "childNodes")
            End If

            Return elem
        End Function

        Public Shared Function FromXml(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal currentElement As System.Xml.XmlElement) As NodeBase
            ' The element name picks the concrete class. Each case compares it with the short name
            ' of a node class, so renaming a class changes which XML it can read. Each case reads
            ' its type-specific attributes; the shared attributes written by ToXml are then
            ' applied to whichever node was created.
            Dim typeNameStr As String = currentElement.Name
            Dim newNode As NodeBase

            Select Case typeNameStr
                Case GetType(AddressBookNode).Name
                    newNode = New AddressBookNode(provider)
                Case GetType(AddressFormatNode).Name
                    newNode = New AddressFormatNode(provider)
                Case GetType(AddressTypeNode).Name
                    newNode = New AddressTypeNode(provider)
                Case GetType(ArchiveFolderNode).Name
                    newNode = New ArchiveFolderNode(provider)
                    ' Enum values are cast from integers with CType, which does not check them, so
                    ' a number outside FolderTypes is kept as a raw value. The counts and folder
                    ' types here are read without a presence check.
                    DirectCast(newNode, ArchiveFolderNode).DocumentCount = GetInteger(currentElement, "documentCount")
                    DirectCast(newNode, ArchiveFolderNode).FolderType = CType(GetInteger(currentElement, "folderType"), ArchiveFolder.FolderTypes)
                Case GetType(NotificationFolderNode).Name
                    newNode = New NotificationFolderNode(provider)
                    ' Notification folders carry two counts, the count of active notifications
                    ' being separate from the total, and an overdue flag; all four are read
                    ' without a presence check.
                    DirectCast(newNode, NotificationFolderNode).NotificationCount = GetInteger(currentElement, "notificationCount")
                    DirectCast(newNode, NotificationFolderNode).FolderType = CType(GetInteger(currentElement, "folderType"), Notification.NotificationFolder.FolderTypes)
                    DirectCast(newNode, NotificationFolderNode).OverDue = GetBoolean(currentElement, "overDue")
                    DirectCast(newNode, NotificationFolderNode).NotificationCountOfActive = GetInteger(currentElement, "notificationCountOfActive")
                Case GetType(DocumentFlowFolderNode).Name
                    newNode = New DocumentFlowFolderNode(provider)
                    DirectCast(newNode, DocumentFlowFolderNode).DocumentFlowCount = GetInteger(currentElement, "documentFlowCount")
                    DirectCast(newNode, DocumentFlowFolderNode).FolderType = CType(GetInteger(currentElement, "folderType"), Notification.DocumentFlowFolder.FolderTypes)
                    DirectCast(newNode, DocumentFlowFolderNode).OverDue = GetBoolean(currentElement, "overDue")
                Case GetType(AutomaticDiscardingArchiveFolderNode).Name
                    newNode = New AutomaticDiscardingArchiveFolderNode(provider)
                    DirectCast(newNode, AutomaticDiscardingArchiveFolderNode).DocumentCount = GetInteger(currentElement, "documentCount")
                    DirectCast(newNode, AutomaticDiscardingArchiveFolderNode).FileCount = GetInteger(currentElement, "fileCount")
                    DirectCast(newNode, AutomaticDiscardingArchiveFolderNode).FolderType = CType(GetInteger(currentElement, "folderType"), AutomaticDiscardingArchiveFolder.FolderTypes)
                Case GetType(CompanyNode).Name
                    newNode = New CompanyNode(provider)
                    With DirectCast(newNode, CompanyNode)
                        ' Optional attributes are read only when present, so a missing one keeps
                        ' the property default. primaryAddress and account, by contrast, are read
                        ' every time.
                        If (currentElement.Attributes("iconId") IsNot Nothing) Then
                            .IconId = GetInteger(currentElement, "iconId")
                        End If
                        If (currentElement.Attributes("contactTypeId") IsNot Nothing) Then
                            .ContactTypeId = GetInteger(currentElement, "contactTypeId")
                        End If
                        If (currentElement.Attributes("isShortcut") IsNot Nothing) Then
                            .IsShortcut = GetBoolean(currentElement, "isShortcut")
                        End If
                        .PrimaryAddress = Users.Address.FromXml(provider, currentElement, "primaryAddress")
                        .Account = GetString(currentElement, "account")
                    End With
                Case GetType(ContactMenuNode).Name
                    newNode = New ContactMenuNode(provider)
                Case GetType(ContactTypeItemNode).Name
                    newNode = New ContactTypeItemNode(provider)
                    With DirectCast(newNode, ContactTypeItemNode)
                        If (currentElement.Attributes("listIconId") IsNot Nothing) Then
                            .ListIconId = GetInteger(currentElement, "listIconId")
                        End If
                        If (currentElement.Attributes("companyIconId") IsNot Nothing) Then
                            .CompanyIconId = GetInteger(currentElement, "companyIconId")
                        End If
                        If (currentElement.Attributes("primaryPersonIconId") IsNot Nothing) Then
                            .PrimaryPersonIconId = GetInteger(currentElement, "primaryPersonIconId")
                        End If
                        If (currentElement.Attributes("personIconId") IsNot Nothing) Then
                            .PersonIconId = GetInteger(currentElement, "personIconId")
                        End If
                    End With
                Case GetType(ContactTypeNode).Name
                    newNode = New ContactTypeNode(provider)
                    With DirectCast(newNode, ContactTypeNode)
                        If (currentElement.Attributes("listIconId") IsNot Nothing) Then
                            .ListIconId = GetInteger(currentElement, "listIconId")
                        End If
                        If (currentElement.Attributes("companyIconId") IsNot Nothing) Then
                            .CompanyIconId = GetInteger(currentElement, "companyIconId")
                        End If
                        If (currentElement.Attributes("primaryPersonIconId") IsNot Nothing) Then
                            .PrimaryPersonIconId = GetInteger(currentElement, "primaryPersonIconId")
                        End If
                        If (currentElement.Attributes("personIconId") IsNot Nothing) Then
                            .PersonIconId = GetInteger(currentElement, "personIconId")
                        End If
                    End With
                Case GetType(DesignerFieldGroupNode).Name
                    newNode = New DesignerFieldGroupNode(provider)
                    ' The designer tab value is read from an attribute named outlookFields. Like
                    ' fieldtype in the next case, it is read without a presence check.
                    DirectCast(newNode, DesignerFieldGroupNode).OutlookFields = CType(GetInteger(currentElement, "outlookFields"), MetaForms.DesignerTab)
                Case GetType(DesignerFieldNode).Name
                    newNode = New DesignerFieldNode(provider)
                    DirectCast(newNode, DesignerFieldNode).FieldType = CType(GetInteger(currentElement, "fieldtype"), Enums.Designer.BaseFieldType)
                Case GetType(DesignerFormGroupNode).Name
                    newNode = New DesignerFormGroupNode(provider)
                    With DirectCast(newNode, DesignerFormGroupNode)
                        If (currentElement.Attributes("formKind") IsNot Nothing) Then
                            .FormKind = CType(GetInteger(currentElement, "formKind"), Enums.Designer.FormKind)
                        End If
                    End With
                Case GetType(DesignerModelFormNode).Name
                    newNode = New DesignerModelFormNode(provider)

                    With DirectCast(newNode, DesignerModelFormNode)
                        ' formtype, isDefaultTemplateDesign and isStartForm are read every time;
                        ' isDefault, formKind and formUsage are read only when present.
                        .FormType = CType(GetInteger(currentElement, "formtype"), Enums.Designer.FormType)
                        .IsDefaultTemplateDesign = GetBoolean(currentElement, "isDefaultTemplateDesign")
                        .IsStartForm = GetBoolean(currentElement, "isStartForm")
                        If (currentElement.Attributes("isDefault") IsNot Nothing) Then
                            .IsDefault = GetBoolean(currentElement, "isDefault")
                        End If
                        If (currentElement.Attributes("formKind") IsNot Nothing) Then
                            .FormKind = CType(GetInteger(currentElement, "formKind"), Enums.Designer.FormKind)
                        End If

                        If (currentElement.Attributes("formUsage") IsNot Nothing) Then
                            .FormUsage = CType(GetInteger(currentElement, "formUsage"), Enums.Designer.FormUsage)
                        End If
                    End With
                Case GetType(Document).Name
                    newNode = New Document(provider)

                    ' Title is filled from the same name attribute as Name further below.
                    ' checkedoutto through fileSize, and isOffline and offlineState, are read
                    ' every time; every other Document attribute is read only when present.
                    With DirectCast(newNode, Document)
                        .CheckedOutTo = GetInteger(currentElement, "checkedoutto")
                        .Extension = GetString(currentElement, "extension")
                        .IsShortCut = GetBoolean(currentElement, "isshortcut")
                        .Published = GetBoolean(currentElement, "published")
                        .Title = GetString(currentElement, "name")
                        .DocumentTypeId = GetInteger(currentElement, "documentTypeId")
                        ' XML attribute names are case sensitive. Document, FileFolder, FormData
                        ' and FormFolder read FileID, while File reads fileId, so the writer of
                        ' each type has to use the matching spelling.
                        .FileId = GetInteger(currentElement, "FileID")
                        .FileSize = GetLong(currentElement, "fileSize")

                        If (currentElement.Attributes("link") IsNot Nothing) Then
                            .Link = GetString(currentElement, "link")
                        End If

                        If (currentElement.Attributes("linkType") IsNot Nothing) Then
                            .LinkType = CType(GetInteger(currentElement, "linkType"), LinkType)
                        End If

                        .IsOffline = GetBoolean(currentElement, "isOffline")
                        .OfflineState = CType(GetInteger(currentElement, "offlineState"), OfflineState)
                        If currentElement.Attributes("fileStatusId") IsNot Nothing Then
                            .FileStatusId = GetInteger(currentElement, "fileStatusId")
                        End If
                        If currentElement.Attributes("mergeActionType") IsNot Nothing Then
                            .MergeActionType = CType(GetInteger(currentElement, "mergeActionType"), ActionType)
                        End If
                        If currentElement.Attributes("type") IsNot Nothing Then
                            .Type = CType(GetInteger(currentElement, "type"), Enums.DocumentType)
                        End If
                        If currentElement.Attributes("status") IsNot Nothing Then
                            .Status = GetInteger(currentElement, "status")
                        End If
                        If currentElement.Attributes("majorVersion") IsNot Nothing Then
                            .MajorVersion = GetInteger(currentElement, "majorVersion")
                        End If
                        If currentElement.Attributes("minorVersion") IsNot Nothing Then
                            .MinorVersion = GetInteger(currentElement, "minorVersion")
                        End If
                        If currentElement.Attributes("shortCutId") IsNot Nothing Then
                            .ShortCutId = GetInteger(currentElement, "shortCutId")
                        End If
                        If currentElement.Attributes("outlookItemKind") IsNot Nothing Then
                            .OutlookItemKind = CType(GetInteger(currentElement, "outlookItemKind"), OutlookItemKind)
                        End If
                        If currentElement.Attributes("hasShortcut") IsNot Nothing Then
                            .HasShortcut = GetBoolean(currentElement, "hasShortcut")
                        End If
                        If currentElement.Attributes("permissionRootRecordId") IsNot Nothing Then
                            .PermissionRootRecordId = GetInteger(currentElement, "permissionRootRecordId")
                        End If
                        If currentElement.Attributes("permissionRootTableId") IsNot Nothing Then
                            .PermissionRootTableId = CType(GetInteger(currentElement, "permissionRootTableId"), TableId)
                        End If
                        If currentElement.Attributes("permissionsDisconnected") IsNot Nothing Then
                            .PermissionsDisconnected = GetBoolean(currentElement, "permissionsDisconnected")
                        End If
                        If currentElement.Attributes("pacReferenceId") IsNot Nothing Then
                            .PACReferenceId = GetInteger(currentElement, "pacReferenceId")
                        End If
                        If currentElement.Attributes("publicAccess") IsNot Nothing Then
                            .PublicAccess = CType(GetInteger(currentElement, "publicAccess"), PublicAccess)
                        End If
                        If currentElement.Attributes("hasAttachments") IsNot Nothing Then
                            .HasAttachments = GetBoolean(currentElement, "hasAttachments")
                        End If
                        If currentElement.Attributes("hasAttachment") IsNot Nothing Then
                            .HasAttachment = GetBoolean(currentElement, "hasAttachment")
                        End If
                        If currentElement.Attributes("hasNotes") IsNot Nothing Then
                            .HasNotes = GetBoolean(currentElement, "hasNotes")
                        End If
                        If currentElement.Attributes("documentNumber") IsNot Nothing Then
                            .DocumentNumber = GetString(currentElement, "documentNumber")
                        End If
                        If currentElement.Attributes("publicAccessStatus") IsNot Nothing Then
                            .PublicAccessStatus = GetInteger(currentElement, "publicAccessStatus")
                        End If
                        If currentElement.Attributes("documentDirection") IsNot Nothing Then
                            .DocumentDirection = CType(GetInteger(currentElement, "documentDirection"), Enums.DocumentDirection)
                        End If
                        If currentElement.Attributes("agendaItemId") IsNot Nothing Then
                            .AgendaItemId = GetInteger(currentElement, "agendaItemId")
                        End If
                        If currentElement.Attributes("useAsSource") IsNot Nothing Then
                            .UseAsSource = GetBoolean(currentElement, "useAsSource")
                        End If
                        If currentElement.Attributes("locked") IsNot Nothing Then
                            .Locked = GetBoolean(currentElement, "locked")
                        End If
                        ' HasAttribute and Attributes(name) IsNot Nothing are both presence tests
                        ' here; the two styles behave the same for an attribute name without a
                        ' namespace.
                        If currentElement.HasAttribute("parentFileIsLocked") Then
                            .ParentFileIsLocked = GetBoolean(currentElement, "parentFileIsLocked")
                        End If
                        If currentElement.Attributes("lastEditedBy") IsNot Nothing Then
                            .LastEditedBy = GetString(currentElement, "lastEditedBy")
                        End If
                        If currentElement.Attributes("lastEdited_LocalTime") IsNot Nothing Then
                            .LastEdited_LocalTime = GetDate(currentElement, "lastEdited_LocalTime")
                        End If
                        If currentElement.Attributes("createdBy") IsNot Nothing Then
                            .CreatedBy = GetString(currentElement, "createdBy")
                        End If
                        If currentElement.Attributes("created_LocalTime") IsNot Nothing Then
                            .Created_LocalTime = GetDate(currentElement, "created_LocalTime")
                        End If
                        If currentElement.HasAttribute("automaticDiscardingState") Then
                            .AutomaticDiscardingState = CType(GetInteger(currentElement, "automaticDiscardingState"), DiscardingState)
                        End If
                        If currentElement.HasAttribute("isInProcessSigning") Then
                            .IsInProcessSigning = GetBoolean(currentElement, "isInProcessSigning")
                        End If
                        If currentElement.HasAttribute("envelopesSubStatusesBitSum") Then
                            .EnvelopesSubStatusesBitSum = GetInteger(currentElement, "envelopesSubStatusesBitSum")
                        End If
                        If currentElement.HasAttribute("certifiedBySigning") Then
                            .CertifiedBySigning = CType(GetInteger(currentElement, "certifiedBySigning"), SigningEnums.SigningType)
                        End If
                        If currentElement.HasAttribute("dateTaken") Then
                            .DateTaken = GetDate(currentElement, "dateTaken")
                        End If
                        If currentElement.HasAttribute("isPublishedOnExternalSite") Then
                            .IsPublishedOnExternalSite = GetBoolean(currentElement, "isPublishedOnExternalSite")
                        End If
                    End With

                Case GetType(DocumentMenuNode).Name
                    newNode = New DocumentMenuNode(provider)
                Case GetType(DocumentStoreNode).Name
                    newNode = New DocumentStoreNode(provider)
                Case GetType(DocumentTypeNode).Name
                    newNode = New DocumentTypeNode(provider)
                    With DirectCast(newNode, DocumentTypeNode)
                        If (currentElement.Attributes("documentTypeUsage") IsNot Nothing) Then
                            .DocumentTypeUsage = CType(GetInteger(currentElement, "documentTypeUsage"), DocumentTypeUsage)
                        End If
                    End With
                Case GetType(DocumentFlowTypeNode).Name
                    newNode = New DocumentFlowTypeNode(provider)
                Case GetType(EmailTypeNode).Name
                    newNode = New EmailTypeNode(provider)
                Case GetType(File).Name
                    newNode = New File(provider)
                    With DirectCast(newNode, File)
                        ' Every File attribute is read only when present, so a File element with
                        ' only the shared attributes still loads, and each File-specific property
                        ' keeps its default.
                        If (currentElement.HasAttribute("isshortcut")) Then
                            .IsShortCut = GetBoolean(currentElement, "isshortcut")
                        End If
                        If (currentElement.HasAttribute("isOffline")) Then
                            .IsOffline = GetBoolean(currentElement, "isOffline")
                        End If
                        If (currentElement.HasAttribute("offlineState")) Then
                            .OfflineState = CType(GetInteger(currentElement, "offlineState"), OfflineState)
                        End If
                        If (currentElement.HasAttribute("rootNodeType")) Then
                            .RootNodeType = CType(GetInteger(currentElement, "rootNodeType"), NodeType)
                        End If
                        If (currentElement.HasAttribute("fileTypeId")) Then
                            .FileTypeId = GetInteger(currentElement, "fileTypeId")
                        End If
                        If (currentElement.HasAttribute("displayNamePattern")) Then
                            .DisplayNamePattern = GetString(currentElement, "displayNamePattern")
                        End If
                        If (currentElement.HasAttribute("statusId")) Then
                            .Status = GetInteger(currentElement, "statusId")
                        End If
                        If (currentElement.Attributes("title") IsNot Nothing) Then
                            .Title = GetString(currentElement, "title")
                        End If
                        If (currentElement.Attributes("number") IsNot Nothing) Then
                            .Number = GetString(currentElement, "number")
                        End If
                        If (currentElement.Attributes("typeName") IsNot Nothing) Then
                            .TypeName = GetString(currentElement, "typeName")
                        End If
                        If (currentElement.Attributes("fileId") IsNot Nothing) Then
                            .FileId = GetInteger(currentElement, "fileId")
                        End If
                        If (currentElement.Attributes("shortCutId") IsNot Nothing) Then
                            .ShortCutId = GetInteger(currentElement, "shortCutId")
                        End If
                        If (currentElement.Attributes("hasShortcut") IsNot Nothing) Then
                            .HasShortcut = GetBoolean(currentElement, "hasShortcut")
                        End If
                        If (currentElement.Attributes("hasWebPage") IsNot Nothing) Then
                            .HasWebPage = GetBoolean(currentElement, "hasWebPage")
                        End If
                        If (currentElement.Attributes("isInFavourites") IsNot Nothing) Then
                            .IsInFavourites = GetBoolean(currentElement, "isInFavourites")
                        End If
                        If (currentElement.Attributes("locationPath") IsNot Nothing) Then
                            .LocationPath = GetString(currentElement, "locationPath")
                        End If
                        If (currentElement.Attributes("permissionRootRecordId") IsNot Nothing) Then
                            .PermissionRootRecordId = GetInteger(currentElement, "permissionRootRecordId")
                        End If
                        If (currentElement.Attributes("permissionRootTableId") IsNot Nothing) Then
                            .PermissionRootTableId = CType(GetInteger(currentElement, "permissionRootTableId"), TableId)
                        End If

                        If (currentElement.Attributes("permissionsDisconnected") IsNot Nothing) Then
                            .PermissionsDisconnected = GetBoolean(currentElement, "permissionsDisconnected")
                        End If
                        If (currentElement.Attributes("hasChildDocuments") IsNot Nothing) Then
                            .HasChildDocuments = GetBoolean(currentElement, "hasChildDocuments")
                        End If
                        If (currentElement.Attributes("pacReferenceId") IsNot Nothing) Then
                            .PACReferenceId = GetInteger(currentElement, "pacReferenceId")
                        End If
                        If (currentElement.Attributes("hasAgendaFolder") IsNot Nothing) Then
                            .HasAgendaFolder = GetBoolean(currentElement, "hasAgendaFolder")
                        End If
                        If (currentElement.Attributes("locked") IsNot Nothing) Then
                            .Locked = GetBoolean(currentElement, "locked")
                        End If
                        If (currentElement.Attributes("primaryDepartment") IsNot Nothing) Then
                            .PrimaryDepartment = GetInteger(currentElement, "primaryDepartment")
                        End If
                        If (currentElement.Attributes("isInDNWECasesFolder") IsNot Nothing) Then
                            .IsInDNWECasesFolder = GetBoolean(currentElement, "isInDNWECasesFolder")
                        End If
                        If (currentElement.Attributes("synchronizeSource") IsNot Nothing) Then
                            .SynchronizeSource = CType(GetInteger(currentElement, "synchronizeSource"), SynchronizeSource)
                        End If
                        If (currentElement.HasAttribute("automaticDiscardingState")) Then
                            .AutomaticDiscardingState = CType(GetInteger(currentElement, "automaticDiscardingState"), DiscardingState)
                        End If
                        If (currentElement.Attributes("hasNotes") IsNot Nothing) Then
                            .HasNotes = GetBoolean(currentElement, "hasNotes")
                        End If
                        If (currentElement.Attributes("fileTypeIconId") IsNot Nothing) Then
                            .FileTypeIconId = GetInteger(currentElement, "fileTypeIconId")
                        End If
                        If (currentElement.Attributes("fileStatusIconId") IsNot Nothing) Then
                            .FileStatusIconId = GetInteger(currentElement, "fileStatusIconId")
                        End If
                    End With
                Case GetType(FileFolder).Name
                    newNode = New FileFolder(provider)
                    With DirectCast(newNode, FileFolder)
                        If (currentElement.Attributes("isImageFolder") IsNot Nothing) Then
                            ' An isImageFolder attribute takes precedence over folderType. Both
                            ' feed the same FolderType, and when neither is present FolderType
                            ' keeps its default.
                            .FolderType = CType(GetInteger(currentElement, "isImageFolder"), Model.FileFolder.FolderTypes)
                        ElseIf (currentElement.Attributes("folderType") IsNot Nothing) Then
                            .FolderType = CType(GetInteger(currentElement, "folderType"), Model.FileFolder.FolderTypes)
                        End If
                        .FileId = GetInteger(currentElement, "FileID")
                        If (currentElement.HasAttribute("isOffline")) Then
                            .IsOffline = GetBoolean(currentElement, "isOffline")
                        End If
                        If (currentElement.HasAttribute("offlineState")) Then
                            .OfflineState = CType(GetInteger(currentElement, "offlineState"), OfflineState)
                        End If
                        If (currentElement.HasAttribute("fileStatusId")) Then
                            .FileStatusId = GetInteger(currentElement, "fileStatusId")
                        End If
                        If (currentElement.HasAttribute("parentFileIsLocked")) Then
                            .ParentFileIsLocked = GetBoolean(currentElement, "parentFileIsLocked")
                        End If
                        If (currentElement.Attributes("hasChildDocuments") IsNot Nothing) Then
                            .HasChildDocuments = GetBoolean(currentElement, "hasChildDocuments")
                        End If
                        If (currentElement.HasAttribute("hasChildFolders")) Then
                            .HasChildFolders = GetBoolean(currentElement, "hasChildFolders")
                        End If
                        If (currentElement.HasAttribute("fileFileId")) Then
                            .FileFileId = GetInteger(currentElement, "fileFileId")
                        End If
                        If (currentElement.HasAttribute("fileTitle")) Then
                            .FileTitle = GetString(currentElement, "fileTitle")
                        End If
                        If (currentElement.HasAttribute("fileNumber")) Then
                            .FileNumber = GetString(currentElement, "fileNumber")
                        End If
                        If currentElement.Attributes("type") IsNot Nothing Then
                            .Type = CType(GetInteger(currentElement, "type"), FileFolderType)
                        End If
                        If (currentElement.Attributes("permissionRootRecordId") IsNot Nothing) Then
                            .PermissionRootRecordId = GetInteger(currentElement, "permissionRootRecordId")
                        End If
                        If (currentElement.Attributes("permissionRootTableId") IsNot Nothing) Then
                            .PermissionRootTableId = CType(GetInteger(currentElement, "permissionRootTableId"), TableId)
                        End If
                        If (currentElement.Attributes("permissionsDisconnected") IsNot Nothing) Then
                            .PermissionsDisconnected = GetBoolean(currentElement, "permissionsDisconnected")
                        End If
                        If (currentElement.Attributes("isParentFileGeneralArchive") IsNot Nothing) Then
                            .IsParentFileGeneralArchive = GetBoolean(currentElement, "isParentFileGeneralArchive")
                        End If
                        If (currentElement.Attributes("isOutlookDestinationFolder") IsNot Nothing) Then
                            .IsOutlookDestinationFolder = GetBoolean(currentElement, "isOutlookDestinationFolder")
                        End If
                        If (currentElement.Attributes("pacReferenceId") IsNot Nothing) Then
                            .PACReferenceId = GetInteger(currentElement, "pacReferenceId")
                        End If

                        If (currentElement.HasAttribute("locationPath")) Then
                            .LocationPath = GetString(currentElement, "locationPath")
                        End If

                        If (currentElement.HasAttribute("automaticDiscardingState")) Then
                            .AutomaticDiscardingState = CType(GetInteger(currentElement, "automaticDiscardingState"), DiscardingState)
                        End If
                        If (currentElement.Attributes("hasNotes") IsNot Nothing) Then
                            .HasNotes = GetBoolean(currentElement, "hasNotes")
                        End If
                    End With
                Case GetType(FileMenuNode).Name
                    newNode = New FileMenuNode(provider)
                Case GetType(FileTypeFolder).Name
                    newNode = New FileTypeFolder(provider)
                Case GetType(FileTypeInnerNode).Name
                    newNode = New FileTypeInnerNode(provider)
                Case GetType(FileTypeNode).Name
                    newNode = New FileTypeNode(provider)
                    With DirectCast(newNode, FileTypeNode)
                        ' The audit fields are each optional; the user ids and their display names
                        ' are separate attributes and can be present one without the other.
                        If (currentElement.HasAttribute("created")) Then
                            .Created = GetDate(currentElement, "created")
                        End If
                        If (currentElement.HasAttribute("createdBy")) Then
                            .CreatedBy = GetInteger(currentElement, "createdBy")
                        End If
                        If (currentElement.HasAttribute("createdBy_DisplayName")) Then
                            .CreatedBy_DisplayName = GetString(currentElement, "createdBy_DisplayName")
                        End If
                        If (currentElement.HasAttribute("lastEdited")) Then
                            .LastEdited = GetDate(currentElement, "lastEdited")
                        End If
                        If (currentElement.HasAttribute("lastEditedBy")) Then
                            .LastEditedBy = GetInteger(currentElement, "lastEditedBy")
                        End If
                        If (currentElement.HasAttribute("lastEditedBy_DisplayName")) Then
                            .LastEditedBy_DisplayName = GetString(currentElement, "lastEditedBy_DisplayName")
                        End If
                    End With
                Case GetType(FileTypeTemplateDocument).Name
                    newNode = New FileTypeTemplateDocument(provider)
                    With DirectCast(newNode, FileTypeTemplateDocument)
                        If (currentElement.Attributes("extension") IsNot Nothing) Then
                            .Extension = GetString(currentElement, "extension")
                        End If
                        If (currentElement.Attributes("isPublished") IsNot Nothing) Then
                            .IsPublished = GetBoolean(currentElement, "isPublished")
                        End If
                    End With
                Case GetType(FormData).Name
                    newNode = New FormData(provider)
                    ' FormData carries only the file id of its own, from the FileID attribute.
                    DirectCast(newNode, FormData).FileId = GetInteger(currentElement, "FileID")
                Case GetType(FormFolder).Name
                    newNode = New FormFolder(provider)
                    With DirectCast(newNode, FormFolder)
                        .FileId = GetInteger(currentElement, "FileID")
                        ' FormFolder reads its file id, file status and parent lock every time,
                        ' without a presence check.
                        .FileStatusId = GetInteger(currentElement, "fileStatusId")
                        .ParentFileIsLocked = GetBoolean(currentElement, "parentFileIsLocked")
                    End With
                Case GetType(GeneralNotificationTypeNode).Name
                    newNode = New GeneralNotificationTypeNode(provider)
                Case GetType(GroupNode).Name
                    newNode = New GroupNode(provider)
                    With DirectCast(newNode, GroupNode)
                        If (currentElement.Attributes("isLocal") IsNot Nothing) Then
                            ' The group type is read from an attribute named isLocal and cast to
                            ' GroupTypes as an integer.
                            .GroupType = CType(GetInteger(currentElement, "isLocal"), Users.Group.GroupTypes)
                        End If
                        If (currentElement.Attributes("synchronizeSource") IsNot Nothing) Then
                            .SynchronizeSource = CType(GetInteger(currentElement, "synchronizeSource"), SynchronizeSource)
                        End If
                        If (currentElement.Attributes("sid") IsNot Nothing) Then
                            .Sid = GetString(currentElement, "sid")
                        End If
                        If (currentElement.Attributes("organizationalUnit") IsNot Nothing) Then
                            .OrganizationalUnit = GetBoolean(currentElement, "organizationalUnit")
                        End If
                        If (currentElement.Attributes("securityGroup") IsNot Nothing) Then
                            .SecurityGroup = GetBoolean(currentElement, "securityGroup")
                        End If
                        If (currentElement.Attributes("mailGroup") IsNot Nothing) Then
                            .MailGroup = GetBoolean(currentElement, "mailGroup")
                        End If
                    End With
                Case GetType(JournalItemNode).Name
                    newNode = New JournalItemNode(provider)
                    DirectCast(newNode, JournalItemNode).Alias = GetString(currentElement, "alias")
                Case GetType(NumberSeriesNode).Name
                    newNode = New NumberSeriesNode(provider)
                Case GetType(OU).Name
                    newNode = New OU(provider)
                Case GetType(OUFolder).Name
                    newNode = New OUFolder(provider)
                    ' OUFolder reads the OUID attribute without a presence check; InitializeNode
                    ' sets the same property from its ouId argument.
                    DirectCast(newNode, OUFolder).OUID = GetInteger(currentElement, "OUID")
                Case GetType(PersonNode).Name
                    newNode = New PersonNode(provider)
                    With DirectCast(newNode, PersonNode)
                        If (currentElement.Attributes("iconId") IsNot Nothing) Then
                            .IconId = GetInteger(currentElement, "iconId")
                        End If
                        If (currentElement.Attributes("contactTypeId") IsNot Nothing) Then
                            .ContactTypeId = GetInteger(currentElement, "contactTypeId")
                        End If
                        ' PersonNode reads primaryAddress every time and companyId, iconId,
                        ' contactTypeId and isShortcut only when present.
                        .PrimaryAddress = Users.Address.FromXml(provider, currentElement, "primaryAddress")
                        If (currentElement.Attributes("companyId") IsNot Nothing) Then
                            .CompanyId = GetInteger(currentElement, "companyId")
                        End If
                        If (currentElement.Attributes("isShortcut") IsNot Nothing) Then
                            .IsShortcut = GetBoolean(currentElement, "isShortcut")
                        End If
                    End With
                Case GetType(PhoneTypeNode).Name
                    newNode = New PhoneTypeNode(provider)
                Case GetType(ProfileContactTypeNode).Name
                    newNode = New ProfileContactTypeNode(provider)
                Case GetType(ProfileDocumentTypeNode).Name
                    newNode = New ProfileDocumentTypeNode(provider)
                Case GetType(ProfileFileTypeNode).Name
                    newNode = New ProfileFileTypeNode(provider)
                Case GetType(Root).Name
                    newNode = New Root(provider)
                    ' A Root node's image comes from the image attribute and is applied through
                    ' SetImage.
                    DirectCast(newNode, Root).SetImage(CType(GetInteger(currentElement, "image"), Images))
                Case GetType(TaskTypeNode).Name
                    newNode = New TaskTypeNode(provider)
                Case GetType(TemplateArchiveFolderNode).Name
                    newNode = New TemplateArchiveFolderNode(provider)
                    DirectCast(newNode, TemplateArchiveFolderNode).TemplateCount = GetInteger(currentElement, "templateCount")
                    DirectCast(newNode, TemplateArchiveFolderNode).FolderType = CType(GetInteger(currentElement, "folderType"), TemplateArchiveFolder.FolderTypes)
                Case GetType(TemplateFileType).Name
                    newNode = New TemplateFileType(provider)
                Case GetType(TemplateFolder).Name
                    newNode = New TemplateFolder(provider)
                Case GetType(TemplateGlobal).Name
                    newNode = New TemplateGlobal(provider)
                Case GetType(TemplateOU).Name
                    newNode = New TemplateOU(provider)
                Case GetType(TemplatePersonal).Name
                    newNode = New TemplatePersonal(provider)
                Case GetType(VirtualNode).Name
                    newNode = New VirtualNode(provider)
                Case GetType(TaskListNode).Name
                    newNode = New TaskListNode(provider)
                    ' The flag is read only when present, so TaskListNode keeps its default
                    ' otherwise.
                    If (currentElement.Attributes("inUseByNotifications") IsNot Nothing) Then
                        DirectCast(newNode, TaskListNode).InUseByNotifications = GetBoolean(currentElement, "inUseByNotifications")
                    End If
                Case GetType(MailListTypeNode).Name
                    newNode = New MailListTypeNode(provider)
                Case GetType(IconFolderNode).Name
                    newNode = New IconFolderNode(provider)
                Case GetType(IconNode).Name
                    newNode = New IconNode(provider)
                Case GetType(SearchNode).Name
                    newNode = New SearchNode(provider)
                Case GetType(TemplateMailRoot).Name
                    newNode = New TemplateMailRoot(provider)
                Case GetType(TemplateMailFolder).Name
                    newNode = New TemplateMailFolder(provider)
                Case GetType(TemplateReportRoot).Name
                    newNode = New TemplateReportRoot(provider)
                Case GetType(TemplateFavouritesRoot).Name
                    newNode = New TemplateFavouritesRoot(provider)
                Case GetType(TemplateBlankRoot).Name
                    newNode = New TemplateBlankRoot(provider)
                Case GetType(TemplateMeetingRequestRoot).Name
                    newNode = New TemplateMeetingRequestRoot(provider)
                Case GetType(TemplateTaskRoot).Name
                    newNode = New TemplateTaskRoot(provider)
                Case GetType(TemplateReportFolder).Name
                    newNode = New TemplateReportFolder(provider)
                Case GetType(TemplatePhraseLibraryRoot).Name
                    newNode = New TemplatePhraseLibraryRoot(provider)
                Case GetType(TemplatePhraseLibraryFolder).Name
                    newNode = New TemplatePhraseLibraryFolder(provider)
                Case GetType(FavouriteFolderNode).Name
                    newNode = New FavouriteFolderNode(provider)
                    With DirectCast(newNode, FavouriteFolderNode)
                        ' All favourite folder attributes are optional; tableId is cast to TableId
                        ' without a range check.
                        If (currentElement.Attributes("tableId") IsNot Nothing) Then
                            .TableId = CType(GetInteger(currentElement, "tableId"), TableId)
                        End If
                        If (currentElement.Attributes("hasChildDocuments") IsNot Nothing) Then
                            .HasChildDocuments = GetBoolean(currentElement, "hasChildDocuments")
                        End If
                        If (currentElement.Attributes("userId") IsNot Nothing) Then
                            .UserId = GetInteger(currentElement, "userId")
                        End If
                        If (currentElement.Attributes("userName") IsNot Nothing) Then
                            .UserName = GetString(currentElement, "userName")
                        End If
                        If (currentElement.Attributes("isShared") IsNot Nothing) Then
                            .IsShared = GetBoolean(currentElement, "isShared")
                        End If
                    End With
                Case GetType(OutlookSearchByNumberRootNode).Name
                    newNode = New OutlookSearchByNumberRootNode(provider)
                Case GetType(OutlookSearchByFreeTextRootNode).Name
                    newNode = New OutlookSearchByFreeTextRootNode(provider)
                Case GetType(OutlookSearchByContactRootNode).Name
                    newNode = New OutlookSearchByContactRootNode(provider)
                Case GetType(OutlookMatchingProjectsRootNode).Name
                    newNode = New OutlookMatchingProjectsRootNode(provider)
                Case GetType(OutlookFavouriteFolderRootNode).Name
                    newNode = New OutlookFavouriteFolderRootNode(provider)
                Case GetType(OutlookLastArchivedRootNode).Name
                    newNode = New OutlookLastArchivedRootNode(provider)
                Case GetType(OutlookMRURootNode).Name
                    newNode = New OutlookMRURootNode(provider)
                Case GetType(OutlookDestinationFolderRootNode).Name
                    newNode = New OutlookDestinationFolderRootNode(provider)
                Case GetType(LetterMailingListNode).Name
                    newNode = New LetterMailingListNode(provider)
                    If (currentElement.Attributes("isShared") IsNot Nothing) Then
                        DirectCast(newNode, LetterMailingListNode).IsShared = GetBoolean(currentElement, "isShared")
                    End If
                Case GetType(LetterMailingListEntryNode).Name
                    newNode = New LetterMailingListEntryNode(provider)
                Case GetType(SearchCriteriaNode).Name
                    newNode = New SearchCriteriaNode(provider)
                Case GetType(GlobalMenuNode).Name
                    newNode = New GlobalMenuNode(provider)
                Case GetType(TemplateMediaFolderReportRoot).Name
                    newNode = New TemplateMediaFolderReportRoot(provider)
                Case GetType(CountryNode).Name
                    newNode = New CountryNode(provider)
                Case GetType(TemplateAgendaRoot).Name
                    newNode = New TemplateAgendaRoot(provider)
                Case GetType(AgendaFolderNode).Name
                    newNode = New AgendaFolderNode(provider)
                Case GetType(AgendaCommitteeChildNode).Name
                    newNode = New AgendaCommitteeChildNode(provider)
                    ' The child kind is cast to AgendaCommitteeChild and read without a presence
                    ' check.
                    DirectCast(newNode, AgendaCommitteeChildNode).ChildType = CType(GetInteger(currentElement, "childType"), AgendaCommitteeChild)
                Case GetType(AgendaCommitteeNode).Name
                    newNode = New AgendaCommitteeNode(provider)

                    With DirectCast(newNode, AgendaCommitteeNode)
                        ' hasContent is read every time, while the publishing years and flags are
                        ' read only when present.
                        .HasContent = GetBoolean(currentElement, "hasContent")
                        If currentElement.Attributes("externalPublishFromYear") IsNot Nothing Then
                            .ExternalPublishFromYear = GetInteger(currentElement, "externalPublishFromYear")
                        End If
                        If currentElement.Attributes("externalPublishToYear") IsNot Nothing Then
                            .ExternalPublishToYear = GetInteger(currentElement, "externalPublishToYear")
                        End If
                        If currentElement.Attributes("enableExternalPublishing") IsNot Nothing Then
                            .EnableExternalPublishing = GetBoolean(currentElement, "enableExternalPublishing")
                        End If
                        If currentElement.Attributes("enableInternalPublishing") IsNot Nothing Then
                            .EnableInternalPublishing = GetBoolean(currentElement, "enableInternalPublishing")
                        End If
                        If currentElement.Attributes("enableFirstAgendaPublishing") IsNot Nothing Then
                            .EnableFirstAgendaPublishing = GetBoolean(currentElement, "enableFirstAgendaPublishing")
                        End If
                        If currentElement.Attributes("isAgendaPublishingNode") IsNot Nothing Then
                            .IsAgendaPublishingNode = GetBoolean(currentElement, "isAgendaPublishingNode")
                        End If
                    End With
                Case GetType(EmailGroupNode).Name
                    newNode = New EmailGroupNode(provider)
                    ' Expanded is read here without a presence check and read again in the shared
                    ' section below when the attribute exists; both reads use the same attribute,
                    ' so they agree.
                    DirectCast(newNode, EmailGroupNode).Expanded = GetBoolean(currentElement, "expanded")
                Case GetType(AgendaItemGroupNode).Name
                    newNode = New AgendaItemGroupNode(provider)
                    DirectCast(newNode, AgendaItemGroupNode).Expanded = GetBoolean(currentElement, "expanded")
                    DirectCast(newNode, AgendaItemGroupNode).FamilyAgendaItemId = GetInteger(currentElement, "familyAgendaItemId")
                Case GetType(EmailConversationGroupNode).Name
                    newNode = New EmailConversationGroupNode(provider)
                Case GetType(AgendaMeetingNode).Name
                    newNode = New AgendaMeetingNode(provider)
                    With DirectCast(newNode, AgendaMeetingNode)
                        ' Every meeting attribute is read without a presence check, including the
                        ' three dates and the status cast to AgendaMeetingStatus.
                        .AgendaCommitteeId = GetInteger(currentElement, "agendaCommitteeId")
                        .Location = GetString(currentElement, "location")
                        .Start = GetDate(currentElement, "start")
                        .End = GetDate(currentElement, "end")
                        .Ended = GetDate(currentElement, "ended")
                        .Info = GetString(currentElement, "info")
                        .Responsible = GetInteger(currentElement, "responsible")
                        .Status = CType(GetInteger(currentElement, "status"), Agenda.AgendaMeetingStatus)
                        .CreatedBy = GetInteger(currentElement, "createdBy")
                        .Created = GetDate(currentElement, "created")
                    End With
                Case GetType(NoteTypeNode).Name
                    newNode = New NoteTypeNode(provider)
                Case GetType(CurrencyNode).Name
                    newNode = New CurrencyNode(provider)
                    With DirectCast(newNode, CurrencyNode)
                        ' The currency flags are each read only when present.
                        If (currentElement.Attributes("hasRate") IsNot Nothing) Then
                            .HasRate = GetBoolean(currentElement, "hasRate")
                        End If
                        If (currentElement.Attributes("isQuoteCurrency") IsNot Nothing) Then
                            .IsQuoteCurrency = GetBoolean(currentElement, "isQuoteCurrency")
                        End If
                        If (currentElement.Attributes("enabled") IsNot Nothing) Then
                            .Enabled = GetBoolean(currentElement, "enabled")
                        End If
                    End With

                Case GetType(SeparatorNode).Name
                    newNode = New SeparatorNode(provider)

                Case GetType(ActiveAlertsNode).Name
                    newNode = New ActiveAlertsNode(provider)

                Case GetType(SnoozedAlertsNode).Name
                    newNode = New SnoozedAlertsNode(provider)

                Case GetType(CompletedAlertsNode).Name
                    newNode = New CompletedAlertsNode(provider)

                Case Else
                    ' A node class with no case here throws. A new node class needs its own case
                    ' here to be read back from XML.
                    Throw New NotImplementedException(String.Format("..\Fundamentals\Model\Nodes\Node.vb FromXml not implemented for TypeNode '{0}'", typeNameStr))
            End Select

            ' The shared attributes mirror ToXml. id, name, parent, parentNodeType and nodeType
            ' are read without a presence check, and the rest only when present. The nodeType
            ' value from the XML overwrites whatever value the constructor set.
            If (newNode IsNot Nothing) Then
                With newNode
                    .Id = GetInteger(currentElement, "id")
                    .Name = GetString(currentElement, "name")
                    If (currentElement.HasAttribute("nodeKind")) Then
                        .NodeKind = CType(GetInteger(currentElement, "nodeKind"), NodeKind)
                    End If
                    .Parent = GetInteger(currentElement, "parent")
                    .ParentNodeType = CType(GetInteger(currentElement, "parentNodeType"), NodeType)
                    If (currentElement.HasAttribute("toolTip")) Then
                        .ToolTip = GetString(currentElement, "toolTip")
                    End If
                    If (currentElement.HasAttribute("hasChildren")) Then
                        .HasChildren = GetBoolean(currentElement, "hasChildren")
                    End If
                    If (currentElement.HasAttribute("disabled")) Then
                        .Disabled = GetBoolean(currentElement, "disabled")
                    End If

                    .NodeType = CType(GetInteger(currentElement, "nodeType"), NodeType)
                    ' Child nodes are rebuilt from the childNodes section through the list's
                    ' FromXml, using provider.NodeBase.
                    .ChildNodes = GartaNiaObjectList(Of NodeBase).FromXml(provider.NodeBase, currentElement, "childNodes")
                    If (currentElement.HasAttribute("isNeedLoadTreeLevel")) Then
                        .IsNeedLoadTreeLevel = GetBoolean(currentElement, "isNeedLoadTreeLevel")
                    End If
                    If (currentElement.HasAttribute("isOverrideVisible")) Then
                        .IsOverrideVisible = GetBoolean(currentElement, "isOverrideVisible")
                    End If
                    If (currentElement.HasAttribute("isOverrideExpanded")) Then
                        .IsOverrideExpanded = GetBoolean(currentElement, "isOverrideExpanded")
                    End If
                    If (currentElement.HasAttribute("visible")) Then
                        .Visible = GetBoolean(currentElement, "visible")
                    End If
                    If (currentElement.HasAttribute("expanded")) Then
                        .Expanded = GetBoolean(currentElement, "expanded")
                    End If

                    If (currentElement.HasAttribute("hasImage")) Then
                        .HasImage = GetBoolean(currentElement, "hasImage")
                    End If
                    If (currentElement.HasAttribute("isOverrideColor")) Then
                        .IsOverrideColor = GetBoolean(currentElement, "isOverrideColor")
                    End If
                    If (currentElement.HasAttribute("color")) Then
                        ' FromArgb restores the colour from the integer written by ToXml;
                        ' -16777216, for example, comes back as opaque black.
                        .Color = Drawing.Color.FromArgb(GetInteger(currentElement, "color"))
                    End If
                    If (currentElement.HasAttribute("lastUsed")) Then
                        .LastUsed = GetDate(currentElement, "lastUsed")
                    End If
                    If (currentElement.Attributes("description") IsNot Nothing) Then
                        .Description = GetString(currentElement, "description")
                    End If
                    If (currentElement.Attributes("path") IsNot Nothing) Then
                        .Path = GetString(currentElement, "path")
                    End If
                    If (currentElement.Attributes("hasSpecialOutlookColor") IsNot Nothing) Then
                        .HasSpecialOutlookColor = GetBoolean(currentElement, "hasSpecialOutlookColor")
                    End If
                    If (currentElement.Attributes("columnView") IsNot Nothing) Then
                        ' Assigned through the setter, which also drops the cached relation. A
                        ' stored value other than -1 means ColumnView returns it without any
                        ' lookup.
                        .ColumnView = GetInteger(currentElement, "columnView")
                    End If
                    If (currentElement.Attributes("realParentId") IsNot Nothing) Then
                        .RealParentId = GetInteger(currentElement, "realParentId")
                    End If
                    If (currentElement.Attributes("realParentType") IsNot Nothing) Then
                        .RealParentType = CType(GetInteger(currentElement, "realParentType"), NodeType)
                    End If
                    If (currentElement.Attributes("treeNodeFontString") IsNot Nothing) Then
                        .TreeNodeFontString = GetString(currentElement, "treeNodeFontString")
                    End If
                    If (currentElement.Attributes("bold") IsNot Nothing) Then
                        .Bold = GetBoolean(currentElement, "bold")
                    End If

                End With
            End If

            ' Every '#' in the name becomes '_', so 'Q#3 report' becomes 'Q_3 report'. ToXml
            ' writes the name unchanged, so a round trip does not keep '#'.
            newNode.Name = newNode.Name.Replace("#"c, "_"c)

            Return newNode

        End Function

        ''' <summary>
        ''' Returns only Name, so anything that shows a node through ToString shows its display
        ''' name. NodeBaseToDebugString and the DebuggerDisplay attribute give fuller output.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function

        Public Shared Function InitializeNode(ByVal provider As GartaNia.Fundamentals.Model.Provider,
                                             ByVal nodeId As Integer,
                                             ByVal nodeType As NodeType,
                                             Optional ByVal parentId As Integer = 0,
                                             Optional ByVal parentNodeType As NodeType = nodeType.Unknown,
                                             Optional ByVal name As String = "",
                                             Optional ByVal isImageFolder As Model.FileFolder.FolderTypes = Model.FileFolder.FolderTypes.Regular,
                                             Optional ByVal fileId As Integer = 0,
                                             Optional ByVal statusId As Integer = 0,
                                             Optional ByVal ouId As Integer = 0,
                                             Optional ByVal locked As Boolean = False) As NodeBase

            Dim result As NodeBase = Nothing
            ' Builds an empty node of the class matching nodeType through that class's Create
            ' method; an unlisted nodeType returns Nothing. Root and VirtualRoot make a
            ' VirtualNode with no VirtualNodeType set. DocumentShortcut makes a Document and
            ' FileShortCut a File, without setting their shortcut flags. FileTypeInnerNode makes a
            ' FileTypeNode, and SourceFolder and FavouriteFolder both make a FavouriteFolderNode.
            Select Case nodeType
                Case nodeType.Root
                    result = VirtualNode.Create(provider)
                Case nodeType.VirtualRoot
                    result = VirtualNode.Create(provider)
                Case nodeType.Document
                    result = Document.Create(provider)
                Case nodeType.File
                    ' fileId, statusId and locked reach only File and FileFolder nodes. File takes
                    ' statusId as Status and locked as Locked. FileFolder takes them as
                    ' FileStatusId and ParentFileIsLocked, and also isImageFolder as FolderType.
                    ' ouId reaches only OUFolder.
                    result = File.Create(provider)
                    DirectCast(result, File).FileId = fileId
                    DirectCast(result, File).Status = statusId
                    DirectCast(result, File).Locked = locked
                Case nodeType.FileFolder
                    result = FileFolder.Create(provider)
                    DirectCast(result, Model.Nodes.FileFolder).FolderType = isImageFolder
                    DirectCast(result, Model.Nodes.FileFolder).FileId = fileId
                    DirectCast(result, Model.Nodes.FileFolder).FileStatusId = statusId
                    DirectCast(result, Model.Nodes.FileFolder).ParentFileIsLocked = locked
                Case nodeType.FileTypeFolder
                    result = FileTypeFolder.Create(provider)
                Case nodeType.FileTypeTemplateDocument
                    result = FileTypeTemplateDocument.Create(provider)
                Case nodeType.OU
                    result = OU.Create(provider)
                Case nodeType.OUFolder
                    result = OUFolder.Create(provider)
                    DirectCast(result, Model.Nodes.OUFolder).OUID = ouId
                Case nodeType.JournalItemNode
                    result = JournalItemNode.Create(provider)
                Case nodeType.TemplateFolder
                    result = TemplateFolder.Create(provider)
                Case nodeType.Address
                    result = AddressBookNode.Create(provider)
                    ' Where one class serves several node types, the type is set after Create;
                    ' this is done for Address, AddressBook_CompanyLevel and
                    ' AddressBook_PersonLevel, the last of which is built as a UserNode.
                    result.NodeType = nodeType
                Case nodeType.AddressBook 'for new Extension Sales  
                    result = AddressBookNode.Create(provider)
                Case nodeType.AddressBook_CompanyLevel
                    result = AddressBookNode.Create(provider)
                    result.NodeType = nodeType
                Case nodeType.AddressBook_PersonLevel
                    result = UserNode.Create(provider)
                    result.NodeType = nodeType
                Case nodeType.FavouritesAB
                    result = AddressBookNode.Create(provider)
                Case nodeType.SearchAB
                    result = AddressBookNode.Create(provider)
                Case nodeType.MailGroupsAB
                    result = AddressBookNode.Create(provider)
                Case nodeType.AddressTypeNode
                    result = AddressTypeNode.Create(provider)
                Case nodeType.EmailTypeNode
                    result = EmailTypeNode.Create(provider)
                Case nodeType.PhoneTypeNode
                    result = PhoneTypeNode.Create(provider)
                Case nodeType.DocumentTypeNode
                    result = DocumentTypeNode.Create(provider)
                Case nodeType.InteractionTypeNode 'Document Flow Folder
                    result = DocumentFlowTypeNode.Create(provider)
                Case nodeType.FileTypeNode
                    result = FileTypeNode.Create(provider)
                Case nodeType.FileTypeInnerNode
                    result = FileTypeNode.Create(provider)
                Case nodeType.DocumentStore
                    result = DocumentStoreNode.Create(provider)
                Case nodeType.DocumentShortcut
                    result = Document.Create(provider)
                Case nodeType.FileShortCut
                    result = File.Create(provider)
                Case nodeType.DesignerFormGroupNode
                    result = DesignerFormGroupNode.Create(provider)
                Case nodeType.DesignerFieldGroupNode
                    result = DesignerFieldGroupNode.Create(provider)
                Case nodeType.DesignerFieldNode
                    result = DesignerFieldNode.Create(provider)
                Case nodeType.ProfileContactTypeNode
                    result = ProfileContactTypeNode.Create(provider)
                Case nodeType.ProfileDocumentTypeNode
                    result = ProfileDocumentTypeNode.Create(provider)
                Case nodeType.ProfileFileTypeNode
                    result = ProfileFileTypeNode.Create(provider)
                Case nodeType.TaskTypeNode
                    result = TaskTypeNode.Create(provider)
                Case nodeType.GeneralNotificationTypeNode
                    result = GeneralNotificationTypeNode.Create(provider)
                Case nodeType.DesignerFormNode
                    result = DesignerModelFormNode.Create(provider)
                Case nodeType.NumberSeriesNode
                    result = NumberSeriesNode.Create(provider)
                Case nodeType.WebClientManagementFolder
                    result = VirtualNode.Create(provider)
                    ' The web client folders are all VirtualNodes, told apart only by
                    ' VirtualNodeType; WebClientSettingFolder maps to WebClientPageSettings.
                    DirectCast(result, VirtualNode).VirtualNodeType = VirtualNodeType.WebClientManagementFolder
                Case nodeType.WebClientAgreementFolder
                    result = VirtualNode.Create(provider)
                    DirectCast(result, VirtualNode).VirtualNodeType = VirtualNodeType.WebClientAgreementFolder
                Case nodeType.WebClientWorkCasesFolder
                    result = VirtualNode.Create(provider)
                    DirectCast(result, VirtualNode).VirtualNodeType = VirtualNodeType.WebClientWorkCasesFolder

                Case nodeType.WebClientSettingFolder
                    result = VirtualNode.Create(provider)
                    DirectCast(result, VirtualNode).VirtualNodeType = VirtualNodeType.WebClientPageSettings
                Case nodeType.ContactTypeNode
                    result = ContactTypeNode.Create(provider)
                Case nodeType.ContactTypeItemNode
                    result = ContactTypeItemNode.Create(provider)
                Case nodeType.FormFolder
                    result = FormFolder.Create(provider)
                Case nodeType.FormData
                    result = FormData.Create(provider)
                Case nodeType.AddressFormatNode
                    result = AddressFormatNode.Create(provider)
                Case nodeType.DocumentMenu
                    result = DocumentMenuNode.Create(provider)
                Case nodeType.FileMenu
                    result = FileMenuNode.Create(provider)
                Case nodeType.ContactMenu
                    result = ContactMenuNode.Create(provider)
                Case nodeType.TaskListNode
                    result = TaskListNode.Create(provider)
                Case nodeType.MailListTypeNode
                    result = MailListTypeNode.Create(provider)
                Case nodeType.GroupNode
                    result = GroupNode.Create(provider)
                Case nodeType.IconFolderNode
                    result = IconFolderNode.Create(provider)
                Case nodeType.IconNode
                    result = IconNode.Create(provider)
                Case nodeType.TemplateMailFolder
                    result = TemplateMailFolder.Create(provider)
                Case nodeType.TemplateMailRoot
                    result = TemplateMailRoot.Create(provider)
                Case nodeType.TemplateReportFolder
                    result = TemplateReportFolder.Create(provider)
                Case nodeType.TemplateReportRoot
                    result = TemplateReportRoot.Create(provider)
                Case nodeType.SourceFolder
                    result = FavouriteFolderNode.Create(provider)
                Case nodeType.FavouriteFolder
                    result = FavouriteFolderNode.Create(provider)
                Case nodeType.OutlookLetterMailingListNode
                    result = LetterMailingListNode.Create(provider)
                Case nodeType.OutlookLetterMailingListEntryNode
                    result = LetterMailingListEntryNode.Create(provider)
                Case nodeType.TemplateBlankRoot
                    result = TemplateBlankRoot.Create(provider)
                Case nodeType.TemplateMeetingRequestRoot
                    result = TemplateMeetingRequestRoot.Create(provider)
                Case nodeType.TemplateTaskRoot
                    result = TemplateTaskRoot.Create(provider)
                Case nodeType.TemplateMediaFolderReportRoot
                    result = TemplateMediaFolderReportRoot.Create(provider)
                Case NodeType.TemplateAgendaRoot
                    result = TemplateAgendaRoot.Create(provider)
                Case NodeType.TemplatePhraseLibrary
                    result = TemplatePhraseLibraryRoot.Create(provider)
                Case NodeType.TemplatePhraseLibraryFolder
                    result = TemplatePhraseLibraryFolder.Create(provider)
            End Select

            ' Id, parent, parent type and name are set last on every created node, so they
            ' overwrite anything that Create put there.
            If result IsNot Nothing Then
                result.Id = nodeId
                result.Parent = parentId
                result.ParentNodeType = parentNodeType
                result.Name = name
            End If

            Return result
        End Function

        Public Shared Function InitializeNodeForCCPContextMenuBuilder(ByVal provider As GartaNia.Fundamentals.Model.Provider,
                                                                      ByVal nodeId As Integer,
                                                                      ByVal nodeType As NodeType,
                                                                      ByVal parentNodeType As NodeType,
                                                                      ByVal folderType As Model.FileFolder.FolderTypes,
                                                                      ByVal fileStatusId As Integer) As NodeBase

            ' Builds a bare node for the context menu builder: parent id 0, an empty name, no file
            ' id or OU id, and unlocked, with only the folder type and file status passed through.
            ' A Document in a Media folder gets the '.jpg' extension. A DocumentShortcut, which
            ' InitializeNode builds as a plain Document, gets IsShortCut set so that shortcut
            ' checks on the result hold.
            Dim node = InitializeNode(provider,
                                       nodeId,
                                       nodeType,
                                       0,
                                       parentNodeType,
                                       String.Empty,
                                       folderType,
                                       0,
                                       fileStatusId,
                                       0,
                                       False)
            If nodeType = NodeType.Document Then
                If folderType = Model.FileFolder.FolderTypes.Media Then
                    DirectCast(node, Document).Extension = ".jpg"
                End If
            ElseIf nodeType = NodeType.DocumentShortcut Then
                DirectCast(node, Document).IsShortCut = True
            End If

            Return node
        End Function

        Public Shared Function LoadMixedObjectsMoveRootLevel(ByVal provider As GartaNia.Fundamentals.Model.Provider,
                                          ByVal MRUType As MostRecentlyUsedId,
                                          ByVal numberOfRecords As Integer,
                                          ByVal loadMRUFiles As Boolean,
                                          ByVal loadDocuments As Boolean) As GartaNiaObjectList(Of NodeBase)
            ' Like the tree loaders, the MRU and mixed-object helpers below only check the
            ' provider and forward their arguments unchanged. The move check forwards to a
            ' provider method named CheckMixedObjectsMoveAllowed.
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            Return provider.NodeBase.LoadMixedObjectsMoveRootLevel(MRUType,
                                                            numberOfRecords,
                                                            loadMRUFiles,
                                                            loadDocuments)
        End Function

        Public Shared Function LoadMixedObjectsKeywordAttachRootLevel(ByVal provider As GartaNia.Fundamentals.Model.Provider,
                                  ByVal numberOfRecords As Integer) As GartaNiaObjectList(Of NodeBase)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            Return provider.NodeBase.LoadMixedObjectsKeywordAttachRootLevel(numberOfRecords)
        End Function

        Public Shared Function MixedObjectsCheckMoveAllowed(ByVal provider As GartaNia.Fundamentals.Model.Provider,
                                                        ByVal moveNodeList As GartaNiaObjectList(Of NodeBase),
                                                        ByVal targetNode As NodeBase) As Boolean
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            Return provider.NodeBase.CheckMixedObjectsMoveAllowed(moveNodeList,
                                                            targetNode)
        End Function

        Public Shared Function MixedObjectsMove(ByVal provider As GartaNia.Fundamentals.Model.Provider,
                                                ByVal moveNodeList As GartaNiaObjectList(Of NodeBase),
                                                ByVal targetNode As NodeBase,
                                                Optional ByVal cultureName As String = "",
                                                Optional ByVal emailGroupType As EmailGroupType = EmailGroupType.Undefined) As Boolean

            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            Return provider.NodeBase.MixedObjectsMove(moveNodeList,
                                                      targetNode,
                                                      cultureName,
                                                      emailGroupType)
        End Function

        Public Function GetNodeOfflineState() As OfflineState
            ' Chooses by NodeType and then casts to the class, so a node whose NodeType says File,
            ' FileFolder or Document has to be of that class. Shortcut node types are not listed
            ' and return Unknown.
            Select Case CType(Me.NodeType, NodeType)
                Case nodeType.File
                    Return CType(Me, File).OfflineState
                Case nodeType.FileFolder
                    Return CType(Me, FileFolder).OfflineState
                Case nodeType.Document
                    Return CType(Me, Document).OfflineState
                Case Else
                    Return OfflineState.Unknown
            End Select
        End Function

        ''' <summary>
        ''' Chosen by runtime class, not by NodeType. A node of none of these classes returns -1.
        ''' </summary>
        Public Function GetFileId() As Integer 'For AccessControlList Permissions
            If TypeOf Me Is File Then Return CType(Me, File).FileId
            If TypeOf Me Is FileFolder Then Return CType(Me, FileFolder).FileId
            If TypeOf Me Is FormFolder Then Return CType(Me, FormFolder).FileId
            If TypeOf Me Is FormData Then Return CType(Me, FormData).FileId
            If TypeOf Me Is Document Then Return CType(Me, Document).FileId
            Return -1
        End Function

        ''' <summary>
        ''' Only File and Document carry a lock of their own; other classes give False. The parent
        ''' file lock is read separately through ParentFileIsLocked.
        ''' </summary>
        Public Function Locked() As Boolean
            If TypeOf Me Is File Then Return CType(Me, File).Locked
            If TypeOf Me Is Document Then Return CType(Me, Document).Locked
            Return False
        End Function
        ''' <summary>
        ''' FileFolder, Document and FormFolder carry the lock of the file they belong to. A File
        ''' has no such flag here and gives False.
        ''' </summary>
        Public Function ParentFileIsLocked() As Boolean
            If TypeOf Me Is FileFolder Then Return CType(Me, FileFolder).ParentFileIsLocked
            If TypeOf Me Is Document Then Return CType(Me, Document).ParentFileIsLocked
            If TypeOf Me Is FormFolder Then Return CType(Me, FormFolder).ParentFileIsLocked
            Return False
        End Function

        ''' <summary>
        ''' For a File only its own Locked counts, and for FileFolder and FormFolder only the parent
        ''' file lock. For a Document either lock makes the result True; other classes give False.
        ''' </summary>
        Public Function LockedOrParentFileLocked() As Boolean
            If TypeOf Me Is File Then Return CType(Me, File).Locked
            If TypeOf Me Is FileFolder Then Return CType(Me, FileFolder).ParentFileIsLocked
            If TypeOf Me Is FormFolder Then Return CType(Me, FormFolder).ParentFileIsLocked
            If TypeOf Me Is Document Then Return CType(Me, Document).Locked OrElse CType(Me, Document).ParentFileIsLocked
            Return False
        End Function

        ''' <summary>
        ''' File keeps its status in Status, while the other classes use FileStatusId. Other classes
        ''' give 0, unlike the -1 that GetFileId returns.
        ''' </summary>
        Public Function GetFileStatusId() As Integer
            If TypeOf Me Is File Then Return CType(Me, File).Status
            If TypeOf Me Is FileFolder Then Return CType(Me, FileFolder).FileStatusId
            If TypeOf Me Is Document Then Return CType(Me, Document).FileStatusId
            If TypeOf Me Is FormFolder Then Return CType(Me, FormFolder).FileStatusId
            Return 0
        End Function

        Public Function IsShortcut() As Boolean
            ' Decided by NodeType, not by class. Only NodeType File or Document reads the node's
            ' IsShortCut flag, so a node whose NodeType is FileShortCut or DocumentShortcut
            ' returns False here.
            Select Case NodeType
                Case NodeType.File
                    Return CType(Me, File).IsShortCut
                Case NodeType.Document
                    Return CType(Me, Document).IsShortCut
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' MemberwiseClone copies fields one level deep. The clone shares the ChildNodes list, the
        ''' cached relations and the resolved parent node with the original, while value fields such
        ''' as Id and _ColumnView are copied.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' Force to clear value in ColumnView property, to reload with new gotten from database property value
        ''' </summary>
        ''' <remarks>
        ''' Needs, when set ColumnView to new value on UI and then adding the node to the MRU, then wrong ColumnView will be loaded from the database or calculated.
        ''' </remarks>
        Public Sub UpdateColumnView()
            ' Putting -1 back makes the next ColumnView read run its lookups again. Unlike the
            ' setter, this keeps the cached user relation entry, so a lookup within the same
            ' minute can reuse it.
            _ColumnView = NO_RELATION_USER_VIEW_IN_DB
        End Sub

        Public Shared Function Debug_GetInfo(ByVal nodeBaseArg As NodeBase) As String
            If nodeBaseArg Is Nothing Then Return String.Empty

            ' Debug_CheckNode runs first; any text it returns is placed at the top, between a
            ' warning line and a separator line.
            Dim resultStr As String = nodeBaseArg.Debug_CheckNode()
            Dim strBuilder As New System.Text.StringBuilder()
            If Not String.IsNullOrEmpty(resultStr) Then
                strBuilder.AppendLine("!!!!!!!! Wrong node !!!!!!!!")
                strBuilder.AppendLine(resultStr)
                strBuilder.AppendLine("~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~")
            End If
            ' Lists the public instance properties of NodeBase that have a setter, inherited ones
            ' included, sorted by name. Properties declared only on derived classes are left out,
            ' because the type is fixed to NodeBase rather than taken from the argument.
            Dim properties = (From p As System.Reflection.PropertyInfo In GetType(NodeBase).GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                              Where p.CanWrite
                               Order By p.Name Ascending)

            For Each propertyInf In properties
                Try
                    ' GetValue runs each getter, so ColumnView can start its full lookup and
                    ' ChildNodes creates an empty list when none exists. An exception from any
                    ' getter is written into the output, and the loop continues.
                    Dim propertyValue As Object = propertyInf.GetValue(nodeBaseArg, Nothing)
                    ' Only the type names in the first list are printed, through ToString. The
                    ' second list and every unlisted type are skipped without output.
                    Select Case propertyInf.PropertyType.Name
                        Case "Int32", "Int64", "Boolean", "String", "NodeType", "UserInformation",
                    "Images", "ImageResolution",
                    "OfflineState", "LinkType", "DocumentUsageTypes", "DocumentType",
                    "SynchronizeSource", "DateTime"

                            If propertyValue IsNot Nothing Then
                                strBuilder.AppendLine(propertyInf.Name & " - " & propertyValue.ToString)
                            Else
                                strBuilder.AppendLine(propertyInf.Name & " - null")
                            End If
                        Case "Bitmap", "Icon", "DocumentStatus", "NodeBase", "Object"
                            ' Not printed
                    End Select

                Catch ex As Exception
                    strBuilder.AppendLine("!!! Exception in Debug_GetInfo: " & ex.ToString)
                End Try
            Next

            Return strBuilder.ToString()
        End Function

        ''' <summary>
        ''' Returns an empty string at this level. An override that finds a problem returns text,
        ''' which Debug_GetInfo then puts under its warning header.
        ''' </summary>
        Public Overridable Function Debug_CheckNode() As String
            Return String.Empty
        End Function


        Public Shared Function Debug_GetInfoForAdvTree(ByVal nodeBaseArg As NodeBase) As String
            ' Any exception while building the text is swallowed, and empty text is returned
            ' instead. ChildNodes is always non-null here, because its getter creates a list when
            ' needed.
            Try
                If nodeBaseArg Is Nothing Then Return String.Empty
                Dim strBuilder As New System.Text.StringBuilder()

                strBuilder.AppendLine(String.Format("Id: {0}", nodeBaseArg.Id.ToString()))
                If Not String.IsNullOrEmpty(nodeBaseArg.Name) Then
                    strBuilder.AppendLine(String.Format("Name: {0}", nodeBaseArg.Name))
                Else
                    strBuilder.AppendLine("Name: null")
                End If
                strBuilder.AppendLine(String.Format("AutoExpand: {0}", nodeBaseArg.AutoExpand.ToString()))
                strBuilder.AppendLine(String.Format("Expanded: {0}", nodeBaseArg.Expanded.ToString()))
                strBuilder.AppendLine(String.Format("HasChildren: {0}", nodeBaseArg.HasChildren.ToString()))
                strBuilder.AppendLine(String.Format("HasImage: {0}", nodeBaseArg.HasImage.ToString()))
                strBuilder.AppendLine(String.Format("Visible: {0}", nodeBaseArg.Visible.ToString()))

                strBuilder.AppendLine(String.Format("NodeType: {0}({1})", nodeBaseArg.NodeType.ToString(), CInt(nodeBaseArg.NodeType).ToString()))
                If Not nodeBaseArg.ChildNodes Is Nothing Then
                    strBuilder.AppendLine(String.Format("ChildNodes.Count: {0}", nodeBaseArg.ChildNodes.Count.ToString()))
                Else
                    strBuilder.AppendLine("ChildNodes: null")
                End If

                Return strBuilder.ToString()
            Catch ex As Exception
            End Try
            Return String.Empty
        End Function

        Private Function CheckColumnView(ExplorerViewId As Integer) As Boolean
            ' Loads the explorer view by id and accepts it only if the view allows this node's
            ' type. OU, OUFolder, File or FileShortCut, and FileFolder each have their own flag,
            ' and a ContactTypeItemNode needs an address book view. A missing view or any other
            ' node type gives False, so ColumnView skips that value.
            Dim e = Model.Explorers.ExplorerView.LoadById(Me.Provider, ExplorerViewId, True)
            If Not e Is Nothing Then
                If NodeType = NodeType.OU Then Return e.AllowOnOU
                If NodeType = NodeType.OUFolder Then Return e.AllowOnOUFolder
                If NodeType = NodeType.File OrElse NodeType = NodeType.FileShortCut Then Return e.AllowOnFile
                If NodeType = NodeType.FileFolder Then Return e.AllowOnFileFolder
                If NodeType = NodeType.ContactTypeItemNode Then Return e.Type = Model.Explorers.ExplorerView.ExplorerViewType.AddressBook
            End If
            Return False
        End Function


        Public Function IsNodeTypeSupportedForDocumentImport() As Boolean
            ' True for the daily mail virtual node and for File and FileFolder objects, tested by
            ' class. Other nodes, Documents and FormFolders among them, give False.
            Dim result As Boolean = False
            If Me.IsDailyMailNode Then
                result = True
            ElseIf TypeOf Me Is File Then
                result = True
            ElseIf TypeOf Me Is FileFolder Then
                result = True
            End If
            Return result
        End Function

        Function AttachAsDNOAllowed() As Boolean
            ' Tests NodeType against AllowedToAttachAsDNO, so the result depends on the list's
            ' contents, not on the node's class.
            Return NodeBase.AllowedToAttachAsDNO.Contains(Me.NodeType)
        End Function

        ''' <summary>
        ''' Single-entry cache for GetRelationForUserAndNode: T1Prop holds the lookup key and T2Prop
        ''' the relation found, which may be Nothing. Only GetRelationForUserAndNode fills it, and
        ''' the ColumnView setter clears it.
        ''' </summary>
        Private _LastLoadedExplorerViewUserRelation As PseudoTuple(Of String, ExplorerViewUserRelation)
        Public Property LastLoadedExplorerViewUserRelation As PseudoTuple(Of String, ExplorerViewUserRelation)
            Get
                Return _LastLoadedExplorerViewUserRelation
            End Get
            Private Set(ByVal value As PseudoTuple(Of String, ExplorerViewUserRelation))
                _LastLoadedExplorerViewUserRelation = value
            End Set
        End Property

        Function GetRelationForUserAndNode(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal userId As Integer, ByVal recordId As Integer, ByVal nodeTypeId As Integer) As ExplorerViewUserRelation
            Dim r As ExplorerViewUserRelation = Nothing
            Dim s As String = String.Empty
            Try
                ' User 5, node Id 12 and type 3 at 14:32 on the 7th give the key '5_12_3_071432'.
                ' Because the key includes day, hour and minute, an entry matches only within the
                ' same minute, so repeated reads close together share one database lookup. The key
                ' uses this node's Id, not recordId; ColumnView passes Me.Id for both.
                s = String.Format("{0}_{1}_{2}_{3}", userId.ToString, Id.ToString, nodeTypeId.ToString, Date.Now.ToString("ddHHmm"))
            Catch ex As Exception
                Log.LogException.ThrowDebugExceptionFromClient(provider, ex, True)
            End Try
            Dim Found As Boolean = False
            ' A hit needs a non-empty key on both sides. If building the key failed, s stays empty
            ' and every call goes to the database without caching.
            If Not LastLoadedExplorerViewUserRelation Is Nothing Then
                If Not String.IsNullOrEmpty(LastLoadedExplorerViewUserRelation.T1Prop) AndAlso Not String.IsNullOrEmpty(s) AndAlso LastLoadedExplorerViewUserRelation.T1Prop = s Then
                    r = LastLoadedExplorerViewUserRelation.T2Prop
                    Found = True
                End If
            End If

            If Not Found Then
                ' The result is cached even when it is Nothing, so a missing relation is not
                ' looked up again until the key's minute changes or the ColumnView setter clears
                ' the cache.
                r = ExplorerViewUserRelation.GetRelationForUserAndNode(provider, userId, recordId, nodeTypeId)
                If Not String.IsNullOrEmpty(s) Then LastLoadedExplorerViewUserRelation = New PseudoTuple(Of String, ExplorerViewUserRelation)(s, r)
            End If

            Return r
        End Function

    End Class

End Namespace
