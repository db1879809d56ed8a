' Represents one keyboard shortcut binding (action, key combination, node type, record id) and
' also holds the shared, process-wide shortcut tables that the rest of the program queries.
' ReloadSettingAndUserPreferencesHotKeys parses the admin and user HotKeys setting XML into two
' dictionaries keyed by HotKeyEditedItemKey. It then rebuilds a reverse map from each key
' combination to every item key bound to it, filling gaps with defaults read from the
' HotKeyActionAttribute on each HotKeyAction member. Lookups such as GetShortCut and
' GetListActionsByKeyEventArgsNew read these shared tables, which stay Nothing until that reload
' has run; until then, shortcuts resolve only to attribute defaults or to empty lists. Individual
' HotKey objects serialize to and from XML attributes, and helper routines format, compare and
' filter key combinations.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.ExternalPublish
Imports GartaNia.Fundamentals.Model.License

Namespace Model.HotKeys
    ''' <summary>
    ''' A HotKey instance is a plain value holder on top of GartaNiaObject. All lookup and conflict
    ''' logic lives in the Shared members further down, which work on HotKeyEditedItemKey and Keys
    ''' values rather than on instances.
    ''' </summary>
    Public Class HotKey
        Inherits GartaNiaObject
#Region "Business logic"

        ''' <summary>
        ''' Only provider is checked. Action, key data, node type and record id are stored exactly
        ''' as given, with no range checks, so any integer cast to these enums passes through.
        ''' FromXml also builds its objects here, so both creation paths share the provider check.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider, ByVal action As HotKeyAction, ByVal keyData As Keys, ByVal nodeType As GartaNia.Fundamentals.Enums.NodeType, ByVal recordId As Integer) As HotKey
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim newObject As New HotKey(provider) With {.Action = action, .KeyData = keyData, .NodeType = nodeType, .RecordId = recordId}
            Return newObject
        End Function

#End Region

#Region "IReloadable"

        ''' <summary>
        ''' Instances carry no loaded state beyond their four properties, so there is nothing to
        ''' refresh. The shared tables are rebuilt by ReloadSettingAndUserPreferencesHotKeys
        ''' instead.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Friend visibility means code outside this assembly obtains instances only through Create
        ''' or FromXml.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region " Properties "

        Private _Action As HotKeyAction
        Public Property Action() As HotKeyAction
            Get
                Return _Action
            End Get
            Set(ByVal value As HotKeyAction)
                _Action = CType(value, HotKeyAction)
            End Set
        End Property

        Private _KeyData As Keys
        Public Property KeyData() As Keys
            Get
                Return _KeyData
            End Get
            Set(ByVal value As Keys)
                _KeyData = CType(value, Keys)
            End Set
        End Property

        ''' <summary>
        ''' Defaults to the zero value of NodeType, which is the same fallback FromXml uses when the
        ''' nodeType attribute is missing.
        ''' </summary>
        Private _NodeType As GartaNia.Fundamentals.Enums.NodeType = CType(0, GartaNia.Fundamentals.Enums.NodeType)
        Public Property NodeType() As GartaNia.Fundamentals.Enums.NodeType
            Get
                Return _NodeType
            End Get
            Set(ByVal value As GartaNia.Fundamentals.Enums.NodeType)
                _NodeType = CType(value, GartaNia.Fundamentals.Enums.NodeType)
            End Set
        End Property

        ''' <summary>
        ''' The default of -1 matches the FromXml fallback. ObjectNameByHotKeyEditedItemKey rejects
        ''' any RecordId at or below zero, so a binding that keeps this default never resolves to an
        ''' object name.
        ''' </summary>
        Private _RecordId As Integer = -1
        Public Property RecordId() As Integer
            Get
                Return _RecordId
            End Get
            Set(ByVal value As Integer)
                _RecordId = CType(value, Integer)
            End Set
        End Property

        ''' <summary>
        ''' Tests the Control modifier bit inside KeyData. For example, ShortCut.CtrlShiftA is
        ''' 196673; 196673 And 131072 (Keys.Control) gives 131072, so Control is True, while Alt
        ''' (262144) tests False.
        ''' </summary>
        Public ReadOnly Property Control() As Boolean
            Get
                Return (Me.KeyData And Keys.Control) = Keys.Control
            End Get
        End Property

        Public ReadOnly Property Alt() As Boolean
            Get
                Return (Me.KeyData And Keys.Alt) = Keys.Alt
            End Get
        End Property

        Public ReadOnly Property Shift() As Boolean
            Get
                Return (Me.KeyData And Keys.Shift) = Keys.Shift
            End Get
        End Property

        ''' <summary>
        ''' Returns KeyData with the Control, Shift and Alt bits removed, leaving the plain key code
        ''' used by FormatShortCut.
        ''' </summary>
        Public ReadOnly Property Letter() As Keys
            Get
                Return GetLetterByKeyData(Me.KeyData)
            End Get
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' Writes all four properties as integer attributes on top of the base element. Enums are
        ''' stored by numeric value, so the saved HotKeys settings depend on HotKeyAction and Keys
        ''' values keeping their numbers.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim ret As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(ret, "action", CInt(Me.Action))
            SetAttribute(ret, "keyData", CInt(Me.KeyData))
            SetAttribute(ret, "nodeType", CInt(Me.NodeType))
            SetAttribute(ret, "recordId", Me.RecordId)
            Return ret
        End Function

        ''' <summary>
        ''' Reads the integer attributes back into enums and rebuilds the object through Create. For
        ''' example, an element with action="6" and keyData="131139" and no other attributes yields
        ''' Copy bound to CtrlC, with NodeType 0 and RecordId -1.
        ''' </summary>
        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As HotKey
            Dim readAction As HotKeyAction = CType(GetInteger(currentElement, "action"), HotKeyAction)
            Dim readKeyData As Keys = CType(GetInteger(currentElement, "keyData"), Keys)
            Dim readNodeType As GartaNia.Fundamentals.Enums.NodeType = CType(0, GartaNia.Fundamentals.Enums.NodeType)
            Dim readRecordId As Integer = -1
            ' nodeType and recordId are optional. Elements that omit them keep the same defaults
            ' as the fields, whereas action and keyData are always read through GetInteger.
            If currentElement.Attributes("nodeType") IsNot Nothing Then readNodeType = CType(GetInteger(currentElement, "nodeType"), GartaNia.Fundamentals.Enums.NodeType)
            If currentElement.Attributes("recordId") IsNot Nothing Then readRecordId = CType(GetInteger(currentElement, "recordId"), Integer)
            Return Create(provider, readAction, readKeyData, readNodeType, readRecordId)
        End Function

        ''' <summary>
        ''' Shows the binding as readable text, such as "Ctrl + C", rather than the object's type
        ''' name.
        ''' </summary>
        Public Overloads Overrides Function ToString() As String
            Return FormatShortCut(KeyData)
        End Function

#End Region

#Region " Shared "

#Region " Setting/User Preferences "

        ''' <summary>
        ''' Rebuilds all three shared tables in a fixed order: the admin dictionary, then the user
        ''' dictionary, then the reverse map. The reverse map reads both dictionaries, so it has to
        ''' come last. Anything that changes the HotKeys setting must call this again before the new
        ''' bindings are seen.
        ''' </summary>
        Public Shared Sub ReloadSettingAndUserPreferencesHotKeys(ByVal provider As Provider)
            ' The admin-level value of the HotKeys setting is parsed into _SettingHotKeysDict. A
            ' null or empty value gives an empty dictionary, not Nothing.
            Dim hotKeyStringSettingByXML As String = Settings.AllSettings(Setting.SettingEnum.HotKeys).Value(Setting.TypeSetting.AdminSetting, False)
            _SettingHotKeysDict = ConvertStringToHotKeyDictionary(provider, hotKeyStringSettingByXML)

            ' The user-level value of the same setting feeds _PreferencesHotKeysDict, whose
            ' entries take precedence over admin entries in every lookup.
            Dim hotKeyStringUserPreferencesByXML As String = Settings.AllSettings(Setting.SettingEnum.HotKeys).Value(Setting.TypeSetting.UserSetting, True)

            '16975: Usunięcie skrótów niezdefiniowanych 
            If _PreferencesHotKeysDict IsNot Nothing Then
                ' Clears the existing dictionary in place. Any caller still holding the reference
                ' returned by PreferencesHotKeysDict sees it emptied, even if a new dictionary
                ' replaces it just below.
                _PreferencesHotKeysDict.Clear()
            End If
            ' When the user value equals the text of 10000, no parsing happens. The preference
            ' dictionary stays cleared, or Nothing if it was never built, so admin settings and
            ' attribute defaults decide every shortcut.
            If hotKeyStringUserPreferencesByXML = 10000.ToString() Then
                'Obsługa takiego dziwnego przypadku 17736: Sterowanie "Zauważono skróty klawiszowe, które odpowiadają jednej akcji brak!"
            Else
                _PreferencesHotKeysDict = ConvertStringToHotKeyDictionary(provider, hotKeyStringUserPreferencesByXML)
            End If
            ' Runs only after both dictionaries are assigned, because the reverse map is derived
            ' from them.
            ShortCutActionListDictReload(provider)
        End Sub

        ''' <summary>
        ''' Exposes the live shared dictionary rather than a copy. It is Nothing until the first
        ''' reload.
        ''' </summary>
        Public Shared ReadOnly Property SettingHotKeysDict As Dictionary(Of HotKeyEditedItemKey, Keys)
            Get
                Return _SettingHotKeysDict
            End Get
        End Property

        ''' <summary>
        ''' UnknownKey is short-circuited to Keys.None. A missing dictionary or a missing entry also
        ''' yields Keys.None, so callers cannot tell "not configured" from "bound to nothing".
        ''' </summary>
        Public Shared Function GetSettingKeys(ByVal hotKeyEditedItemKey As HotKeyEditedItemKey) As Keys
            If hotKeyEditedItemKey = HotKeyEditedItemKey.UnknownKey Then Return Keys.None

            If SettingHotKeysDict IsNot Nothing Then
                If SettingHotKeysDict.ContainsKey(hotKeyEditedItemKey) Then
                    Return SettingHotKeysDict(hotKeyEditedItemKey)
                End If
            End If
            Return Keys.None
        End Function

        ''' <summary>
        ''' Same contract as SettingHotKeysDict, but for user-level entries; it may also be Nothing
        ''' or an emptied dictionary after a reload.
        ''' </summary>
        Public Shared ReadOnly Property PreferencesHotKeysDict As Dictionary(Of HotKeyEditedItemKey, Keys)
            Get
                Return _PreferencesHotKeysDict
            End Get
        End Property

        ''' <summary>
        ''' A method that returns keys defined by the user on thier own
        ''' </summary>
        ''' <param name="hotKeyEditedItemKey">HotKeyEditedItemKey - key (class contains RecordId and Action required to edit hotkey)</param>
        ''' <returns>User shortcut</returns>
        ''' <remarks></remarks>
        Public Shared Function GetUserPreferencesKeyData(ByVal hotKeyEditedItemKey As HotKeyEditedItemKey) As Keys
            ' Unlike GetSettingKeys there is no UnknownKey shortcut here; an unknown key is looked
            ' up like any other and normally falls through to Keys.None.
            If PreferencesHotKeysDict IsNot Nothing Then
                If PreferencesHotKeysDict.ContainsKey(hotKeyEditedItemKey) Then
                    Return PreferencesHotKeysDict(hotKeyEditedItemKey)
                End If
            End If
            Return Keys.None
        End Function

        ''' <summary>
        ''' Pass-through alias of GetUserPreferencesKeyData, with the same Nothing and missing-entry
        ''' behaviour.
        ''' </summary>
        Public Shared Function GetUserPreferencesKeys(ByVal hotKeyEditedItemKey As HotKeyEditedItemKey) As Keys
            Return GetUserPreferencesKeyData(hotKeyEditedItemKey)
        End Function

        ''' <summary>
        ''' Turns setting XML into a map from item key to Keys. Each HotKey's Action, NodeType and
        ''' RecordId form the key, and its KeyData forms the value.
        ''' </summary>
        Private Shared Function ConvertStringToHotKeyDictionary(ByVal provider As Provider, _
                                                                ByVal hotKeyFromXML As String) As Dictionary(Of HotKeyEditedItemKey, Keys)

            Dim result As New Dictionary(Of HotKeyEditedItemKey, Keys)

            ' Null or empty text returns a fresh empty dictionary, so callers of the reload never
            ' receive Nothing from this path.
            If String.IsNullOrEmpty(hotKeyFromXML) Then
                Return result
            End If

            Dim hotKeyList As GartaNiaObjectList(Of HotKey)
            ' Any exception from parsing is swallowed, which leaves hotKeyList as Nothing.
            ' Malformed XML therefore produces an empty dictionary instead of stopping the reload.
            Try
                hotKeyList = GartaNiaObjectList(Of HotKey).FromXmlString(provider.HotKey, hotKeyFromXML)
            Catch ex As Exception

            End Try

            If hotKeyList IsNot Nothing Then
                ' Sorting by Action fixes the order in which entries are visited before duplicates
                ' are dropped below.
                hotKeyList.Sort("Action", System.ComponentModel.ListSortDirection.Ascending)
                For Each item As HotKey In hotKeyList
                    Dim editedItemKey = New HotKeyEditedItemKey(item.Action, item.NodeType, item.RecordId)
                    ' When two entries produce an equal item key, only the first one reached after
                    ' the sort is kept. For example, two saved bindings for the same action, node
                    ' type and record id, one CtrlK and one CtrlQ, leave a single entry.
                    If Not result.ContainsKey(editedItemKey) Then
                        result.Add(editedItemKey, item.KeyData)
                    End If
                Next item
            End If
            Return result

        End Function

        ''' <summary>
        ''' A method that returns key defined by the user - dictionary from client
        ''' </summary>
        ''' <param name="keyDataInt">Key convert to int</param>
        ''' <returns>List HotKeyAction </returns>
        ''' <remarks></remarks>
        <Obsolete("JD 55557: Method GetListActionsByKeyEventArgs is obsolete", False)>
        Public Shared Function GetListActionsByKeyEventArgs(ByVal keyDataInt As Integer) As List(Of HotKeyAction)
            ' Looks up the reverse map for the integer key combination and returns the distinct
            ' actions bound to it. For example, with default bindings, CtrlN maps to both
            ' AddNewItem and CreateNewNote, so both actions come back. Keys.None, a missing map or
            ' an unbound combination gives an empty list.
            Dim keyArg As Keys = Keys.None
            Dim ResultList As New List(Of HotKeyAction)
            keyArg = CType(keyDataInt, Keys)

            If (keyArg <> Keys.None) AndAlso
                ShortCutActionListDict IsNot Nothing Then

                If ShortCutActionListDict.ContainsKey(keyArg) Then
                    Dim ListActionKeyString As List(Of HotKeyEditedItemKey) = ShortCutActionListDict(keyArg)
                    If (ListActionKeyString IsNot Nothing) AndAlso (ListActionKeyString.Count > 0) Then
                        For Each ActionKeyString As HotKeyEditedItemKey In ListActionKeyString
                            ' Several item keys can share one action, such as the same action for
                            ' different record ids. The Contains check reports that action once.
                            If Not ResultList.Contains(ActionKeyString.Action) Then
                                ResultList.Add(ActionKeyString.Action)
                            End If
                        Next
                    End If
                End If
            End If

            If ResultList Is Nothing Then
                ResultList = New List(Of HotKeyAction)
            End If
            Return ResultList
        End Function

        ''' <summary>
        ''' Returns the list held in the reverse map itself, not a copy, so a caller that modifies
        ''' it changes the shared map until the next reload. A miss returns a new empty list.
        ''' </summary>
        Public Shared Function GetListActionsByKeyEventArgsNew(ByVal keyDataInt As Integer) As List(Of HotKeyEditedItemKey)
            Dim keyArg As Keys = Keys.None
            keyArg = CType(keyDataInt, Keys)
            Dim emptyList As List(Of HotKeyEditedItemKey)

            If (keyArg <> Keys.None) AndAlso
                ShortCutActionListDict IsNot Nothing AndAlso
                ShortCutActionListDict.ContainsKey(keyArg) Then
                Return ShortCutActionListDict(keyArg)
            Else
                If emptyList Is Nothing Then
                    emptyList = New List(Of HotKeyEditedItemKey)
                End If
                Return emptyList
            End If
        End Function

        ''' <summary>
        ''' A method that returns key defined by the user - dictionary from client
        ''' </summary>
        ''' <returns>List HotKeyAction</returns>
        ''' <remarks></remarks>
        Public Shared Function GetListActionsByKeyEventArgsNew(ByVal shortCutArg As Keys) As List(Of HotKeyEditedItemKey)

            ' Keys-typed twin of the integer overload with the same rules: Keys.None, a missing
            ' map or an unbound combination yields a new empty list. A hit returns the map's own
            ' list.
            If (shortCutArg <> Keys.None) AndAlso
                ShortCutActionListDict IsNot Nothing AndAlso
                ShortCutActionListDict.ContainsKey(shortCutArg) Then
                Return ShortCutActionListDict(shortCutArg)
            Else
                Return New List(Of HotKeyEditedItemKey)
            End If
        End Function

        ''' <summary>
        ''' Builds ShortCutActionListDict with user entries first, admin entries second and
        ''' attribute defaults last. hotKeyActionAddedList records every item key placed so far, so
        ''' a later source cannot rebind it. For example, if the user binds the Copy item key to
        ''' CtrlK and the admin setting binds an equal item key to CtrlQ, only CtrlK maps to it. The
        ''' default CtrlC is not added either, because Copy already appears in the list.
        ''' </summary>
        Private Shared Sub ShortCutActionListDictReload(ByVal provider As Provider)
            ShortCutActionListDictClear()
            Dim hotKeyActionAddedList As New List(Of HotKeyEditedItemKey)
            'UP: Konfilkty skrótów klawiszowych: tworzymy listę dodawanych skrótów akcji
            ShortCutActionListDictAddFromActionShortCutDict(provider, PreferencesHotKeysDict, hotKeyActionAddedList)
            'DOWN: Konfilkty skrótów klawiszowych: tworzymy listę dodawanych skrótów akcji
            ShortCutActionListDictAddFromActionShortCutDict(provider, SettingHotKeysDict, hotKeyActionAddedList)

            ' The defaults pass visits every HotKeyAction member except Unknown and members marked
            ' Obsolete.
            For Each action As HotKeyAction In CType([Enum].GetValues(GetType(HotKeyAction)), HotKeyAction())
                If action <> HotKeyAction.Unknown Then
                    Dim itemObsolete As ObsoleteAttribute = Nothing
                    ' The Obsolete check runs before GetDefaultKeyData, so obsolete members never
                    ' reach the attribute lookup.
                    If Not AttributeMethods.TryGetAttribute(Of ObsoleteAttribute, HotKeyAction)(itemObsolete, action) Then
                        ' The check works at action level. Any item key already placed for this
                        ' action, whatever its node type or record id, suppresses the default for
                        ' the whole action.
                        If AddedHotKeyEditedItemKeyListContainsAction(provider, hotKeyActionAddedList, action) = False Then
                            Dim defaultKeys As Keys = GetDefaultKeyData(action)
                            If defaultKeys <> Keys.None Then
                                ' Defaults are registered under the single item key that
                                ' GetItemForNotMultipleAction derives from the action alone.
                                Dim editedItemKey As HotKeyEditedItemKey = HotKeyEditedItemKey.GetItemForNotMultipleAction(action)

                                HotKeyEditedItemKeyListCheckOrAdd(provider, defaultKeys, editedItemKey, hotKeyActionAddedList)
                            End If
                        End If
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' Creates the map on first use and clears it afterwards. HotKeyEditedItemKeyListCheckOrAdd
        ''' relies on this having run, because it dereferences ShortCutActionListDict without a
        ''' Nothing check.
        ''' </summary>
        Private Shared Sub ShortCutActionListDictClear()
            If ShortCutActionListDict Is Nothing Then
                ShortCutActionListDict = New Dictionary(Of Keys, List(Of HotKeyEditedItemKey))
            Else
                ShortCutActionListDict.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Copies one source dictionary into the reverse map. Entries with action Unknown, entries
        ''' bound to Keys.None, and item keys already placed by an earlier source are skipped. A
        ''' Nothing or empty source does nothing.
        ''' </summary>
        Private Shared Sub ShortCutActionListDictAddFromActionShortCutDict(ByVal provider As Provider, _
                                                                           ByVal hotKeyEditedItemKeyShortCutDict As Dictionary(Of HotKeyEditedItemKey, Keys), _
                                                                           ByRef addedHotKeyEditedItemKeyList As List(Of HotKeyEditedItemKey))
            If hotKeyEditedItemKeyShortCutDict Is Nothing OrElse hotKeyEditedItemKeyShortCutDict.Count = 0 Then Exit Sub
            For Each editedItemKey As HotKeyEditedItemKey In hotKeyEditedItemKeyShortCutDict.Keys
                If editedItemKey.Action <> HotKeyAction.Unknown Then
                    ' This check is what gives user entries precedence over admin entries for the
                    ' same item key.
                    If addedHotKeyEditedItemKeyList.Contains(editedItemKey) = False Then
                        Dim shortCutKey As Keys = hotKeyEditedItemKeyShortCutDict(editedItemKey)
                        If shortCutKey <> Keys.None Then
                            HotKeyEditedItemKeyListCheckOrAdd(provider, shortCutKey, editedItemKey, addedHotKeyEditedItemKeyList)
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns True when any already placed item key carries checkedAction. It returns False
        ''' for an empty or Nothing list and for Unknown.
        ''' </summary>
        Private Shared Function AddedHotKeyEditedItemKeyListContainsAction(ByVal provider As Provider,
                                                                           ByVal addedHotKeyEditedItemKeyList As List(Of HotKeyEditedItemKey),
                                                                           ByVal checkedAction As HotKeyAction) As Boolean
            If addedHotKeyEditedItemKeyList Is Nothing OrElse addedHotKeyEditedItemKeyList.Count = 0 Then Return False
            If checkedAction = HotKeyAction.Unknown Then Return False

            For Each editedItemKey As HotKeyEditedItemKey In addedHotKeyEditedItemKeyList
                If editedItemKey.Action = checkedAction Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Read Only and Cannot be changed when adding items
        ''' </summary>
        ''' <param name="argKeys">Keys to add or check add</param>
        ''' <param name="hotKeyEditedItemKey">Key  whith will have a value Argkeys</param>
        ''' <param name="addedHotKeyEditedItemKeyList">Processing object</param>
        ''' <remarks></remarks>
        Private Shared Sub HotKeyEditedItemKeyListCheckOrAdd(ByVal provider As Provider,
                                                             ByVal argKeys As Keys,
                                                             ByVal hotKeyEditedItemKey As HotKeyEditedItemKey,
                                                             ByRef addedHotKeyEditedItemKeyList As List(Of HotKeyEditedItemKey))
            ' stepOfTry records how far the body got, so the logged exception text shows which
            ' branch failed.
            Dim stepOfTry As Integer = 0
            Dim propertyValue As String = String.Empty
            Try
                ' If the key combination already has a list, the item key is appended when not
                ' already present. Several actions sharing a default, such as CtrlN for AddNewItem
                ' and CreateNewNote, therefore end up in one list.
                If ShortCutActionListDict.ContainsKey(argKeys) Then
                    stepOfTry = 10
                    Dim ListActionKeyString As List(Of HotKeyEditedItemKey) = ShortCutActionListDict(argKeys)
                    stepOfTry = 20
                    ' When the item key is already in the list, or the list is Nothing, nothing is
                    ' appended, and the item key is not recorded in addedHotKeyEditedItemKeyList
                    ' either.
                    If (ListActionKeyString IsNot Nothing) AndAlso
                       (ListActionKeyString.Contains(hotKeyEditedItemKey) = False) Then
                        stepOfTry = 30
                        ListActionKeyString.Add(hotKeyEditedItemKey)
                        addedHotKeyEditedItemKeyList.Add(hotKeyEditedItemKey)
                    End If

                Else
                    ' First binding for this key combination: a one-item list is created, and the
                    ' item key is recorded as placed before the map insert is attempted.
                    stepOfTry = 40
                    Dim newList As New List(Of HotKeyEditedItemKey)
                    newList.Add(hotKeyEditedItemKey)
                    addedHotKeyEditedItemKeyList.Add(hotKeyEditedItemKey)
                    Try
                        ' Rechecks inside the lock so that only one list is inserted for a
                        ' combination. If another thread inserted first, this newList is
                        ' discarded.
                        SyncLock ShortCutActionListDict
                            If ShortCutActionListDict.ContainsKey(argKeys) = False Then ' Thread-safe check if Add key
                                ShortCutActionListDict.Add(argKeys, newList)
                            End If
                        End SyncLock
                    Catch ex As Exception
                        ' A failed insert is rethrown with a fixed message, so the outer handler
                        ' logs it along with the stepOfTry value of 40.
                        Throw New Exception("StepOfTry = 70 - on added new pair")
                    End Try
                End If

            Catch ex1 As Exception
                Try
                    Dim exceptionDescription As String


                    ' The log text combines the exception, the step reached, the key combination
                    ' and the current stack trace.
                    exceptionDescription = "Debug exception 77204: " & ex1.ToString() & vbCrLf & "StepOfTry: " & stepOfTry.ToString()
                    exceptionDescription += String.Format("argKeys: {0}", argKeys.ToString()) & vbCrLf & Environment.StackTrace

                    ' Failures are reported through the client debug log and not rethrown. Any
                    ' error while logging is swallowed as well, so a reload continues past a bad
                    ' entry.
                    Log.LogException.ThrowDebugExceptionFromClient(provider, exceptionDescription, True)
                Catch ex2 As Exception

                End Try
            End Try
        End Sub

        ''' <summary>
        ''' Renders the reverse map as text: each combination formatted by FormatShortCut, then its
        ''' item keys indented by four spaces. It returns "Nothing" or "Empty" for those two states.
        ''' </summary>
        Private Shared Function ShortCutActionListDictDebugString() As String
            If ShortCutActionListDict Is Nothing Then
                Return "Nothing"
            ElseIf ShortCutActionListDict.Count = 0 Then
                Return "Empty"

            Else
                Dim sb As New System.Text.StringBuilder
                For Each keyArg As Keys In ShortCutActionListDict.Keys
                    sb.AppendLine(FormatShortCut(keyArg))
                    Dim ListActionKeyString As List(Of HotKeyEditedItemKey) = ShortCutActionListDict(keyArg)
                    If (ListActionKeyString IsNot Nothing) AndAlso (ListActionKeyString.Count > 0) Then
                        For Each ActionKeyString As HotKeyEditedItemKey In ListActionKeyString
                            sb.AppendLine("    " & ActionKeyString.ToString())
                        Next
                    End If
                Next
                Return sb.ToString()
            End If
        End Function
