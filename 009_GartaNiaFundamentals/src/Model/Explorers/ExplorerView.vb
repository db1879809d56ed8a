' Defines the column view entity, which holds a named list of column descriptors plus flags saying
' where the view may be offered. It also defines a small record that ties a view to a user, a
' record and a node type. Both types have private constructors, so code here builds them only
' through their shared Create and FromXml methods. Loading, saving, name checks, usage checks and
' deletion are all passed to matching members on the Provider. ToXml and FromXml form a round
' trip: optional attributes are written only when they differ from the field defaults, and are
' read only when present, so a missing attribute leaves the default in place.
' GetDefaultViewFromSetting turns a column-view setting into a view id, loads that view, and logs
' notes on whatever was missing.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Setting.TypeSetting
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Log

Namespace Model.Explorers

    ''' <summary>
    ''' Column view entity. DisplayName, InUse, Save and Delete all go through the Provider given at
    ''' construction, and the constructor is private, so new instances come from Create or FromXml.
    ''' </summary>
    Public Class ExplorerView

        Inherits GartaNiaObject

#Region "Components"

        ''' <summary>
        ''' The numeric values are stored: ToXml writes CInt(Type) under the attribute "t".
        ''' Renumbering a member changes how views that are already stored are read back.
        ''' </summary>
        Public Enum ExplorerViewType
            All = 0
            DocumentExplorer = 1
            AddressBook = 2
            ' Further members that callers use, numbered after the last value in order of first use.
            ContactColumnView = 3
            Gui = 4
            SearchResult = 5
        End Enum

        Public Const NodeTypesMaxLength As Integer = 250

#End Region

