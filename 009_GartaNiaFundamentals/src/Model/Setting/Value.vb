
Namespace Model.Setting
    ''' <summary>
    ''' The stored value of one setting: the administrator's text and the user's own text, read by
    ''' the typed subclasses (BooleanValue, StringValue, ...) through their default property. The
    ''' values of all settings are kept in a process-wide cache (AllValueStringsNew) that LoadNew
    ''' fills from the provider. Written from the subclasses, Settings, Values and the setting
    ''' providers.
    ''' </summary>
    Partial Public MustInherit Class Value
        Inherits GartaNiaObject

        Private _Setting As SettingEnum
        Private _ValueString As String
        Private _ValueUserString As String

        Private Shared ReadOnly _AllValueStringsNew As New GartaNiaDictionary(Of SettingEnum, Value)
        Private Shared ReadOnly _AllValueStringsNewLock As New Object
        Private Shared _AllValueStringsNewAreLoaded As Boolean

        Friend Sub New(ByVal provider As Provider, ByVal setting As SettingEnum, ByVal valueString As String, ByVal valueUserString As String)
            MyBase.New(provider)
            _Setting = setting
            _ValueString = valueString
            _ValueUserString = valueUserString
        End Sub

#Region " Properties "

        Public Property Setting As SettingEnum
            Get
                Return _Setting
            End Get
            Set(value As SettingEnum)
                _Setting = value
            End Set
        End Property

        ''' <summary>
        ''' True when the user may give the setting a value of his own.
        ''' </summary>
        Public Property AllowUserSetting As Boolean

        Private _IsUserSetting As Boolean?

        ''' <summary>
        ''' True when the user has given the setting a value of his own: as the database row says
        ''' when a provider has set it, else whether a user value is present.
        ''' </summary>
        Public Property IsUserSetting As Boolean
            Get
                If _IsUserSetting.HasValue Then Return _IsUserSetting.Value
                Return Not String.IsNullOrEmpty(_ValueUserString)
            End Get
            Set(value As Boolean)
                _IsUserSetting = value
            End Set
        End Property

        ''' <summary>
        ''' The stored text of the given level, unconverted.
        ''' </summary>
        Default Public Overloads ReadOnly Property Value(ByVal typeSetting As TypeSetting, Optional ByVal onlyForComboboxPref As Boolean = False) As String
            Get
                Return GetValueString(typeSetting, onlyForComboboxPref)
            End Get
        End Property

        Public ReadOnly Property ValueString(ByVal typeSetting As TypeSetting, Optional ByVal onlyForComboboxPref As Boolean = False) As String
            Get
                Return GetValueString(typeSetting, onlyForComboboxPref)
            End Get
        End Property

        Public WriteOnly Property SetValueString(ByVal typeSetting As TypeSetting) As String
            Set(value As String)
                If typeSetting = TypeSetting.UserSetting Then
                    _ValueUserString = value
                Else
                    _ValueString = value
                End If
            End Set
        End Property

        Protected Function GetValueString(ByVal typeSetting As TypeSetting, Optional ByVal onlyForComboboxPref As Boolean = False) As String
            If typeSetting = TypeSetting.UserSetting Then Return _ValueUserString
            Return _ValueString
        End Function

#End Region

#Region " User value and diagnostics "

        ''' <summary>
        ''' The value at the user's level as text: the user's own value, else the administrator's (the
        ''' callers compare it with the items of the setting's value).
        ''' </summary>
        Public Overridable ReadOnly Property UserSetting As String
            Get
                If String.IsNullOrEmpty(_ValueUserString) Then Return _ValueString
                Return GetValueString(TypeSetting.UserSetting)
            End Get
        End Property

        ''' <summary>
        ''' One line for diagnostics: the setting, the value type and both stored values.
        ''' </summary>
        Public Function GetDebugStringInfo() As String
            Return String.Format("Setting 0 (1), 2: admin value ""3"", user value ""4""", _Setting, CInt(_Setting), Me.GetType().Name, _ValueString, _ValueUserString)
        End Function

        ''' <summary>
        ''' Writes the values of the dictionary as the child element name of parentElement, in the
        ''' form FromXmlToDictionary reads back. A Nothing dictionary writes nothing.
        ''' </summary>
        Public Shared Sub FromDictionaryToXml(ByVal parentElement As System.Xml.XmlElement, ByVal values As GartaNiaDictionary(Of SettingEnum, Value), ByVal name As String)
            If parentElement Is Nothing OrElse values Is Nothing Then Return
            Dim element As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(name)
            parentElement.AppendChild(element)
            For Each item As Value In values.Values
                If item IsNot Nothing Then item.ToXml(element)
            Next
        End Sub