#End Region

#Region "HotKeysList find actions"
        ''' <summary>
        ''' Reads DefaultKeyData from the member's HotKeyActionAttribute. Unknown and many other
        ''' members yield Keys.None through ShortCut.None. A member without the attribute throws
        ''' NotImplementedException, so every HotKeyAction member needs one.
        ''' </summary>
        Public Shared Function GetDefaultKeyData(ByVal action As HotKeyAction) As Keys
            Dim attributeTemp As HotKeyActionAttribute = Nothing
            If AttributeMethods.TryGetAttribute(Of HotKeyActionAttribute, HotKeyAction)(attributeTemp, action) Then
                Return attributeTemp.DefaultKeyData
            End If
            Throw New NotImplementedException(String.Format("HotKey.GetDefaultKeyData - not implemented attribute HotKeyActionAttribute for action {0}",
                                              action.ToString()))
        End Function

        Private Shared _DefaultHotKeysDict As Dictionary(Of Keys, Images)
        ''' <summary>
        ''' Lazily builds a map from each ShortCut value to the image of the action whose attribute
        ''' default is that shortcut. It is built once per process from attributes alone, so later
        ''' setting reloads do not change it.
        ''' </summary>
        Public Shared ReadOnly Property DefaultHotKeysDict As Dictionary(Of Keys, Images)
            Get
                If _DefaultHotKeysDict Is Nothing Then
                    _DefaultHotKeysDict = New Dictionary(Of Keys, Images)()
                    '58840: Dict key conversion
                    Dim actions() As HotKeyAction = [Enum].GetValues(GetType(HotKeyAction))

                    ' Collects the default key of each non-obsolete action, including Unknown. The
                    ' Where queries below search this dictionary.
                    Dim defaultHotKeyAction As New Dictionary(Of HotKeyAction, Keys)
                    For Each action As HotKeyAction In actions
                        Dim itemObsolete As ObsoleteAttribute = Nothing
                        If Not AttributeMethods.TryGetAttribute(Of ObsoleteAttribute, HotKeyAction)(itemObsolete, action) Then
                            defaultHotKeyAction.Add(action, HotKey.GetDefaultKeyData(action))
                        End If
                    Next

                    Dim Short_Cut_list As List(Of ShortCut) = New List(Of ShortCut)(CType([Enum].GetValues(GetType(ShortCut)), ShortCut()))
                    If (Short_Cut_list Is Nothing) OrElse (Short_Cut_list.Count = 0) Then
                        Return Nothing
                    Else
                        Dim hotKeys As New List(Of Keys)()
                        ' Only ShortCut members are candidate keys, so an action default that is
                        ' not a ShortCut value never gets an entry here.
                        hotKeys.AddRange(Short_Cut_list.ConvertAll(Of Keys)(Function(sc As ShortCut) CType(sc, Keys)))
                        Dim defaultItemKeyValuePair = New KeyValuePair(Of HotKeyAction, Keys)(HotKeyAction.Unknown, Keys.None)
                        For Each currentKeys As Keys In hotKeys
                            If (_DefaultHotKeysDict.ContainsKey(currentKeys) = False) Then
                                ' First pass: prefer an action that IsReadOnly reports as
                                ' read-only, so its image wins over an editable action with the
                                ' same default. A match on Unknown counts as no match, because
                                ' DefaultIfEmpty also yields Unknown.
                                Dim hotKeyActionItem = defaultHotKeyAction.Where(
                                        Function(kvp) (kvp.Value = currentKeys) And (HotKey.IsReadOnly(kvp.Key))
                                           ).DefaultIfEmpty(defaultItemKeyValuePair).FirstOrDefault()
                                Dim selectedKey As Keys
                                If hotKeyActionItem.Key <> HotKeyAction.Unknown Then
                                    selectedKey = defaultHotKeyAction(hotKeyActionItem.Key)
                                    If (selectedKey <> Keys.None) Then
                                        _DefaultHotKeysDict.Add(selectedKey, HotKey.Image(hotKeyActionItem.Key))
                                        Continue For
                                    End If
                                End If

                                ' Second pass: accept any action with this default. For
                                ' ShortCut.None, any match has default Keys.None, so selectedKey
                                ' is None, no Continue happens, and the entry falls through to
                                ' image 0.
                                hotKeyActionItem = defaultHotKeyAction.Where(
                                         Function(kvp) kvp.Value = currentKeys
                                            ).DefaultIfEmpty(defaultItemKeyValuePair).FirstOrDefault()
                                If hotKeyActionItem.Key <> HotKeyAction.Unknown Then
                                    selectedKey = defaultHotKeyAction(hotKeyActionItem.Key)
                                    If (selectedKey <> Keys.None) Then
                                        _DefaultHotKeysDict.Add(selectedKey, HotKey.Image(hotKeyActionItem.Key))
                                        Continue For
                                    End If
                                End If

                                ' A shortcut that no action uses by default is still listed, with
                                ' image value 0.
                                _DefaultHotKeysDict.Add(currentKeys, CType(0, Images))
                            End If
                        Next
                    End If
                End If
                Return _DefaultHotKeysDict
            End Get
        End Property

        ''' <summary>
        ''' The two explicit values are identical to the defaults in the attributes of
        ''' CreateNewNote1 and ShowNotes1, so for every action the result equals GetDefaultKeyData.
        ''' </summary>
        Public Shared Function GetDefaultKeys(ByVal action As HotKeyAction) As Keys
            Select Case action
                Case HotKeyAction.CreateNewNote1
                    Return CType(393290, Keys)
                Case HotKeyAction.ShowNotes1
                    Return CType(262222, Keys)
                Case Else
                    Return GetDefaultKeyData(action)
            End Select
        End Function

        ''' <summary>
        ''' Same attribute lookup pattern as GetDefaultKeyData. DefaultHotKeysDict uses this flag to
        ''' pick which action's image represents a shared shortcut.
        ''' </summary>
        Public Shared Function IsReadOnly(ByVal action As HotKeyAction) As Boolean
            Dim attributeTemp As HotKeyActionAttribute = Nothing
            If AttributeMethods.TryGetAttribute(Of HotKeyActionAttribute, HotKeyAction)(attributeTemp, action) Then
                Return attributeTemp.IsReadOnly
            End If
            Throw New NotImplementedException(String.Format("HotKey.IsReadOnly - not implemented attribute HotKeyActionAttribute for action {0}",
                                              action.ToString()))

        End Function

        ''' <summary>
        ''' Reads AllowUserSetting from the member's attribute and throws NotImplementedException
        ''' when the attribute is missing.
        ''' </summary>
        Public Shared Function AllowUserSetting(ByVal action As HotKeyAction) As Boolean
            Dim attributeTemp As HotKeyActionAttribute = Nothing
            If AttributeMethods.TryGetAttribute(Of HotKeyActionAttribute, HotKeyAction)(attributeTemp, action) Then
                Return attributeTemp.AllowUserSetting
            End If
            Throw New NotImplementedException(String.Format("HotKey.AllowUserSetting - not implemented attribute HotKeyActionAttribute for action {0}",
                                              action.ToString()))
        End Function

        ''' <summary>
        ''' Reads the image from the member's attribute. DefaultHotKeysDict stores this value for
        ''' each shortcut it can attribute to an action.
        ''' </summary>
        Public Shared Function Image(ByVal action As HotKeyAction) As Images
            Dim attributeTemp As HotKeyActionAttribute = Nothing
            If AttributeMethods.TryGetAttribute(Of HotKeyActionAttribute, HotKeyAction)(attributeTemp, action) Then
                Return attributeTemp.Image
            End If
            Throw New NotImplementedException(String.Format("HotKey.Image - not implemented attribute HotKeyActionAttribute for action {0}",
                                              action.ToString()))
        End Function

        ''' <summary>
        ''' Reads MultipleObject from the member's attribute. When it is True, GetShortCut(action)
        ''' returns Keys.None and ObjectNameByHotKeyEditedItemKey accepts the key. Missing
        ''' attributes throw NotImplementedException.
        ''' </summary>
        Public Shared Function MultipleObject(ByVal action As HotKeyAction) As Boolean
            Dim attributeTemp As HotKeyActionAttribute = Nothing
            If AttributeMethods.TryGetAttribute(Of HotKeyActionAttribute, HotKeyAction)(attributeTemp, action) Then
                Return attributeTemp.MultipleObject
            End If
            Throw New NotImplementedException(String.Format("HotKey.MultipleObject - not implemented attribute HotKeyActionAttribute for action {0}",
                                              action.ToString()))
        End Function

#End Region

#Region " Dictionaries"

        ''' <summary>
        ''' Admin-level bindings, rebuilt by each reload. They lose to user entries in GetShortCut
        ''' and in the reverse map.
        ''' </summary>
        Private Shared _SettingHotKeysDict As Dictionary(Of HotKeyEditedItemKey, Keys)
        ''' <summary>
        ''' User-level bindings. They are cleared on each reload and replaced unless the user value
        ''' is the 10000 text.
        ''' </summary>
        Private Shared _PreferencesHotKeysDict As Dictionary(Of HotKeyEditedItemKey, Keys)
        ''' <summary>
        ''' Reverse map from key combination to every item key bound to it. It is rebuilt from
        ''' scratch by ShortCutActionListDictReload, and one combination may list several actions.
        ''' </summary>
        Private Shared ShortCutActionListDict As Dictionary(Of Keys, List(Of HotKeyEditedItemKey))

        Private Shared _ForbiddenShortCutList As List(Of Keys)
        ''' <summary>
        ''' Lazily filled list of combinations. Several of them coincide with attribute defaults,
        ''' such as AltF4 for CloseCurrentWindow, CtrlC for Copy and Del for Delete. The ShortCut
        ''' values are widened to Keys, so Contains works with Keys from key events.
        ''' </summary>
        Public Shared ReadOnly Property ForbiddenShortCutList As List(Of Keys)
            Get
                If _ForbiddenShortCutList Is Nothing Then
                    _ForbiddenShortCutList = New List(Of Keys)
                    _ForbiddenShortCutList.Add(ShortCut.Del)

                    _ForbiddenShortCutList.Add(ShortCut.F1)
                    _ForbiddenShortCutList.Add(ShortCut.F2)
                    _ForbiddenShortCutList.Add(ShortCut.F5)
                    _ForbiddenShortCutList.Add(ShortCut.F12)
                    _ForbiddenShortCutList.Add(ShortCut.F10)

                    _ForbiddenShortCutList.Add(ShortCut.AltF4)
                    _ForbiddenShortCutList.Add(ShortCut.AltF10)

                    _ForbiddenShortCutList.Add(ShortCut.CtrlF1)
                    _ForbiddenShortCutList.Add(ShortCut.CtrlF12)
                    _ForbiddenShortCutList.Add(ShortCut.CtrlN)

                    ' Raw Keys values sit next to the named ones. The first matches the attribute
                    ' default of CreateNewNote1.
                    _ForbiddenShortCutList.Add(CType(393290, Keys))
                    _ForbiddenShortCutList.Add(ShortCut.CtrlJ)
                    _ForbiddenShortCutList.Add(ShortCut.CtrlT)

                    _ForbiddenShortCutList.Add(CType(262218, Keys))
                    _ForbiddenShortCutList.Add(ShortCut.CtrlC)
                    _ForbiddenShortCutList.Add(ShortCut.CtrlV)
                    _ForbiddenShortCutList.Add(ShortCut.CtrlX)

                    _ForbiddenShortCutList.Add(ShortCut.CtrlR)
                    _ForbiddenShortCutList.Add(ShortCut.ShiftAltD)
                    _ForbiddenShortCutList.Add(ShortCut.ShiftAltF)
                    _ForbiddenShortCutList.Add(ShortCut.CtrlShiftA)
                End If
                Return _ForbiddenShortCutList
            End Get
        End Property