#Region "Fields"

        Private _ExplorerViewId As Integer
        Public Const DisplayName_MaxLength As Integer = 255
        Private _DisplayName As String
        ''' <summary>
        ''' DocumentExplorer is the default. ToXml therefore omits "t" for this value, and FromXml
        ''' keeps it when "t" is absent.
        ''' </summary>
        Private _Type As ExplorerViewType = ExplorerViewType.DocumentExplorer
        ''' <summary>
        ''' The AllowOn flags below start as True. ToXml writes one only when it is False, so a
        ''' missing attribute is read back as True.
        ''' </summary>
        Private _AllowOnOU As Boolean = True
        Private _AllowOnOUFolder As Boolean = True
        Private _AllowOnFile As Boolean = True
        Private _AllowOnFileFolder As Boolean = True
        Private _AllowOnRelatedFileAndDocumentsOnAddressBook As Boolean = True
        Private _AllowOnSearch As Boolean = True
        Private _AllowOnAddressBook As Boolean = True
        ''' <summary>
        ''' Can be Nothing, for example after Create. ToXml then writes no columns, and Copy loads
        ''' the columns from the provider before copying.
        ''' </summary>
        Private _Columns As GartaNiaObjectList(Of ExplorerColumnDescriptor)
        Private _Created As Date
        Private _CreatedBy As Integer
        Private _CreatedBy_DisplayName As String = String.Empty
        Private _LastEdited As Date
        Private _LastEditedBy As Integer
        Private _LastEditedBy_DisplayName As String = String.Empty
        ''' <summary>
        ''' This flag and _hasPermissions and _AvailableToEveryone start as False and are written to
        ''' XML only when True.
        ''' </summary>
        Private _Shared As Boolean = False
        ''' <summary>
        ''' The default row count is 3. ToXml writes "rC" only for other values, and FromXml keeps 3
        ''' when "rC" is missing.
        ''' </summary>
        Private _RowCount As Integer = 3
        Private _hasPermissions As Boolean = False
        Private _AvailableToEveryone As Boolean = False
        ''' <summary>
        ''' Has no value until InUse is first read. After that it keeps the provider's answer for
        ''' the life of the instance, and nothing here clears it.
        ''' </summary>
        Private _InUse As Nullable(Of Boolean)

        '''<summary>
        ''' BASIC PROPERTIES
        '''</summary>
        Public Property ExplorerViewId() As Integer
            Get
                Return _ExplorerViewId
            End Get
            Set(ByVal value As Integer)
                _ExplorerViewId = value
            End Set
        End Property
        ''' <summary>
        ''' The getter passes the stored text through Label.GetLabelIfIsLabel with the provider's
        ''' current user, or with Nothing when there is no provider or user. The setter stores raw
        ''' text, so a read can differ from what was written.
        ''' </summary>
        Public Property DisplayName() As String
            Get

                Dim currentUser As User = Nothing
                If Me.Provider IsNot Nothing _
                    AndAlso Me.Provider.CurrentUser IsNot Nothing Then
                    currentUser = Provider.CurrentUser
                End If

                ' Return the DisplayName if the CurrentUser is Nothing
                Return Fundamentals.Label.GetLabelIfIsLabel(_DisplayName, currentUser)
            End Get
            Set(value As String)
                _DisplayName = value
            End Set
        End Property
        ''' <summary>
        ''' Returns the raw stored text with no label lookup. ToXml and FromXml also use this raw
        ''' value, so a label key survives a round trip.
        ''' </summary>
        Public ReadOnly Property DisplayNameLabel() As String
            Get
                Return _DisplayName
            End Get
        End Property
        Public Property Type() As ExplorerViewType
            Get
                Return _Type
            End Get
            Set(value As ExplorerViewType)
                _Type = value
            End Set
        End Property
        Public Property AllowOnOU() As Boolean
            Get
                Return _AllowOnOU
            End Get
            Set(ByVal value As Boolean)
                _AllowOnOU = value
            End Set
        End Property
        Public Property AllowOnOUFolder() As Boolean
            Get
                Return _AllowOnOUFolder
            End Get
            Set(ByVal value As Boolean)
                _AllowOnOUFolder = value
            End Set
        End Property
        Public Property AllowOnFile() As Boolean
            Get
                Return _AllowOnFile
            End Get
            Set(ByVal value As Boolean)
                _AllowOnFile = value
            End Set
        End Property
        Public Property AllowOnFileFolder() As Boolean
            Get
                Return _AllowOnFileFolder
            End Get
            Set(ByVal value As Boolean)
                _AllowOnFileFolder = value
            End Set
        End Property
        Public Property AllowOnRelatedFileAndDocumentsOnAddressBook() As Boolean
            Get
                Return _AllowOnRelatedFileAndDocumentsOnAddressBook
            End Get
            Set(value As Boolean)
                _AllowOnRelatedFileAndDocumentsOnAddressBook = value
            End Set
        End Property
        Public Property AllowOnSearch() As Boolean
            Get
                Return _AllowOnSearch
            End Get
            Set(ByVal value As Boolean)
                _AllowOnSearch = value
            End Set
        End Property
        ''' <summary>
        ''' Worked out from Type rather than from a stored flag: it is True only for AddressBook
        ''' views. It is never written to XML, because "t" already carries it.
        ''' </summary>
        Public ReadOnly Property AllowOnAddressBook() As Boolean
            Get
                Return _Type = ExplorerViewType.AddressBook
            End Get
        End Property
        Public Property Columns() As GartaNiaObjectList(Of ExplorerColumnDescriptor)
            Get
                Return _Columns
            End Get
            Set(ByVal value As GartaNiaObjectList(Of ExplorerColumnDescriptor))
                _Columns = value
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
        ''' Created is held in UTC. The getter converts it to local time and the setter converts
        ''' back, so setting 10:00 local at UTC+2 stores 08:00. ToLocalTime treats a value of
        ''' unspecified kind as UTC.
        ''' </summary>
        Public Property Created_LocalTime As Date
            Get
                Return Created.ToLocalTime
            End Get
            Set(value As Date)
                Created = value.ToUniversalTime
            End Set
        End Property
        Public Property CreatedBy As Integer
            Get
                Return _CreatedBy
            End Get
            Set(ByVal value As Integer)
                _CreatedBy = value
            End Set
        End Property
        Public Property CreatedBy_DisplayName() As String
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
        ''' <summary>
        ''' Same local/UTC conversion as Created_LocalTime, applied to LastEdited.
        ''' </summary>
        Public Property LastEdited_LocalTime As Date
            Get
                Return LastEdited.ToLocalTime
            End Get
            Set(value As Date)
                LastEdited = value.ToUniversalTime
            End Set
        End Property
        Public Property LastEditedBy As Integer
            Get
                Return _LastEditedBy
            End Get
            Set(ByVal value As Integer)
                _LastEditedBy = value
            End Set
        End Property
        Public Property LastEditedBy_DisplayName() As String
            Get
                Return _LastEditedBy_DisplayName
            End Get
            Set(ByVal value As String)
                _LastEditedBy_DisplayName = value
            End Set
        End Property
        Public Property [Shared]() As Boolean
            Get
                Return _Shared
            End Get
            Set(ByVal value As Boolean)
                _Shared = value
            End Set
        End Property
        Public Property RowCount() As Integer
            Get
                Return _RowCount
            End Get
            Set(ByVal value As Integer)
                _RowCount = value
            End Set
        End Property

        '''<summary>
        ''' This property is not persisted!
        '''</summary>
        Public Property HasPermissions() As Boolean
            Get
                Return _hasPermissions
            End Get
            Set(ByVal value As Boolean)
                _hasPermissions = value
            End Set
        End Property

        '''<summary>
        ''' This property is not persisted!
        '''</summary>
        Public Property AvailableToEveryone() As Boolean
            Get
                Return _AvailableToEveryone
            End Get
            Set(ByVal value As Boolean)
                _AvailableToEveryone = value
            End Set
        End Property

        ''' <summary>
        ''' The first read asks the provider through IsInUse with the current ExplorerViewId. Later
        ''' reads return the cached value, even if the id has changed since.
        ''' </summary>
        Public ReadOnly Property InUse() As Boolean
            Get
                If Not _InUse.HasValue Then
                    _InUse = ExplorerView.IsInUse(Provider, Me.ExplorerViewId)
                End If
                Return _InUse.Value
            End Get
        End Property

#End Region

#Region "Contructor"

        '''<summary>
        ''' Private Constructor
        '''</summary>
        Private Sub New(ByVal provider As Provider)
            ' Private, so callers must go through Create or FromXml, which check the provider.
            MyBase.New(provider)
        End Sub