#End Region

#Region " Saving "

        Public Function Save() As Integer
            Return Provider.Setting.Save(Me)
        End Function

#End Region

#Region " The value cache "

        Public Shared ReadOnly Property AllValueStringsNew As GartaNiaDictionary(Of SettingEnum, Value)
            Get
                Return _AllValueStringsNew
            End Get
        End Property

        Public Shared ReadOnly Property AllValueStringsNewAreLoaded As Boolean
            Get
                Return _AllValueStringsNewAreLoaded
            End Get
        End Property

        ''' <summary>
        ''' Puts value into the cache under setting, replacing what was there.
        ''' </summary>
        Public Shared Sub AddValueStringNew(ByVal setting As SettingEnum, ByVal value As Value)
            If value Is Nothing Then Return
            SyncLock _AllValueStringsNewLock
                _AllValueStringsNew(setting) = value
            End SyncLock
        End Sub

        Public Shared Sub Clear()
            SyncLock _AllValueStringsNewLock
                _AllValueStringsNew.Clear()
                _AllValueStringsNewAreLoaded = False
            End SyncLock
        End Sub

        ''' <summary>
        ''' Loads every stored setting value from the provider into the cache and into
        ''' Settings.AllSettings. The user's own values in userPreferences, where given, become the
        ''' user level of the loaded values.
        ''' </summary>
        Public Shared Sub LoadNew(ByVal provider As Provider, ByVal userPreferences As Preferences.ApplicationUserPreferences)
            If provider Is Nothing Then Return
            Dim loaded As GartaNiaObjectList(Of Value) = provider.Setting.GetValueStringsNew()
            SyncLock _AllValueStringsNewLock
                _AllValueStringsNew.Clear()
                If loaded IsNot Nothing Then
                    For Each item As Value In loaded
                        If item IsNot Nothing Then _AllValueStringsNew(item.Setting) = item
                    Next
                End If
                If userPreferences IsNot Nothing AndAlso userPreferences.UserSettings IsNot Nothing Then
                    For Each userValue As KeyValuePair(Of SettingEnum, Value) In userPreferences.UserSettings
                        Dim stored As Value = Nothing
                        If userValue.Value IsNot Nothing AndAlso _AllValueStringsNew.TryGetValue(userValue.Key, stored) Then
                            stored.SetValueString(TypeSetting.UserSetting) = userValue.Value.GetValueString(TypeSetting.UserSetting)
                        End If
                    Next
                End If
                _AllValueStringsNewAreLoaded = True
                Dim all As New GartaNiaDictionary(Of SettingEnum, Setting)
                For Each setting As SettingEnum In _AllValueStringsNew.Keys
                    all(setting) = New Setting(provider, setting, String.Empty)
                Next
                Settings.AllSettings = all
            End SyncLock
        End Sub

        ''' <summary>
        ''' The cached value of setting, else the stored one (then cached), else its default.
        ''' </summary>
        Public Shared Function GetValueNew(ByVal provider As Provider, ByVal setting As SettingEnum) As Value
            Dim result As Value = Nothing
            SyncLock _AllValueStringsNewLock
                _AllValueStringsNew.TryGetValue(setting, result)
            End SyncLock
            If result Is Nothing AndAlso provider IsNot Nothing Then
                result = LoadById(provider, setting)
                If result IsNot Nothing Then AddValueStringNew(setting, result)
            End If
            If result Is Nothing Then result = GetDefaultValue(provider, setting, True)
            Return result
        End Function

        Public Shared Function LoadById(ByVal provider As Provider, ByVal setting As SettingEnum) As Value
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Setting.LoadById(setting)
        End Function

        ''' <summary>
        ''' The default value of setting, of the value class its type calls for. The flag asks for a
        ''' value even where the setting has no default text.
        ''' </summary>
        Public Shared Function GetDefaultValue(ByVal provider As Provider, ByVal setting As SettingEnum, Optional ByVal createIfNoDefault As Boolean = True) As Value
            Return Values.DefaultValue(provider, setting)
        End Function

        ''' <summary>
        ''' A value of the class the setting's type calls for, holding the given texts.
        ''' </summary>
        Public Shared Function CreateValueNew(ByVal provider As Provider, ByVal setting As SettingEnum, ByVal valueString As String, ByVal valueUserString As String) As Value
            Dim result As Value = Values.DefaultValue(provider, setting)
            If result Is Nothing Then Return Nothing
            result.Setting = setting
            result.SetValueString(TypeSetting.AdminSetting) = valueString
            result.SetValueString(TypeSetting.UserSetting) = valueUserString
            Return result
        End Function

        ''' <summary>
        ''' Reports a setting that the code reached without knowing how to make its value.
        ''' </summary>
        Public Shared Sub ProcessingUnknownSetting(ByVal provider As Provider, ByVal setting As SettingEnum, ByVal place As String)
            Trace.TraceWarning(String.Format("Unknown setting {0} ({1}) in {2}", setting, CInt(setting), place))
        End Sub

        ''' <summary>
        ''' Reports a value type that the code reached without knowing its default.
        ''' </summary>
        Public Shared Sub ProcessingUnknownValueTypeError(ByVal provider As Provider, ByVal valueType As SettingValueType, ByVal place As String, ByVal setting As SettingEnum)
            Trace.TraceWarning(String.Format("Unknown value type {0} of setting {1} in {2}", valueType, setting, place))
        End Sub