#End Region

#Region " Hot Keys Tools "

        ''' <summary>
        ''' Builds text in the fixed order Ctrl, Shift, Alt, key. For example, ShortCut.ShiftAltD is
        ''' 327748; the Alt (262144) and Shift (65536) bits are set, the remainder is 68 (Keys.D),
        ''' and the result is "Shift + Alt + D". Keys.None gives an empty string.
        ''' </summary>
        Public Shared Function FormatShortCut(ByVal argKeys As Keys) As String
            Dim s As New System.Text.StringBuilder

            Dim bControl As Boolean = (argKeys And Keys.Control) = Keys.Control
            Dim bAlt As Boolean = (argKeys And Keys.Alt) = Keys.Alt
            Dim bShift As Boolean = (argKeys And Keys.Shift) = Keys.Shift
            Dim bLetter As Keys = GetLetterByKeyData(argKeys)

            If bControl Then s.Append("Ctrl + ")
            If bShift Then s.Append("Shift + ")
            If bAlt Then s.Append("Alt + ")
            ' The key part is printed by its Keys enum name, so function keys appear as "F4" and
            ' letters as "A".
            If bLetter > 0 Then s.AppendFormat("{0} + ", bLetter)
            ' Each part is appended with a trailing " + ", and the last one is trimmed here. A
            ' modifier-only value such as Keys.Control alone gives "Ctrl".
            If (s.ToString()).EndsWith(" + ") Then
                s.Length -= " + ".Length
            End If

            Return s.ToString()
        End Function

        ''' <summary>
        ''' Clears the three modifier bits and keeps everything else. For example, ShortCut.CtrlA is
        ''' 131137; removing Control (131072) leaves 65, which is Keys.A.
        ''' </summary>
        Public Shared Function GetLetterByKeyData(ByVal keyData As Integer) As Keys
            Return CType(keyData And Not CInt(Keys.Control) And Not CInt(Keys.Shift) And Not CInt(Keys.Alt), Keys)
        End Function

        ''' <summary>
        ''' Compares two binding dictionaries without regard to order. Two Nothing values are equal,
        ''' a single Nothing is unequal, and two empty dictionaries are equal.
        ''' </summary>
        Public Shared Function IsHotKeysDictionaryEquals(ByVal firstDict As Dictionary(Of HotKeyEditedItemKey, Keys),
                                                         ByVal secondDict As Dictionary(Of HotKeyEditedItemKey, Keys)) As Boolean
            'null-safety check
            'pusty też jest null safety
            If (firstDict Is Nothing) And (secondDict Is Nothing) Then
                Return True
            ElseIf (firstDict Is Nothing) And (secondDict IsNot Nothing) Or
                   (firstDict IsNot Nothing) And (secondDict Is Nothing) Then
                Return False
            End If

            Dim firstDictCount As Integer = 0
            Dim secondDictCount As Integer = 0

            If firstDict IsNot Nothing Then firstDictCount = firstDict.Count
            If secondDict IsNot Nothing Then secondDictCount = secondDict.Count

            ' Differing counts end the comparison early. With equal counts, every key of the first
            ' dictionary found in the second with the same value proves equality.
            If firstDictCount <> secondDictCount Then
                Return False
            ElseIf (firstDictCount = 0) And (secondDictCount = 0) Then
                Return True
            End If

            ' For example, {item A → CtrlK} and {item A → CtrlQ} pass the count check and fail on
            ' the value comparison.
            For Each editKeyKey As HotKeyEditedItemKey In firstDict.Keys
                If Not secondDict.ContainsKey(editKeyKey) Then
                    Return False
                End If
                If firstDict(editKeyKey) <> secondDict(editKeyKey) Then
                    Return False
                End If
            Next

            Return True

        End Function
#End Region

#Region " Find object "
        ''' <summary>
        ''' Resolves the display name of the object behind a multiple-object item key. Checks run in
        ''' order: provider present, action is multiple-object, RecordId above zero. Each failed
        ''' check writes a debug log entry, sets isSuccessLoaded to False and returns an empty
        ''' string.
        ''' </summary>
        Public Shared Function ObjectNameByHotKeyEditedItemKey(ByVal provider As Provider,
                                                               ByVal hotKeyEditedItemKey As HotKeyEditedItemKey,
                                                               ByRef isSuccessLoaded As Boolean) As String
            Dim resultObjectName As String

            If provider Is Nothing Then
                Log.LogException.ThrowDebugExceptionFromClient(provider, "Debug exception in ObjectNameByHotKeyEditedItemKey - provider is Null", False)
                isSuccessLoaded = False
                Return String.Empty
            End If

            If MultipleObject(hotKeyEditedItemKey.Action) = False Then
                Log.LogException.ThrowDebugExceptionFromClient(provider, "Debug exception in ObjectNameByHotKeyEditedItemKey - use only MultipleObject items", False)
                isSuccessLoaded = False
                Return String.Empty
            End If

            If hotKeyEditedItemKey.RecordId <= 0 Then
                Log.LogException.ThrowDebugExceptionFromClient(provider, "Debug exception in ObjectNameByHotKeyEditedItemKey - RecordId less or equal that 0", False)
                isSuccessLoaded = False
                Return String.Empty
            End If

            ' Only the three external publish actions are resolved; their RecordId is loaded as an
            ' ExternalPublishSite. A site that is not found gives an empty string with
            ' isSuccessLoaded False.
            Select Case hotKeyEditedItemKey.Action
                Case HotKeyAction.ExternalPublishSitePublishDocument,
                     HotKeyAction.ExternalPublishSiteRePublishDocument,
                     HotKeyAction.ExternalPublishSiteUnPublishDocument
                    Dim publishSite As ExternalPublishSite = ExternalPublishSite.LoadById(provider, hotKeyEditedItemKey.RecordId)
                    If publishSite Is Nothing Then
                        isSuccessLoaded = False
                        Return String.Empty
                    Else
                        isSuccessLoaded = True
                        Return publishSite.Name
                    End If
                Case Else
                    Log.LogException.ThrowDebugExceptionFromClient(provider, String.Format(
                                                                   "Debug exception in ObjectNameByHotKeyEditedItemKey - not implemented case for action {0}",
                                                                   hotKeyEditedItemKey.Action.ToString), False)
            End Select
            Return resultObjectName
        End Function
#End Region

#Region "License Access Actions "

        ''' <summary>
        ''' A Nothing license returns False. With any license every action returns True, and ViewLog
        ''' has its own case that also returns True.
        ''' </summary>
        Public Shared Function LicenseAllowAction(ByVal license As License.License, ByVal currHotKeyAction As HotKeyAction) As Boolean
            If license Is Nothing Then Return False
            Select Case currHotKeyAction
                Case HotKeyAction.ViewLog
                    Return True
                Case Else
                    Return True
            End Select
        End Function

#End Region

#End Region

#Region " HotKeys Get Shortcut "

        ''' <summary>
        ''' Resolves the active shortcut of a single-object action: user entry first, then admin
        ''' entry, then attribute default. For example, Copy with no stored entries returns CtrlC.
        ''' Unknown and multiple-object actions map to UnknownKey and return Keys.None.
        ''' </summary>
        Public Shared Function GetShortCut(ByVal action As HotKeyAction) As Keys
            Dim editedItemKey As HotKeyEditedItemKey = ConvertActionToHotKeyEditedItemKey(action)

            If editedItemKey = HotKeyEditedItemKey.UnknownKey Then Return Keys.None
            If PreferencesHotKeysDict IsNot Nothing AndAlso PreferencesHotKeysDict.ContainsKey(editedItemKey) Then
                Return PreferencesHotKeysDict(editedItemKey)
            ElseIf SettingHotKeysDict IsNot Nothing AndAlso SettingHotKeysDict.ContainsKey(editedItemKey) Then
                Return SettingHotKeysDict(editedItemKey)
            Else
                'Return value from action attribute
                Return GetDefaultKeyData(editedItemKey.Action)
            End If
        End Function

        ''' <summary>
        ''' Same precedence as the action overload but takes an explicit item key, so
        ''' multiple-object bindings with a RecordId can be resolved. Their fallback is still the
        ''' attribute default of the action.
        ''' </summary>
        Public Shared Function GetShortCut(ByVal hotKeyEditedItemKey As HotKeyEditedItemKey) As Keys

            If hotKeyEditedItemKey = HotKeyEditedItemKey.UnknownKey Then Return Keys.None
            If PreferencesHotKeysDict IsNot Nothing AndAlso PreferencesHotKeysDict.ContainsKey(hotKeyEditedItemKey) Then
                Return PreferencesHotKeysDict(hotKeyEditedItemKey)
            ElseIf SettingHotKeysDict IsNot Nothing AndAlso SettingHotKeysDict.ContainsKey(hotKeyEditedItemKey) Then
                Return SettingHotKeysDict(hotKeyEditedItemKey)
            Else
                'Return value from action attribute
                Return GetDefaultKeyData(hotKeyEditedItemKey.Action)
            End If

        End Function

        ''' <summary>
        ''' Multiple-object actions need a record id to form an item key, so from the action alone
        ''' they map to UnknownKey.
        ''' </summary>
        Private Shared Function ConvertActionToHotKeyEditedItemKey(ByVal action As HotKeyAction) As HotKeyEditedItemKey
            If action = HotKeyAction.Unknown Then Return HotKeyEditedItemKey.UnknownKey
            If MultipleObject(action) Then
                Return HotKeyEditedItemKey.UnknownKey
            Else
                Return HotKeyEditedItemKey.GetItemForNotMultipleAction(action)
            End If
        End Function

#End Region

#Region " Enums "

        ''' <summary>
        ''' Each member's numeric value is what ToXml stores, so existing values must stay fixed.
        ''' Each member needs a HotKeyActionAttribute, because the attribute helpers above throw
        ''' NotImplementedException without one. Several members share a default combination, and
        ''' the reverse map then lists all of them under that key.
        ''' </summary>
        Public Enum HotKeyAction As Integer
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            Unknown = 0
            <HotKeyActionAttribute(ShortCut.AltF4, CType(43, Images), True, True, False)>
            CloseCurrentWindow = 1
            <HotKeyActionAttribute(ShortCut.CtrlF1, CType(81, Images), True, True, False)>
            ShowHideRibbonBar = 2
            <HotKeyActionAttribute(ShortCut.CtrlR, CType(4, Images), True, True, False)>
            ReloadCurrentWindow = 3
            <HotKeyActionAttribute(ShortCut.CtrlF, CType(24, Images), False, True, False)>
            QuickSearch = 4
            <HotKeyActionAttribute(ShortCut.CtrlS, CType(24, Images), False, True, False)>
            SearchFromHere = 5
            <HotKeyActionAttribute(ShortCut.CtrlC, CType(112, Images), True, True, False)>
            Copy = 6
            <HotKeyActionAttribute(ShortCut.CtrlV, CType(155, Images), True, True, False)>
            Paste = 7
            <HotKeyActionAttribute(ShortCut.CtrlX, CType(204, Images), True, True, False)>
            Cut = 8
            <HotKeyActionAttribute(ShortCut.F2, CType(81, Images), True, True, False)>
            Rename = 9
            <HotKeyActionAttribute(ShortCut.CtrlE, CType(41, Images), False, True, False)>
            ShowProperties = 10
            <HotKeyActionAttribute(ShortCut.CtrlO, CType(6, Images), False, True, False)>
            OpenDocumentInReadOnlyMode = 11
            <HotKeyActionAttribute(ShortCut.CtrlP, CType(3, Images), False, True, False)>
            PrintDocument = 12
            <HotKeyActionAttribute(ShortCut.CtrlL, CType(58, Images), False, True, False)>
            ViewLog = 13
            <HotKeyActionAttribute(ShortCut.CtrlN, CType(1, Images), True, True, False)>
            AddNewItem = 14
            <HotKeyActionAttribute(ShortCut.CtrlW, CType(97, Images), True, True, False)>
            EditSelectedItem = 15
            <HotKeyActionAttribute(ShortCut.Del, CType(2, Images), True, True, False)>
            Delete = 16
            <HotKeyActionAttribute(ShortCut.CtrlUp, CType(235, Images), True, True, False)>
            MoveSelectedItemUp = 17
            <HotKeyActionAttribute(ShortCut.CtrlDown, CType(236, Images), True, True, False)>
            MoveSelectedItemDown = 18
            ''' <summary>
            ''' Shares CtrlP with PrintDocument, so with default bindings both actions come back for
            ''' CtrlP.
            ''' </summary>
            <HotKeyActionAttribute(ShortCut.CtrlP, CType(121, Images), True, True, False)>
            AddNewProjectView = 19
            ''' <summary>
            ''' Shares CtrlD with AddSelectedItemToClipborard.
            ''' </summary>
            <HotKeyActionAttribute(ShortCut.CtrlD, CType(121, Images), True, True, False)>
            AddNewDocumentView = 20
            <HotKeyActionAttribute(ShortCut.CtrlG, CType(81, Images), True, True, False)>
            ReloadSelectedSQLView = 21
            <HotKeyActionAttribute(ShortCut.CtrlD, CType(203, Images), False, True, False)>
            AddSelectedItemToClipborard = 22
            <HotKeyActionAttribute(ShortCut.CtrlI, CType(191, Images), False, True, False)>
            GoToClipboard = 23
            <HotKeyActionAttribute(ShortCut.CtrlShiftO, CType(240, Images), False, True, False)>
            CreateDocumentFromTemplate = 24
            <HotKeyActionAttribute(ShortCut.CtrlShiftU, CType(241, Images), False, True, False)>
            UploadDocument = 25
            <HotKeyActionAttribute(ShortCut.CtrlShiftB, CType(222, Images), False, True, False)>
            CreateLetterMergeDocument = 26
            <HotKeyActionAttribute(ShortCut.CtrlShiftG, CType(64, Images), False, True, False)>
            CreateDocumentShortcut = 27
            <HotKeyActionAttribute(ShortCut.CtrlShiftE, CType(138, Images), False, True, False)>
            CreateShortcutToExternalDocument = 28
            <HotKeyActionAttribute(ShortCut.CtrlShiftS, CType(16, Images), False, True, False)>
            CreateFile = 29
            <HotKeyActionAttribute(ShortCut.CtrlShiftD, CType(89, Images), False, True, False)>
            CreateFolder = 30
            <HotKeyActionAttribute(ShortCut.CtrlShiftF, CType(118, Images), False, True, False)>
            CreateFormFolder = 32
            <HotKeyActionAttribute(ShortCut.F1, CType(81, Images), True, True, False)>
            ShowHelp = 33
            <HotKeyActionAttribute(ShortCut.F12, CType(26, Images), True, True, False)>
            GoToStartUpPage = 34
            <HotKeyActionAttribute(ShortCut.CtrlF12, CType(164, Images), True, True, False)>
            CreateNewInstanceGartaNia = 35
            ''' <summary>
            ''' Shares CtrlN with AddNewItem; CtrlN is also in ForbiddenShortCutList.
            ''' </summary>
            <HotKeyActionAttribute(ShortCut.CtrlN, CType(136, Images), True, True, False)>
            CreateNewNote = 36
            <HotKeyActionAttribute(CType(393290, Keys), CType(136, Images), True, True, False)>
            CreateNewNote1 = 37
            <HotKeyActionAttribute(ShortCut.CtrlJ, CType(136, Images), True, True, False)>
            ShowNotes = 38
            <HotKeyActionAttribute(CType(262222, Keys), CType(136, Images), True, True, False)>
            ShowNotes1 = 39
            <HotKeyActionAttribute(ShortCut.CtrlT, CType(57, Images), True, True, False)>
            CreateNewTaskForObject = 40
            <HotKeyActionAttribute(ShortCut.ShiftAltF, CType(182, Images), True, True, False)>
            AddSelectedItemToFavouriteFolder = 41
            <HotKeyActionAttribute(ShortCut.CtrlShiftR, CType(319, Images), False, True, False)>
            CreateDocumentRegistration = 42
            <HotKeyActionAttribute(ShortCut.CtrlLeft, CType(320, Images), False, True, False)>
            CollapseFolders = 43
            <HotKeyActionAttribute(ShortCut.CtrlShiftM, CType(72, Images), False, True, False)>
            EmailUsingTemplate = 44
            <HotKeyActionAttribute(ShortCut.ShiftAltO, CType(6, Images), False, True, False)>
            OpenDocumentDraftVersionInReadOnlyMode = 45
            <HotKeyActionAttribute(ShortCut.CtrlShiftC, CType(15, Images), False, True, False)>
            CopyToWindowsClipboard = 46
            <HotKeyActionAttribute(CType(458835, Keys), CType(316, Images), False, True, False)>
            EditWebSpace = 48
            <HotKeyActionAttribute(CType(262212, Keys), CType(193, Images), False, True, False)>
            RemoveDocumentFromClipboard = 51
            <HotKeyActionAttribute(ShortCut.None, CType(388, Images), False, True, False)>
            SendShortcutToFile = 52
            ''' <summary>
            ''' Obsolete members are skipped when defaults are added to the reverse map and when
            ''' DefaultHotKeysDict is built, but their numeric value stays reserved.
            ''' </summary>
            <Obsolete>
            <HotKeyActionAttribute(ShortCut.None, CType(388, Images), False, True, False)>
            SendShortcutToDesktop = 53
            <HotKeyActionAttribute(ShortCut.None, CType(393, Images), False, True, False)>
            SendShortcutToEMail = 54
            <HotKeyActionAttribute(ShortCut.None, CType(393, Images), False, True, False)>
            SendShortcutToEmail_Template = 55
            <HotKeyActionAttribute(ShortCut.None, CType(390, Images), False, True, False)>
            SendShortcutToWindowsClipboard = 56
            <HotKeyActionAttribute(ShortCut.None, CType(391, Images), False, True, False)>
            SendShortcutToCopyURLToClipboard = 57
            <HotKeyActionAttribute(ShortCut.None, CType(5, Images), False, True, False)>
            SendDocumentToFile = 58
            <Obsolete>
            <HotKeyActionAttribute(ShortCut.None, CType(5, Images), False, True, False)>
            SendDocumentToDesktop = 59
            <HotKeyActionAttribute(ShortCut.None, CType(392, Images), False, True, False)>
            SendDocumentToEMail = 60
            <HotKeyActionAttribute(ShortCut.None, CType(141, Images), False, True, False)>
            SendDocumentCreateLinkToDocument = 61
            <HotKeyActionAttribute(ShortCut.None, CType(392, Images), False, True, False)>
            SendDocumentEmailUsingTemplate = 62
            <HotKeyActionAttribute(ShortCut.None, CType(48, Images), False, True, False)>
            SendDocumentToContactByEMail = 63
            <HotKeyActionAttribute(ShortCut.None, CType(394, Images), False, True, False)>
            SendAsPDFToFile = 64
            <Obsolete>
            <HotKeyActionAttribute(ShortCut.None, CType(394, Images), False, True, False)>
            SendAsPDFToDesktop = 65
            <HotKeyActionAttribute(ShortCut.None, CType(395, Images), False, True, False)>
            SendAsPDFToEMail = 66
            <HotKeyActionAttribute(ShortCut.None, CType(396, Images), False, True, False)>
            SendAsPDFToWindowsClipboard = 67
            <HotKeyActionAttribute(ShortCut.None, CType(397, Images), False, True, False)>
            SendAsPDFToContactByEMail = 68
            ''' <summary>
            ''' These three are the actions ObjectNameByHotKeyEditedItemKey resolves to a publish
            ''' site name through the item key's RecordId.
            ''' </summary>
            <HotKeyActionAttribute(ShortCut.None, CType(175, Images), False, False, True)>
            ExternalPublishSitePublishDocument = 69
            <HotKeyActionAttribute(ShortCut.None, CType(176, Images), False, False, True)>
            ExternalPublishSiteRePublishDocument = 70
            <HotKeyActionAttribute(ShortCut.None, CType(177, Images), False, False, True)>
            ExternalPublishSiteUnPublishDocument = 71
            <HotKeyActionAttribute(CType(393299, Keys), CType(24, Images), False, True, False)>
            QuickSearchFromHere = 72
            <HotKeyActionAttribute(ShortCut.ShiftAltE, CType(411, Images), False, True, False)>
            CreateEmailFolder = 73
            <HotKeyActionAttribute(CType(393285, Keys), CType(72, Images), False, True, False)>
            CreateEmail = 74
            <HotKeyActionAttribute(ShortCut.ShiftAltA, CType(429, Images), False, True, False)>
            CreateAgendaFolder = 75
            <HotKeyActionAttribute(ShortCut.ShiftAltI, CType(434, Images), False, True, False)>
            CreateAgendaItem = 76
            <HotKeyActionAttribute(ShortCut.CtrlZ, CType(104, Images), False, True, False)>
            RestoreDeleted = 77
            <HotKeyActionAttribute(ShortCut.ShiftAltU, CType(203, Images), True, True, False)>
            CopyItemNumberToClipboard = 78
            <HotKeyActionAttribute(CType(393283, Keys), CType(16, Images), False, True, False)>
            CreateFileShortcut = 79
            <HotKeyActionAttribute(ShortCut.ShiftAltM, CType(773, Images), False, True, False)>
            CreateMediaFolder = 80
            ''' <summary>
            ''' Shares CtrlShiftU with UploadDocument.
            ''' </summary>
            <HotKeyActionAttribute(ShortCut.CtrlShiftU, CType(779, Images), False, True, False)>
            CreateMedia = 81
            ' Further members that callers use, numbered after the last value in order of first use.
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            EditGlobalSetting = 82
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ClearFixed = 83
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            Help = 84
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            Add = 85
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            None = 86
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ShowThePortalPage = 87
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            AddNewExplorerWindow = 88
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ShowClipBoard = 89
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            Search = 90
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            RestoreDocument = 91
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ContactSearch = 92
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            AddFolder = 93
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ShowDocumentProperty = 94
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            DeleteObject = 95
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ShowCurrentDocument = 96
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            Send2Template = 98
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            Send2ClipBoardAsLink = 99
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            OpenFavouriteSharedContent = 100
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            SaveLocal = 104
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            SendByEMail = 105
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            Coo_SearchInMailList_ApplyBuiltFilters = 106
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            CopyToClipBoard = 107
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            SaveToWebSpace = 108
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ShowJobLog = 109
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            SendNumberToClipboardButton = 110
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ShowSpecificVersion = 111
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ShowDocumentRevisionVersions = 112
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ShowDocumentCertifiedVersions = 113
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            OpenCloseViewBar = 114
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ViewItemProperties = 115
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            SendToPrinter = 117
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            CopyDocumentToClipBoard = 118
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ComposeWordDocumentToPC = 119
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ComposeWordDocumentToEmail = 120
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ComposeWordDocumentToClipBoard = 121
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ComposeWordDocumentToURL = 122
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ComposeWordDocumentToFile = 123
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ComposeWordDocumentToEmailAttachment = 124
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ComposeWordDocumentToEMailFromTemplate = 125
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ComposeWordDocumentToContactProperty = 126
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ComposeWordDocumentToPDFToPC = 127
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ComposeWordDocumentToPDFEmailAttachment = 128
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ComposeWordDocumentToPDFClipboard = 129
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ComposeWordDocumentToPDFContactProperty = 130
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            CreateDocumentAndFillWithMergeData = 132
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            LinkedDocument = 134
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            FileFolder = 136
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            File = 137
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            CreateNewForm = 139
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            SharePoint_CreateEmailFolders = 140
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            SharePoint_UploadEmail = 141
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            DeleteAgendaItem = 143
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            CopyDocumentNumberToClipboard = 144
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            MediaImport = 146
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            CheckOut = 147
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            OpenLog = 148
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            PrintItem = 149
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            UnlockDocument = 150
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            DeleteDocument = 151
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            OpenInShowArea = 153
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ShowLatestPublishedVersion = 154
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ShowLatestDraftVersion = 155
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            RePublishWithHotKeys = 156
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            UnPublishWithHotkeys = 157
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            PublishWithHotKeys = 158
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            Republish = 159
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            Unpublish = 160
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ShowDocumentTemplates = 161
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            ShowDocumentRegistrationTypes = 162
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            NotSet = 163
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            FieldProperties = 164
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            Edit = 165
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            NewSynonymNew = 166
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            SynonymDeleteSynonym = 167
            <HotKeyActionAttribute(ShortCut.None, CType(0, Images), True, True, False)>
            GeneralHelp = 168
        End Enum

        ''' <summary>
        ''' Each value is a Keys code plus modifier bits (Shift 65536, Control 131072, Alt 262144),
        ''' so members convert directly to Keys, as in DefaultHotKeysDict and ForbiddenShortCutList.
        ''' </summary>
        Public Enum ShortCut As Integer
            None = 0
            Ins = 45
            Del = 46
            F1 = 112
            F2 = 113
            F3 = 114
            F4 = 115
            F5 = 116
            F6 = 117
            F7 = 118
            F8 = 119
            F9 = 120
            F10 = 121
            F11 = 122
            F12 = 123
            ShiftIns = 65581
            ShiftDel = 65582
            ShiftF1 = 65648
            ShiftF2 = 65649
            ShiftF3 = 65650
            ShiftF4 = 65651
            ShiftF5 = 65652
            ShiftF6 = 65653
            ShiftF7 = 65654
            ShiftF8 = 65655
            ShiftF9 = 65656
            ShiftF11 = 65658
            ShiftF12 = 65659
            CtrlEnter = 131085
            CtrlLeft = 131109
            CtrlUp = 131110
            CtrlRight = 131111
            CtrlDown = 131112
            CtrlIns = 131117
            CtrlDel = 131118
            Ctrl0 = 131120
            Ctrl1 = 131121
            Ctrl2 = 131122
            Ctrl3 = 131123
            Ctrl4 = 131124
            Ctrl5 = 131125
            Ctrl6 = 131126
            Ctrl7 = 131127
            Ctrl8 = 131128
            Ctrl9 = 131129
            ''' <summary>
            ''' 131137 is Control (131072) plus 65, the code of Keys.A; the following letters count
            ''' up by one.
            ''' </summary>
            CtrlA = 131137
            CtrlB = 131138
            CtrlC = 131139
            CtrlD = 131140
            CtrlE = 131141
            CtrlF = 131142
            CtrlG = 131143
            CtrlH = 131144
            CtrlI = 131145
            CtrlJ = 131146
            CtrlK = 131147
            CtrlL = 131148
            CtrlM = 131149
            CtrlN = 131150
            CtrlO = 131151
            CtrlP = 131152
            CtrlQ = 131153
            CtrlR = 131154
            CtrlS = 131155
            CtrlT = 131156
            CtrlU = 131157
            CtrlV = 131158
            CtrlW = 131159
            CtrlX = 131160
            CtrlY = 131161
            CtrlZ = 131162
            CtrlF1 = 131184
            CtrlF2 = 131185
            CtrlF3 = 131186
            CtrlF4 = 131187
            CtrlF5 = 131188
            CtrlF6 = 131189
            CtrlF7 = 131190
            CtrlF8 = 131191
            CtrlF9 = 131192
            CtrlF11 = 131194
            CtrlF12 = 131195
            ''' <summary>
            ''' Control and Shift together add 196608, so 196673 is that sum plus 65 for A.
            ''' </summary>
            CtrlShiftA = 196673
            CtrlShiftB = 196674
            CtrlShiftC = 196675
            CtrlShiftD = 196676
            CtrlShiftE = 196677
            CtrlShiftF = 196678
            CtrlShiftG = 196679
            CtrlShiftH = 196680
            CtrlShiftI = 196681
            CtrlShiftJ = 196682
            CtrlShiftK = 196683
            CtrlShiftL = 196684
            CtrlShiftM = 196685
            CtrlShiftN = 196686
            CtrlShiftO = 196687
            CtrlShiftP = 196688
            CtrlShiftQ = 196689
            CtrlShiftR = 196690
            CtrlShiftS = 196691
            CtrlShiftT = 196692
            CtrlShiftU = 196693
            CtrlShiftV = 196694
            CtrlShiftW = 196695
            CtrlShiftX = 196696
            CtrlShiftY = 196697
            CtrlShiftZ = 196698
            CtrlShiftF1 = 196720
            CtrlShiftF2 = 196721
            CtrlShiftF3 = 196722
            CtrlShiftF4 = 196723
            CtrlShiftF5 = 196724
            CtrlShiftF6 = 196725
            CtrlShiftF7 = 196726
            CtrlShiftF8 = 196727
            CtrlShiftF9 = 196728
            CtrlShiftF11 = 196730
            CtrlShiftF12 = 196731
            ''' <summary>
            ''' Alt-based members start from 262144 plus the key code.
            ''' </summary>
            AltBksp = 262152
            AltEnter = 262157
            AltLeft = 262181
            AltUp = 262182
            AltRight = 262183
            AltDown = 262184
            AltF1 = 262256
            AltF2 = 262257
            AltF3 = 262258
            AltF4 = 262259
            AltF5 = 262260
            AltF6 = 262261
            AltF7 = 262262
            AltF8 = 262263
            AltF9 = 262264
            AltF10 = 262265
            AltF11 = 262266
            AltF12 = 262267
            ''' <summary>
            ''' Shift and Alt together add 327680, so 327745 is that sum plus 65 for A.
            ''' </summary>
            ShiftAltA = 327745
            ShiftAltB = 327746
            ShiftAltC = 327747
            ShiftAltD = 327748
            ShiftAltE = 327749
            ShiftAltF = 327750
            ShiftAltG = 327751
            ShiftAltH = 327752
            ShiftAltI = 327753
            ShiftAltJ = 327754
            ShiftAltK = 327755
            ShiftAltL = 327756
            ShiftAltM = 327757
            ShiftAltN = 327758
            ShiftAltO = 327759
            ShiftAltP = 327760
            ShiftAltQ = 327761
            ShiftAltR = 327762
            ShiftAltS = 327763
            ShiftAltT = 327764
            ShiftAltU = 327765
            ShiftAltV = 327766
            ShiftAltW = 327767
            ShiftAltX = 327768
            ShiftAltY = 327769
            ShiftAltZ = 327770
            ShiftAltF1 = 327792
            ShiftAltF2 = 327793
            ShiftAltF3 = 327794
            ShiftAltF4 = 327795
            ShiftAltF5 = 327796
            ShiftAltF6 = 327797
            ShiftAltF7 = 327798
            ShiftAltF8 = 327799
            ShiftAltF9 = 327800
            ShiftAltF11 = 327802
            ShiftAltF12 = 327803
        End Enum

#End Region
    End Class

End Namespace