#End Region

#Region "Shared Methods"

        ''' <summary>
        ''' Throws on a Nothing provider. Otherwise it returns a view with the field defaults: type
        ''' DocumentExplorer, every settable AllowOn flag True, RowCount 3, Columns Nothing, and id
        ''' 0, so IsNewObject is True.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As ExplorerView

            'check parameters
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            'create entity
            Return New ExplorerView(provider)

        End Function

        '''<summary>
        ''' Explorer View To XML
        '''</summary>
        '''<param name="parentElement">The underlying parent XML element.</param>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

            ' Attributes are added to the element returned by the base class.
            Dim currentElement = MyBase.ToXml(parentElement)

            ' The id, the name and the creator and editor fields are written every time. Only "t"
            ' and the flags further down are optional.
            SetAttribute(currentElement, "id", _ExplorerViewId)
            ' Writes the raw field, not the label-resolved DisplayName property.
            SetAttribute(currentElement, "dN", _DisplayName) ' User Editable

            ' Only set if it is not default value
            If Me._Type <> ExplorerViewType.DocumentExplorer Then
                SetAttribute(currentElement, "t", CInt(_Type))
            End If

            SetAttribute(currentElement, "cB", _CreatedBy)
            SetAttribute(currentElement, "cB_DN", _CreatedBy_DisplayName)
            SetAttribute(currentElement, "c", _Created)
            SetAttribute(currentElement, "lEB", _LastEditedBy)
            SetAttribute(currentElement, "lE", _LastEdited)
            SetAttribute(currentElement, "lE_DN", _LastEditedBy_DisplayName)

            'Columns
            If Columns IsNot Nothing Then
                ' The columns go into the same element under the name "col", which FromXml reads
                ' back with the same name.
                Columns.ToXml(currentElement, "col")
            End If

            ' From here on each attribute is written only when it differs from its field default.
            ' FromXml treats a missing attribute as that default, so both methods must keep the
            ' same defaults.
            If _Shared Then
                SetAttribute(currentElement, "sh", _Shared)
            End If

            If Not _AllowOnOU Then
                SetAttribute(currentElement, "onOU", _AllowOnOU)
            End If

            If Not _AllowOnOUFolder Then
                SetAttribute(currentElement, "onOUFolder", _AllowOnOUFolder)
            End If

            If Not _AllowOnFile Then
                SetAttribute(currentElement, "onFile", _AllowOnFile)
            End If

            If Not _AllowOnFileFolder Then
                SetAttribute(currentElement, "onFileFolder", _AllowOnFileFolder)
            End If

            ' For example, RowCount 5 writes rC="5", while RowCount 3 writes nothing and reads
            ' back as 3.
            If _RowCount <> 3 Then
                SetAttribute(currentElement, "rC", _RowCount)
            End If

            If _hasPermissions Then
                SetAttribute(currentElement, "hP", _hasPermissions)
            End If

            If _AvailableToEveryone Then
                SetAttribute(currentElement, "aTE", _AvailableToEveryone)
            End If

            If Not _AllowOnRelatedFileAndDocumentsOnAddressBook Then
                SetAttribute(currentElement, "onRelated", _AllowOnRelatedFileAndDocumentsOnAddressBook)
            End If

            If Not _AllowOnSearch Then
                SetAttribute(currentElement, "onSearch", _AllowOnSearch)
            End If

            ' AllowOnAddressBook has no attribute, because it follows from "t".
            Return currentElement

        End Function

        '''<summary>
        ''' Deserializes the given XML into a explorerView object.
        '''</summary>
        '''<param name="provider">The provider interface.</param>
        '''<param name="currentElement">The XML element containing the data.</param>
        '''<returns>A explorerView entity.</returns>
        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As ExplorerView

            'check parameters
            If provider Is Nothing Then
                ' Only the provider is checked for Nothing here.
                Throw New ArgumentNullException("provider")
            End If

            'check element
            If currentElement.Name <> GetType(ExplorerView).Name Then
                ' The element name must equal the type name "ExplorerView", which is the name
                ' ToXml's output is expected to carry.
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(ExplorerView).Name, currentElement.Name))
            End If

            'create entity
            Dim newView As New ExplorerView(provider)

            ' Fields are set directly instead of through the properties, so DisplayName is stored
            ' raw and no setter logic runs.
            With newView

                'set values
                ._ExplorerViewId = GetInteger(currentElement, "id")
                ._DisplayName = GetString(currentElement, "dN") ' User Editable

                If currentElement.HasAttribute("t") Then
                    ' An integer that matches no enum member is still cast without error and kept
                    ' as the type.
                    ._Type = CType(GetInteger(currentElement, "t"), ExplorerViewType)
                End If

                ._CreatedBy = GetInteger(currentElement, "cB")
                ._CreatedBy_DisplayName = GetString(currentElement, "cB_DN")
                ._Created = GetDate(currentElement, "c")

                ._LastEditedBy = GetInteger(currentElement, "lEB")
                ._LastEditedBy_DisplayName = GetString(currentElement, "lE_DN")
                ._LastEdited = GetDate(currentElement, "lE")

                ' Columns is always replaced by the list read from the "col" entries, using the
                ' provider's ExplorerColumnDescriptor member.
                .Columns = GartaNiaObjectList(Of ExplorerColumnDescriptor).FromXml(provider.ExplorerColumnDescriptor, currentElement, "col")

                ' Each optional attribute below overrides its field default only when present,
                ' which mirrors the conditional writes in ToXml.
                If currentElement.HasAttribute("sh") Then
                    ._Shared = GetBoolean(currentElement, "sh")
                End If

                If currentElement.HasAttribute("onOU") Then
                    ._AllowOnOU = GetBoolean(currentElement, "onOU")
                End If

                If currentElement.HasAttribute("onOUFolder") Then
                    ._AllowOnOUFolder = GetBoolean(currentElement, "onOUFolder")
                End If

                If currentElement.HasAttribute("onFile") Then
                    ._AllowOnFile = GetBoolean(currentElement, "onFile")
                End If

                If currentElement.HasAttribute("onFileFolder") Then
                    ._AllowOnFileFolder = GetBoolean(currentElement, "onFileFolder")
                End If

                If currentElement.HasAttribute("rC") Then
                    ._RowCount = GetInteger(currentElement, "rC")
                End If

                ' not available for addressbook
                If currentElement.HasAttribute("onSearch") Then
                    ._AllowOnSearch = GetBoolean(currentElement, "onSearch")
                End If

                If currentElement.HasAttribute("hP") Then
                    ._hasPermissions = GetBoolean(currentElement, "hP")
                End If

                If currentElement.HasAttribute("aTE") Then
                    ._AvailableToEveryone = GetBoolean(currentElement, "aTE")
                End If

                If currentElement.HasAttribute("onRelated") Then
                    ._AllowOnRelatedFileAndDocumentsOnAddressBook = GetBoolean(currentElement, "onRelated")
                End If

            End With

            'return the entity
            Return newView

        End Function

        ''' <summary>
        ''' Returns the Default View based on the given Setting ID
        ''' </summary>
        Public Shared Function GetDefaultViewFromSetting(provider As Provider, setting As SettingEnum, Optional loadColumnData As Boolean = True) As ExplorerView

            ' Check settingId
            If setting <> SettingEnum.SubordinatedColumnViewLevel _
                AndAlso setting <> SettingEnum.FileColumnViewLevel _
                AndAlso setting <> SettingEnum.AccumulatedTasksColumnViewLevel _
                AndAlso setting <> SettingEnum.UploadQueueColumnViewLevel _
                AndAlso setting <> SettingEnum.AddressBook_ColumnView_For_MailList _
                AndAlso setting <> SettingEnum.ColumnViewForAddressBook _
                AndAlso setting <> SettingEnum.DocumentMailListExplorerView Then

                ' Only the seven column-view settings tested above are accepted. Any other
                ' SettingEnum value fails here before any lookup.
                Throw New ArgumentException("Only settings, which are used for describing Column views are allowed")
            End If

            ' result holds the resolved view id and stays 0 when no setting value is found, which
            ' leads to returning Nothing. debugLog gathers a note for each missing piece and is
            ' logged once at the end, and only if it is not empty.
            Dim result As Integer = 0
            Dim debugLog As String = String.Empty
            Dim defaultValue As Setting.Value = Nothing

            ' The mail-list address book setting skips the global settings cache. For every other
            ' setting the cache is tried first, and any exception is added to debugLog instead of
            ' being thrown.
            If setting <> SettingEnum.AddressBook_ColumnView_For_MailList Then
                Try

                    ' Get Global default Value
                    Dim settingObj = Settings.AllSettings(setting)

                    If settingObj IsNot Nothing AndAlso settingObj.Value IsNot Nothing Then
                        defaultValue = settingObj.Value
                    Else
                        debugLog &= vbCrLf & "SettingObj.Value Nothing!"
                    End If
                Catch ex As Exception
                    debugLog &= vbCrLf & ex.ToString()
                End Try
            End If

            ' Load the Default if not already loaded
            If defaultValue Is Nothing Then

                ' Runs only when the cache gave no value. The mail-list setting is built through
                ' Values.GetColumnViewForMailListValue, and all other settings are loaded by id
                ' through the provider.
                Select Case setting
                    Case SettingEnum.AddressBook_ColumnView_For_MailList
                        defaultValue = Model.Setting.Values.GetColumnViewForMailListValue(provider)
                    Case Else
                        defaultValue = provider.Setting.LoadById(setting)
                End Select
            End If

            If defaultValue IsNot Nothing Then
                ' Worked example: a user setting with value 42 gives 42 and the admin value is
                ' never read. A user value of 0 reads the admin value instead, and if that is also
                ' 0 the method returns Nothing.
                Dim loadFromSystemSettings = False

                ' Check if UserSetting set
                If defaultValue.IsUserSetting Then
                    ' The user value is read first; a user value of 0 or 10000 is treated as unset
                    ' and falls back to the admin value below. The setting value must be a
                    ' GartaNiaObjectListValue(Of ExplorerView), or this cast throws.
                    result = CType(defaultValue, GartaNiaObjectListValue(Of ExplorerView))(TypeSetting.UserSetting)

                    If result = 0 OrElse result = 10000 Then
                        loadFromSystemSettings = True
                    End If
                Else
                    loadFromSystemSettings = True
                End If

                If loadFromSystemSettings Then
                    result = CType(defaultValue, GartaNiaObjectListValue(Of ExplorerView))(TypeSetting.AdminSetting)
                End If
            Else
                debugLog &= vbCrLf & "SettingValue is Nothing!"
            End If

            Dim viewObj As ExplorerView = Nothing
            ' A load happens only for a positive id other than 99999. Zero, 99999 and negative ids
            ' all return Nothing, and only a negative id adds a note.
            If result > 0 AndAlso result <> 99999 Then
                viewObj = LoadById(provider, result, loadColumnData)
            ElseIf result < 0 Then
                debugLog &= vbCrLf & "Result is less zero!"
            End If

            ' A positive id whose load still returns Nothing is noted, so a view that has gone
            ' missing shows up in the log.
            If result > 0 AndAlso result <> 99999 AndAlso viewObj Is Nothing Then
                debugLog &= vbCrLf & "DefaultView is Nothing!"
            End If

            ' Debug Log
            If Not String.IsNullOrEmpty(debugLog) Then
                ' The message starts with the setting's number, its name and the result. The
                ' identifier joins a fixed prefix with the setting number, so each setting is
                ' logged under its own key. Any failure while logging is swallowed and never
                ' changes the return value.
                Try
                    Dim resultLog = $"Debug - GetDefaultViewFromSetting: SettingId: {(CInt(setting)).ToString()} ({setting.ToString()}); Result: {result.ToString()}"
                    Dim message = resultLog & vbCrLf & debugLog
                    Dim errorIdentifier = $"124348_{(CInt(setting)).ToString()}"

                    LogException.MultipleLog(provider, errorIdentifier, message, ExceptionType.Client, False, 1)
                Catch ex As Exception

                End Try
            End If

            ' Can be Nothing in every case listed above, so callers must check the result.
            Return viewObj
        End Function

        ''' <summary>
        ''' Returns true or false if the given NodeType supports ColumnView
        ''' </summary>
        Public Shared Function SupportsColumnView(nodeType As NodeType) As Boolean
            ' True only for the nine node types listed; every other NodeType gives False.
            Return nodeType = NodeType.OU _
                   OrElse nodeType = NodeType.OUPartOfContact _
                   OrElse nodeType = NodeType.OUGroup _
                   OrElse nodeType = NodeType.OUTrustee _
                   OrElse nodeType = NodeType.Document _
                   OrElse nodeType = NodeType.Email _
                   OrElse nodeType = NodeType.OUFolder _
                   OrElse nodeType = NodeType.FileGeneral _
                   OrElse nodeType = NodeType.FileFolder
        End Function

        Public Overrides ReadOnly Property IsNewObject() As Boolean
            Get
                ' An id of 0 marks a view that has not been saved yet. Copy resets the id to 0, so
                ' an unsaved copy counts as new.
                Return ExplorerViewId = 0
            End Get
        End Property

        Public Shared Function LoadById(provider As Provider, explorerViewId As Integer, Optional loadColumnData As Boolean = True) As ExplorerView

            'check parameters
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' Only this wrapper checks the provider. The wrappers below call it directly, so
            ' passing Nothing to them raises NullReferenceException.
            Return provider.ExplorerView.LoadById(explorerViewId, loadColumnData)

        End Function

        Public Shared Function LoadByType(provider As Provider, type As ExplorerViewType, checkPermissions As Boolean, loadShared As Boolean, loadColumnData As Boolean) As GartaNiaObjectList(Of ExplorerView)
            Return provider.ExplorerView.LoadByType(type, checkPermissions, loadShared, loadColumnData)
        End Function

        Public Shared Function LoadByNodeType(provider As Provider, type As ExplorerViewType, nodeType As NodeType, checkPermissions As Boolean, Optional loadColumnData As Boolean = True) As GartaNiaObjectList(Of ExplorerView)
            Return provider.ExplorerView.LoadByNodeType(type, nodeType, checkPermissions, loadColumnData)
        End Function

        ''' <summary>
        ''' Calls its own provider member rather than LoadByNodeType with loadColumnData set to
        ''' False.
        ''' </summary>
        Public Shared Function LoadByNodeTypeWithoutColumnData(provider As Provider, type As ExplorerViewType, nodeType As NodeType, checkPermissions As Boolean) As GartaNiaObjectList(Of ExplorerView)
            Return provider.ExplorerView.LoadByNodeTypeWithoutColumnData(type, nodeType, checkPermissions)
        End Function

        Public Shared Function CheckName(provider As Provider, explorerViewId As Integer, name As String) As Boolean
            Return provider.ExplorerView.CheckName(explorerViewId, name)
        End Function

        Public Function Save(logAsCopy As Boolean) As Integer
            ' Returns the provider's integer result without storing it. Copy is the caller shown
            ' here that writes that result back into ExplorerViewId.
            Return Provider.ExplorerView.Save(Me, logAsCopy)
        End Function

        Public Shared Function Save(provider As Provider, view As ExplorerView, logAsCopy As Boolean) As Integer
            Return provider.ExplorerView.Save(view, logAsCopy)
        End Function

        Public Shared Function LoadAll(provider As Provider, Optional loadColumnData As Boolean = True) As GartaNiaObjectList(Of ExplorerView)
            Return provider.ExplorerView.LoadAll(loadColumnData)
        End Function

        Public Shared Function IsInUse(provider As Provider, explorerViewId As Integer) As Boolean
            ' Asks the provider on every call, with no caching. The InUse property caches the
            ' answer per instance.
            Return provider.ExplorerView.IsInUse(explorerViewId)
        End Function

        Public Shared Function IsUsedByNodes(provider As Provider, explorerViewId As Integer, nodeTypeId As Integer) As Boolean
            Return provider.ExplorerView.IsUsedByNodes(explorerViewId, nodeTypeId)
        End Function

        '''<summary>
        ''' Creates a copy of a explorer view.
        '''</summary>
        Public Shared Function Copy(provider As Provider, sourceExplorerView As ExplorerView, targetName As String, saveAfterCopy As Boolean, logAsCopy As Boolean) As ExplorerView

            ' A Nothing source gives Nothing back, and nothing is loaded or saved.
            If sourceExplorerView IsNot Nothing Then

                'Clone the view
                Dim copiedView As ExplorerView = sourceExplorerView.Clone()

                With copiedView
                    'Change Id and name
                    .ExplorerViewId = 0
                    ' Goes through the DisplayName setter, which stores targetName raw.
                    .DisplayName = targetName

                    'Change column items
                    .Columns = New GartaNiaObjectList(Of ExplorerColumnDescriptor)

                    'Make sure the col column collection is loaded.
                    If sourceExplorerView.Columns Is Nothing Then
                        ' When the source has no columns loaded, they are loaded by its id and
                        ' stored on the source itself, so the source instance changes as a side
                        ' effect.
                        sourceExplorerView.Columns = Fundamentals.Model.Explorers.ExplorerColumnDescriptor.LoadByExplorerViewId(provider, sourceExplorerView.ExplorerViewId)
                    End If

                    'Copy Columns
                    For Each sourceColumn As ExplorerColumnDescriptor In sourceExplorerView.Columns
                        ' Each column is cloned, then its own id and its view id are set to 0 so
                        ' it is saved as a new row for the new view.
                        Dim columnDescriptor As ExplorerColumnDescriptor = sourceColumn.Clone(True)
                        columnDescriptor.ExplorerColumnDescriptorId = 0
                        columnDescriptor.ExplorerViewId = 0
                        ' Every copied column gets a new GUID string as its Name, so no copy keeps
                        ' a source column's name.
                        columnDescriptor.Name = Guid.NewGuid.ToString

                        .Columns.Add(columnDescriptor)
                    Next
                End With

                'save it
                If saveAfterCopy Then
                    ' The provider's result becomes the copy's id. When saveAfterCopy is False the
                    ' copy keeps id 0 and stays a new object.
                    copiedView.ExplorerViewId = copiedView.Save(logAsCopy)
                End If

                Return copiedView
            End If

            Return Nothing

        End Function

        '''<summary>
        ''' Deletes a explorerView.
        '''</summary>
        Public Sub Delete()
            ' Deletes by the current ExplorerViewId through this instance's Provider.
            Provider.ExplorerView.Delete(ExplorerViewId)
        End Sub