#End Region

#Region " Serialization "

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(GetType(Value).Name)
            parentElement.AppendChild(element)
            SetAttribute(element, "setting", CInt(_Setting))
            SetAttribute(element, "value", _ValueString)
            SetAttribute(element, "userValue", _ValueUserString)
            SetAttribute(element, "allowUserSetting", AllowUserSetting)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As Value
            If currentElement Is Nothing Then Return Nothing
            Dim setting As SettingEnum = CType(GetInteger(currentElement, "setting"), SettingEnum)
            Dim result As Value = CreateValueNew(provider, setting, GetString(currentElement, "value"), GetString(currentElement, "userValue"))
            If result IsNot Nothing Then result.AllowUserSetting = GetBoolean(currentElement, "allowUserSetting")
            Return result
        End Function

        ''' <summary>
        ''' Reads the values under the child element called name of parentElement, keyed by setting.
        ''' </summary>
        Public Shared Function FromXmlToDictionary(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As GartaNiaDictionary(Of SettingEnum, Value)
            Dim result As New GartaNiaDictionary(Of SettingEnum, Value)
            Dim element As System.Xml.XmlElement = TryCast(parentElement?.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return result
            For Each child As System.Xml.XmlNode In element.ChildNodes
                Dim childElement As System.Xml.XmlElement = TryCast(child, System.Xml.XmlElement)
                If childElement Is Nothing Then Continue For
                Dim item As Value = FromXml(provider, childElement)
                If item IsNot Nothing Then result(item.Setting) = item
            Next
            Return result
        End Function

#End Region

    End Class
End Namespace