#End Region

#Region "Override Methods"

        '''<summary>
        ''' Refreshes the data.
        '''</summary>
        Public Overrides Sub Reload()
            'do nothing
        End Sub

        '''<summary>
        ''' Clones the entity.
        '''</summary>
        Public Shadows Function Clone() As ExplorerView
            ' Shadows rather than overrides, so only calls through an ExplorerView-typed reference
            ' reach this version. DirectCast throws InvalidCastException if the base clone is not
            ' an ExplorerView.
            Return DirectCast(MyBase.Clone, ExplorerView)
        End Function

        Public Overrides Function ToString() As String
            ' Uses the label-resolved DisplayName, so the text shown depends on the provider's
            ' current user.
            Return DisplayName
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Record that links a view id to a user and to a record paired with a node type id. It is
    ''' built through Create or FromXml and stored through the shared Save.
    ''' </summary>
    Public Class ExplorerViewUserRelation

        Inherits GartaNiaObject

#Region "Fields"

        Private _Id As Integer
        Private _ExplorerViewId As Integer
        Private _UserId As Integer
        Private _RecordId As Integer
        ''' <summary>
        ''' Holds the node type as a plain integer that backs NodeTypeId, not as the NodeType enum.
        ''' </summary>
        Private _NodeType As Integer

        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(value As Integer)
                _Id = value
            End Set
        End Property

        Public Property ExplorerViewId() As Integer
            Get
                Return _ExplorerViewId
            End Get
            Set(ByVal value As Integer)
                _ExplorerViewId = value
            End Set
        End Property

        Public Property UserId() As Integer
            Get
                Return _UserId
            End Get
            Set(ByVal value As Integer)
                _UserId = value
            End Set
        End Property

        Public Property RecordId() As Integer
            Get
                Return _RecordId
            End Get
            Set(ByVal value As Integer)
                _RecordId = value
            End Set
        End Property

        Public Property NodeTypeId() As Integer
            Get
                Return _NodeType
            End Get
            Set(ByVal value As Integer)
                _NodeType = value
            End Set
        End Property

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Private, so instances come from Create, FromXml or the provider.
        ''' </summary>
        Private Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Public Methods"

        Public Shared Function Create(ByVal provider As Provider) As ExplorerViewUserRelation
            'check parameters
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            'create entity
            Return New ExplorerViewUserRelation(provider)
        End Function

        Public Overrides Sub Reload()
            'do nothing
        End Sub

        Public Shared Function GetRelationForUserAndNode(provider As Provider, userId As Integer, RecordId As Integer, NodeTypeId As Integer) As ExplorerViewUserRelation
            'check parameters
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' The relation is found by the user, record and node type ids taken together.
            Return provider.ExplorerViewUserRelation.GetRelationForUserAndNode(userId, RecordId, NodeTypeId)
        End Function

        Public Shared Sub Save(provider As Provider, relation As ExplorerViewUserRelation)
            'check parameters
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' The provider's result is written to Id only when it is not zero. For example, a new
            ' relation with Id 0 and a result of 57 gets Id 57, while a result of 0 leaves the
            ' current Id unchanged.
            Dim result As Integer = provider.ExplorerViewUserRelation.Save(relation)
            If result <> 0 Then
                relation.Id = result
            End If
        End Sub

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            ' All five values are always written under full attribute names, with no default
            ' omission, so FromXml can read each one unconditionally.
            SetAttribute(currentElement, "id", Me.Id)
            SetAttribute(currentElement, "explorerViewId", Me.ExplorerViewId)
            SetAttribute(currentElement, "userId", Me.UserId)
            SetAttribute(currentElement, "recordId", Me.RecordId)
            SetAttribute(currentElement, "nodeTypeId", Me.NodeTypeId)

            Return currentElement
        End Function

        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As ExplorerViewUserRelation
            'check parameters
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            'check element
            If currentElement.Name <> GetType(ExplorerViewUserRelation).Name Then
                ' The element name must equal the type name "ExplorerViewUserRelation".
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(ExplorerViewUserRelation).Name, currentElement.Name))
            End If

            'create entity
            Dim relation As New ExplorerViewUserRelation(provider) With {
                .Id = GetInteger(currentElement, "id"),
                .ExplorerViewId = GetInteger(currentElement, "explorerViewId"),
                .UserId = GetInteger(currentElement, "userId"),
                .RecordId = GetInteger(currentElement, "recordId"),
                .NodeTypeId = GetInteger(currentElement, "nodeTypeId")
            }

            ' The values are set through the public property setters in the object initializer,
            ' right after the private constructor runs.
            Return relation
        End Function

#End Region

    End Class

End Namespace
