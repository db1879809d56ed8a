Imports GartaNia.Fundamentals.Model.Localization
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Localization
''' <summary>
''' A label is identified by its alias. It holds one original and one custom LabelItem per language,
''' each kept in its own dictionary keyed by language.
''' </summary>
Public Class Label : Inherits GartaNiaObject : Implements ICloneable



#Region "Fields"

#Region "Constants"


    ''' <summary>
    ''' The label original alias is staring with this character
    ''' </summary>
    Public Const ORIGINAL_ALIAS_START_TEXT As String = "@"

    ''' <summary>
    ''' The label custom alias is staring with this character
    ''' </summary>
    Public Const CUSTOM_ALIAS_START_TEXT As String = "@USR_"

    ''' <summary>
    ''' In case the File missing from the database but the Control, Page etc.
    ''' also the Label is missing from database the Developer can translate it
    ''' if the NullAliasText showing but the label language is "English" then upload it
    ''' </summary>
    Public Const NO_ALIAS_TEXT As String = "&NO_ALIAS_"

    ''' <summary>
    ''' This is the count of the Labels for quick synchronization 
    ''' It will synchronize the labels 
    ''' more then the default value 
    ''' but certainly our label count is under 100
    ''' if the count of labels more then 100 we need to check the code
    ''' </summary>
    Public Const MAX_COUNT_OF_LABELS_FOR_QUICK_SYNCHRONIZATION As Integer = 100
    ''' <summary>
    ''' This is the Alias max length
    ''' </summary>
    ''' <remarks>Minimum lenghts of the @ sign = 1 so @ = 1, @USR_ = 5</remarks>
    Public Const AliasMaxLength As Integer = 255

    ''' <summary>
    ''' This is the search text max length
    ''' </summary>
    Public Const SearchTextMaxLength As Integer = 255

#End Region

#Region "Label members"

    ''' <summary>
    ''' This is a unique index in the database
    ''' </summary>
    Private _Alias As String

    ''' <summary>
    ''' Type of the label built in vagy user created
    ''' </summary>
    Private _TypeLabel As enTypeLabel = enTypeLabel.BuiltIn

    ''' <summary>
    ''' This is the original labels
    ''' </summary>
    Private _OriginalLabels As New GartaNiaDictionary(Of Enums.Languages, LabelItem)

    ''' <summary>
    ''' This is the "Custom Labels" for the LabelItems
    ''' </summary>
    Private _CustomLabels As New GartaNiaDictionary(Of Enums.Languages, LabelItem)

#End Region

#Region "Label Filters"

    ''' <summary>
    ''' This is the filter member for Language 
    ''' </summary>
    Private _LanguageFilter As Enums.Languages?

#End Region

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Friend, so code outside the assembly gets instances through Create, FromXml, Clone or the
    ''' provider.
    ''' </summary>
    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

#End Region

#Region "Properties"

#Region "Label Properties"

    ''' <summary>
    ''' This is the Label Alias. It is an unique key in the database
    ''' </summary>
    Public Property [Alias] As String
        Get
            Return _Alias
        End Get
        Set(value As String)
            _Alias = value
        End Set
    End Property

    ''' <summary>
    ''' This is the TypeLabel of the Label if original or user created 
    ''' </summary>
    Public Property TypeLabel As enTypeLabel
        Get
            Return _TypeLabel
        End Get
        Set(value As enTypeLabel)
            _TypeLabel = value
        End Set
    End Property

    ''' <summary>
    ''' <para>This is the collection for the OriginalLabels.</para>
    ''' <para>We add an item to the collection the Language will be the key.</para>
    ''' </summary>
    ''' <param name="language">
    ''' This is the Language value for the key value (dictionary)
    ''' </param>
    ''' <remarks>Label Property.</remarks>
    Default Public Property OriginalLabels(language As Enums.Languages) As LabelItem
        Get
            If _OriginalLabels.ContainsKey(language) Then
                ' The getter casts to OriginalLabelItem, so only that subclass may be stored here.
                ' Any other LabelItem under this key makes the read throw InvalidCastException.
                Return CType(_OriginalLabels(language), OriginalLabelItem)
            Else
                Return Nothing
            End If
        End Get
        Set(value As LabelItem)
            If Not value Is Nothing Then
                If Not _OriginalLabels.ContainsKey(language) Then
                    ' The key written is value.Language.cpb. The index argument only decides
                    ' between add and replace, and Clone passes the item's own language as the
                    ' index.
                    _OriginalLabels.Add(value.Language.cpb, value)
                Else
                    _OriginalLabels(value.Language.cpb) = value
                End If
            Else
                If _OriginalLabels.ContainsKey(language) Then
                    ' Assigning Nothing removes the entry for the index argument's language.
                    _OriginalLabels.Remove(language)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the "OriginalLabels" list
    ''' Only for reading
    ''' If we want to add items to our collection use the "OriginalLabels" Property.
    ''' </summary>
    Public ReadOnly Property OriginalLabelsList As GartaNiaObjectList(Of OriginalLabelItem)
        Get
            ' Returns Nothing rather than an empty list when there are no items, so callers must
            ' check for Nothing. Each call builds a new list, so adding to the returned list does
            ' not change the label.
            If _OriginalLabels Is Nothing OrElse _OriginalLabels.Count = 0 Then
                Return Nothing
            Else
                Dim list As New GartaNiaObjectList(Of OriginalLabelItem)
                ' Each value is cast to OriginalLabelItem, so a value of another subclass throws
                ' here.
                For Each Item As OriginalLabelItem In _OriginalLabels.Values
                    list.Add(Item)
                Next
                Return list
            End If
        End Get
    End Property

    ''' <summary>
    ''' This is the list of the LabelItems by the type of the LabelItem
    ''' Only for reading
    ''' </summary>
    ''' <param name="typeLabelItem">
    ''' This is the type of the LabelItems (Original or Custom)
    ''' </param>
    Public ReadOnly Property LabelItemsList(typeLabelItem As LabelItem.enTypeLabelItem) As GartaNiaObjectList(Of LabelItem)
        Get
            ' If the chosen dictionary is empty, the result is Nothing. If typeLabelItem matches
            ' neither case, the result is an empty list.
            Dim list As New GartaNiaObjectList(Of LabelItem)
            Select Case typeLabelItem
                Case LabelItem.enTypeLabelItem.OriginalType
                    If _OriginalLabels Is Nothing OrElse _OriginalLabels.Count = 0 Then Return Nothing
                    For Each Item As LabelItem In _OriginalLabels.Values
                        list.Add(Item)
                    Next
                Case LabelItem.enTypeLabelItem.CustomType
                    If _CustomLabels Is Nothing OrElse _CustomLabels.Count = 0 Then Return Nothing
                    For Each Item As LabelItem In _CustomLabels.Values
                        list.Add(Item)
                    Next
            End Select
            Return list
        End Get
    End Property

    ''' <summary>
    ''' <para>This is the collection for the "LabelItems".</para>
    ''' <para>We add an item to the collection the Language will be the key.</para>
    ''' </summary>
    ''' <param name="language">
    ''' This is the Language value for the key value (dictionary)
    ''' </param>
    Public Property CustomLabels(language As Enums.Languages) As LabelItem
        Get
            If _CustomLabels.ContainsKey(language) Then
                ' The getter casts to CustomLabelItem, so only that subclass may be stored in
                ' _CustomLabels.
                Return CType(_CustomLabels(language), CustomLabelItem)
            Else
                Return Nothing
            End If
        End Get
        Set(value As LabelItem)
            If Not value Is Nothing Then
                If Not _CustomLabels.ContainsKey(language) Then
                    _CustomLabels.Add(value.Language.cpb, value)
                Else
                    _CustomLabels(value.Language.cpb) = value
                End If
            Else
                If _CustomLabels.ContainsKey(language) Then
                    _CustomLabels.Remove(language)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the "CustomLabels" list
    ''' Only for reading
    ''' If we want to add items to our collection use the "CustomLabels" Property.
    ''' </summary>
    Public ReadOnly Property CustomLabelsList As GartaNiaObjectList(Of CustomLabelItem)
        Get
            ' Returns Nothing rather than an empty list when there are no custom items. The list
            ' is rebuilt on every read.
            If _CustomLabels Is Nothing OrElse _CustomLabels.Count = 0 Then
                Return Nothing
            Else
                Dim list As New GartaNiaObjectList(Of CustomLabelItem)
                For Each Item As CustomLabelItem In _CustomLabels.Values
                    list.Add(Item)
                Next
                Return list
            End If
        End Get
    End Property

    ''' <summary>
    ''' Return the count of OriginalLabelItem of the Label object
    ''' </summary>
    Public ReadOnly Property CountOriginalLabelItem As Integer
        Get
            If _OriginalLabels Is Nothing Then Return 0
            Return _OriginalLabels.Count
        End Get
    End Property

    ''' <summary>
    ''' Return the count of CustomLabelItem of the Label object
    ''' </summary>
    Public ReadOnly Property CountCustomLabelItem As Integer
        Get
            If _CustomLabels Is Nothing Then Return 0
            Return _CustomLabels.Count
        End Get
    End Property


    ''' <summary>
    ''' A "Invalid" Label doesn't have OriginalLabel.
    ''' </summary>
    ''' <value>Readonly Property</value>
    ''' <returns>
    ''' <para>Returning "True" if the OriginalLabels dictionary exists and contains at least "1" element. Else "Firse" value will return.</para>
    ''' </returns>
    ''' <remarks>Label Property</remarks>
    Public ReadOnly Property IsValid As Boolean
        Get
            ' OriginLabels should be the first dictionary that filled
            If _OriginalLabels Is Nothing OrElse _OriginalLabels.Count = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

#End Region

#Region "Label Filters"

    ''' <summary>
    ''' Language definition in Database  only for application
    '''  should be used as a default value 
    '''  should be filled when the application started
    ''' </summary>
    Public Property LanguageFilter As Enums.Languages
        Get
            ' The language is resolved once and then cached. Any exception from the settings
            ' lookup falls back to English, and later changes to the settings are not seen until
            ' the setter is used.
            If Not _LanguageFilter.HasValue Then
                ' try to load from programm settings the actual language for the Application
                ' not that if user is logged in then we will call the "SetLanguageQuickly"
                Try
                    _LanguageFilter = Model.Users.User.GetLanguageFromSettings(Me.Provider)
                Catch ex As Exception
                    _LanguageFilter = Enums.Languages.English
                End Try
            End If
            Return _LanguageFilter.Value
        End Get
        Set(value As Enums.Languages)
            _LanguageFilter = value
        End Set
    End Property

    Public ReadOnly Property LangageObject As Model.Localization.Language
        Get
            ' Reading this reads LanguageFilter, so the first access may trigger the settings
            ' lookup.
            Return Model.Localization.Language.LanguagesCasheDict(Provider)(LanguageFilter)
        End Get
    End Property

#End Region

#Region "Label (Original + Custom) Text Property - Only For Working (Code) Purposes"

    ''' <summary>
    ''' This is the label Alias for the filtered Language
    ''' </summary>
    ''' <remarks>
    ''' LanguageFilter.Useful for Code, GridList and display the single actual Language Alias value. 
    ''' </remarks>
    Public Property AliasLabel As String
        Get
            Return _Alias
        End Get
        Set(value As String)
            _Alias = value
        End Set
    End Property

    ''' <summary>
    ''' This is the OriginalText for the filtered Language  
    ''' </summary>
    ''' <remarks>
    ''' LanguageFilter.Useful for Code, GridList and display the single actual Language text value. 
    ''' </remarks>
    Public Property OriginalText As String
        Get
            Dim originalItem As LabelItem = OriginalLabels(LanguageFilter)
            If Not originalItem Is Nothing Then
                Return originalItem.Text
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            ' Text made only of whitespace counts as empty and removes the item. A non-empty value
            ' is stored untrimmed, whereas CustomText stores the trimmed value.
            If Not String.IsNullOrEmpty(value) AndAlso Not String.IsNullOrEmpty(value.Trim) Then
                Dim originalItem As LabelItem = OriginalLabels(LanguageFilter)
                If originalItem Is Nothing Then
                    originalItem = OriginalLabelItem.Create(Provider, Me, LangageObject, value)
                Else
                    originalItem.Text = value
                End If
            Else
                ' If the value is empty then we delete the element from the collection
                If _OriginalLabels.ContainsKey(LanguageFilter) Then
                    _OriginalLabels.Remove(LanguageFilter)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the CustomText for the filtered Language  
    ''' </summary>
    ''' <remarks>
    ''' LanguageFilter.Useful for Code, GridList and display the single actual Language text value. 
    ''' </remarks>
    Public Property CustomText As String
        Get
            Dim customItem As LabelItem = Me.CustomLabels(LanguageFilter)
            If Not customItem Is Nothing Then
                Return customItem.Text
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            ' Nothing is allowed here and is treated like empty, so it removes the custom item for
            ' the filtered language.
            If Not value Is Nothing Then value = value.Trim

            If Not String.IsNullOrEmpty(value) Then
                Dim customItem As LabelItem = Me.CustomLabels(LanguageFilter)
                If customItem Is Nothing Then
                    customItem = CustomLabelItem.Create(Provider, Me, LangageObject, value)
                Else
                    customItem.Text = value
                End If
            Else
                ' If the value is empty then we delete the element from the collection
                If _CustomLabels.ContainsKey(LanguageFilter) Then
                    ' This changes only the in-memory dictionary; the provider is not called here.
                    _CustomLabels.Remove(LanguageFilter)
                End If
            End If
        End Set
    End Property

#End Region

#End Region

#Region "Shared Methods"

    ''' <summary>
    ''' Returns TRue if the parameter is a labelAlias
    ''' </summary>
    ''' <returns>True/False</returns>
    Public Shared Function IsAlias(ByVal aliasText As String) As Boolean
        ' This tests only the "@" prefix, so custom aliases also count. For example, "@USR_x"
        ' returns True here and in IsCustomAlias.
        If Not String.IsNullOrEmpty(aliasText) Then
            Return aliasText.StartsWith(ORIGINAL_ALIAS_START_TEXT)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True if it the custom parameter is a CustomLabelAlias
    ''' </summary>
    ''' <returns>True/False</returns>
    Public Shared Function IsCustomAlias(ByVal aliasText As String) As Boolean
        If Not String.IsNullOrEmpty(aliasText) Then
            Return aliasText.StartsWith(CUSTOM_ALIAS_START_TEXT)
        Else
            Return False
        End If
    End Function

#End Region

#Region "Database table relationsip"

    ''' <summary>
    ''' Type of the label built in vagy user created
    ''' </summary>
    Public Enum enTypeLabel As Integer
        ''' <summary>
        ''' If the user is an Administrator this kind of Label is editable. 
        ''' </summary>
        BuiltIn
        ''' <summary>
        ''' These Labels are always editable and can be Renamed and Deleted by the User and Administrator.
        ''' </summary>
        UserCreated
        ' Further members that callers use, numbered after the last value in order of first use.
        CustomLabel = UserCreated
    End Enum

#End Region

#Region "Provider"

#Region "LoadAll()"

    ''' <summary>
    ''' Load all Label object with "OriginalLabelItems"
    ''' </summary>
    ''' <returns>Collection of Label objects with "OriginalLabelItems"</returns>
    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of Label)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.Label.LoadAll
    End Function

#End Region

#Region "LoadByAlias()"

    ''' <summary>
    ''' Load a Label object by Label.Alias
    ''' </summary>
    ''' <param name="provider">This is the Database connection class</param>
    ''' <param name="alias">This is the current Label or the searching Label.Alias value in string</param>
    ''' <returns>Return a Label object with "OriginalLabelItems"</returns>
    Public Shared Function LoadByAlias(provider As Provider, ByVal [alias] As String) As Label
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        ' Nothing and "" are rejected, but an alias made only of whitespace is passed on.
        If [alias] Is Nothing OrElse [alias] = String.Empty Then Throw New ArgumentOutOfRangeException("alias", [alias], "The parameter not have a empty")


        Return provider.Label.LoadByAlias([alias])


    End Function

#End Region

#Region "LoadCustomizedLabels()"

    ''' <summary>
    ''' Return with the list of Labels that has UserCreated LabelItem
    ''' </summary>
    ''' <param name="provider">This is the Database connection class</param>
    ''' <returns>
    ''' Return the list of Labels
    ''' </returns>
    Public Shared Function LoadCustomizedLabels(provider As Provider) As GartaNiaObjectList(Of Label)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.Label.LoadCustomizedLabels
    End Function

#End Region

#Region "SearchByLanguageAndText()"

    ''' <summary>
    ''' Search a Label object by OriginalText in a specific Language
    ''' </summary>
    ''' <param name="searchText">Searching string[DonTrimFirst]</param>
    ''' <returns>Collection of Label objects</returns>
    ''' <remarks>The search text is not trimmed, so white space can be used in the search and comparison</remarks>
    Public Shared Function SearchByLanguageAndText(provider As Provider, searchText As String, searchEntireText As Boolean, language As Enums.Languages) As GartaNiaObjectList(Of Label)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        ' Only Nothing and "" are rejected. Whitespace is passed on untouched, so " " is a valid
        ' search text.
        If searchText Is Nothing OrElse searchText = String.Empty Then Throw New ArgumentOutOfRangeException("searchText", searchText, "The parameter not have a empty")

        Return provider.Label.SearchByLanguageAndText(searchText, searchEntireText, language)

    End Function

#End Region

#Region "SearchByLanguageShowAll()"

    ''' <summary>
    ''' Search a Label object by OriginalText in a specific Language
    ''' This one is only for Localization Tool purposes to Show all Labels in the GridList if the "searchText" is Empty
    ''' </summary>
    ''' <param name="searchText">Searching string[DonTrimFirst]</param>
    ''' <returns>Collection of Label objects</returns>
    ''' <remarks>The search text is not trimmed, so white space can be used in the search and comparison</remarks>
    Public Shared Function SearchByLanguageShowAll(provider As Provider, searchText As String, searchEntireText As Boolean, language As Enums.Languages) As GartaNiaObjectList(Of Label)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        ' Only Nothing throws here; empty text reaches the provider so that all labels are shown.
        If searchText Is Nothing Then Throw New ArgumentOutOfRangeException("searchText", searchText, "The parameter not have a empty")

        Return provider.Label.SearchByLanguageShowAll(searchText, searchEntireText, language)

    End Function

#End Region

#Region "SearchAlias()"

    ''' <summary>
    ''' Return a list of Label objects by searching the Alias of Labels.
    ''' </summary>
    ''' <param name="provider">This is the provider</param>
    ''' <param name="searchText">The search string</param>
    ''' <returns>A list of Labels</returns>
    ''' <remarks>All characters will be converted to lower case but it not work with non A-Z characters.</remarks>
    Public Shared Function SearchAlias(provider As Provider, searchText As String) As GartaNiaObjectList(Of Label)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        If searchText Is Nothing OrElse searchText = String.Empty Then Throw New ArgumentOutOfRangeException("searchText", searchText, "The parameter not have a empty")

        Return provider.Label.SearchAlias(searchText)
    End Function

#End Region

#End Region

#Region "Methods"

    ''' <summary>
    ''' The dictionary is chosen from the item's TypeLabelItem value, not its runtime class. The
    ''' first item per language is kept and later duplicates are silently dropped, unlike the
    ''' indexer setters, which replace. An unknown TypeLabelItem value adds nothing.
    ''' </summary>
    Public Sub AddLabelItem(labelItem As LabelItem)
        If labelItem Is Nothing Then Throw New Exception("Cannot add nothing object to GartaNiaDictionary")

        Select Case labelItem.TypeLabelItem
            Case GartaNia.Fundamentals.Model.Localization.LabelItem.enTypeLabelItem.OriginalType
                If Not _OriginalLabels.ContainsKey(labelItem.Language.cpb) Then _OriginalLabels.Add(labelItem.Language.cpb, labelItem)
            Case GartaNia.Fundamentals.Model.Localization.LabelItem.enTypeLabelItem.CustomType
                If Not _CustomLabels.ContainsKey(labelItem.Language.cpb) Then _CustomLabels.Add(labelItem.Language.cpb, labelItem)
        End Select
    End Sub

#Region "ToXml()"

    ''' <summary>
    ''' Save the Label object into XML or receive a Label object from XML 
    ''' </summary>
    ''' <param name="parentElement">This is the parent Element</param>
    ''' <remarks>
    ''' Base Method
    ''' Common for User, Server to identify the User during synchronization
    ''' </remarks>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(element, "alias", [Alias])
        SetAttribute(element, "typeLabel", TypeLabel)

        Dim labelItems As New GartaNiaObjectList(Of LabelItem)

        If Not _CustomLabels Is Nothing Then
            For Each Item As LabelItem In _CustomLabels.Values
                labelItems.Add(Item)
            Next
            ' The section is written whenever the dictionary exists, even when it holds no items.
            labelItems.ToXml(element, "customLabels")
        End If
        ' Without this Clear, the originalLabels section would also repeat every custom item,
        ' because the same list is reused.
        labelItems.Clear()
        If Not _OriginalLabels Is Nothing Then
            For Each Item As LabelItem In _OriginalLabels.Values
                labelItems.Add(Item)
            Next
            labelItems.ToXml(element, "originalLabels")
        End If


        Return element
    End Function

#End Region

#Region "FromXml()"

    ''' <summary>
    ''' Return the Label object with LabelItems from XML
    ''' </summary>
    ''' <remarks>
    ''' This is a Shared method
    ''' </remarks>
    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As Label
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        ' The tag name must be exactly "Label", with case counted. LabelItem.FromXml, by contrast,
        ' ignores case.
        If currentElement.Name <> GetType(Label).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Label).Name, currentElement.Name))
        End If

        Dim result As New Label(provider)
        result.Alias = GetString(currentElement, "alias")
        ' The integer is not checked against enTypeLabel, so an out-of-range value is kept as it
        ' is.
        result.TypeLabel = GetInteger(currentElement, "typeLabel")

        ' Both sections are optional. If originalLabels is missing, the result has no original
        ' items and IsValid is False.
        Dim CustomLabelElement As System.Xml.XmlElement = currentElement("customLabels")
        If Not CustomLabelElement Is Nothing Then LabelItemsFromXML(provider, result, CustomLabelElement)

        Dim OriginalElement As System.Xml.XmlElement = currentElement("originalLabels")
        ' Custom items are read before original ones. Each item is filed by its own typeLabelItem
        ' attribute, not by the section it came from.
        If Not OriginalElement Is Nothing Then LabelItemsFromXML(provider, result, OriginalElement)

        Return result
    End Function

    ''' <summary>
    ''' Creates the LabelItems from XML and adds them to the Label
    ''' </summary>
    ''' <param name="provider">It is a data accessor</param>
    ''' <param name="label">It is a label</param>
    ''' <param name="currentElement">Store the xml content</param>
    Private Shared Sub LabelItemsFromXML(provider As Provider, ByRef label As Label, currentElement As System.Xml.XmlElement)
        Dim labelItems As New GartaNiaObjectList(Of LabelItem)
        labelItems = labelItems.FromXml(provider.LabelItem, currentElement)
        If Not labelItems Is Nothing AndAlso labelItems.Count > 0 Then
            For Each item As LabelItem In labelItems
                label.AddLabelItem(item)
            Next
        End If
    End Sub

#End Region

#Region "Save()"

    ''' <summary>
    ''' Save a Label object and the "OriginalLabelItems" Collection
    ''' </summary>
    ''' <remarks>
    ''' If the Label.Alias already exists in the database then will UPDATE the values.
    ''' </remarks>
    Public Sub Save()
        ' If any original or custom item is loaded, the whole label is saved. Otherwise only the
        ' alias and TypeLabel are passed. Each list property is rebuilt on every access.
        If (Me.CustomLabelsList IsNot Nothing AndAlso Me.CustomLabelsList.Count > 0) Or (Me.OriginalLabelsList IsNot Nothing AndAlso OriginalLabelsList.Count > 0) Then
            Me.Provider.Label.SaveAllLabel(Me)
        Else
            Me.Provider.Label.SaveByAlias(Me.Alias, Me.TypeLabel)
        End If
    End Sub

    ''' <summary>
    ''' Save a Label object and the "OriginalLabelItems" Collection
    ''' </summary>
    ''' <remarks>
    ''' If the Label.Alias already exists in the database then will UPDATE the values.
    ''' </remarks>
    Public Shared Sub Save(provider As Provider, label As Label, typeLabel As enTypeLabel)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        If (label.CustomLabelsList IsNot Nothing AndAlso label.CustomLabelsList.Count > 0) OrElse (label.OriginalLabelsList IsNot Nothing AndAlso label.OriginalLabelsList.Count > 0) Then
            provider.Label.SaveAllLabel(label)
        Else
            provider.Label.SaveByAlias(label.Alias, typeLabel)
        End If
    End Sub

    ''' <summary>
    ''' A list that is Nothing or empty makes no provider call.
    ''' </summary>
    Public Shared Sub SynchronizeXMLAndDataBaseLabels(provider As Provider, labelList As GartaNiaObjectList(Of Label))
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        Else
            If Not labelList Is Nothing AndAlso labelList.Count <> 0 Then
                provider.Label.SynchronizeXMLAndDataBaseLabels(labelList)
            End If
        End If
    End Sub

#End Region

#Region "Delete()"

    ''' <summary>
    ''' <para>
    ''' Delete the "Label" object row in the database.
    ''' </para>
    ''' <para>
    ''' Only the "UserCreated" label in the database can be deleted by context menu.
    ''' </para>
    ''' <para>
    ''' If you want to delete a "BuiltIn" label in the database you will get information message.
    ''' </para>
    ''' </summary>
    Public Sub Delete()
        If Provider Is Nothing Then Throw New ArgumentNullException("provider")
        ' The message is itself a label alias, starting with ORIGINAL_ALIAS_START_TEXT, and is not
        ' display text.
        If TypeLabel = enTypeLabel.BuiltIn Then Throw New Exception("@general_YouAreNotAllowedToDeleteBuildInLabels")

        Provider.Label.Delete([Alias])
    End Sub

    ''' <summary>
    ''' <para>
    ''' Delete all custom "lable_item" by "Label" object in the database. ("Type": "UserCreated"; "Language": all)
    ''' </para>
    ''' </summary>
    ''' <remarks>DELETE all custom "lable_item"</remarks>
    Public Shared Sub DeleteCustoms(provider As Provider, label As Label)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        ' Only the custom items held in memory decide whether the provider is called. A label
        ' whose custom items were not loaded is skipped.
        If label IsNot Nothing AndAlso label.CustomLabelsList IsNot Nothing AndAlso label.CustomLabelsList.Count <> 0 Then provider.Label.DeleteCustoms(label)
    End Sub

    ''' <summary>
    ''' <para>
    ''' Delete all custom "lable_item" by "Label" object in the database. ("Type": "UserCreated"; "Language": all)
    ''' </para>
    ''' </summary>
    ''' <remarks>DELETE all custom "lable_item"</remarks>
    Public Sub DeleteCustoms()
        If Provider Is Nothing Then Throw New ArgumentNullException("provider")

        If Me IsNot Nothing Then
            ' A BuiltIn label needs at least one custom item and a UserCreated label needs at
            ' least one original item; otherwise the provider is not called.
            Select Case TypeLabel
                Case enTypeLabel.BuiltIn
                    If CustomLabelsList Is Nothing Then Return
                    If CustomLabelsList.Count = 0 Then Return
                Case enTypeLabel.UserCreated
                    If OriginalLabelsList Is Nothing OrElse OriginalLabelsList.Count = 0 Then Return
            End Select

            Provider.Label.DeleteCustoms(Me)
        End If
    End Sub

    ''' <summary>
    ''' <para>
    ''' Delete all custom "lable_item" by "Label" object and Language in the database. 
    ''' </para>
    ''' <para>
    ''' (Type: "UserCreated"; and current Language: English, Chinese).
    ''' </para>
    ''' </summary>
    ''' <remarks>DELETE all custom "lable_item" by Language</remarks>
    Public Shared Sub DeleteCustomsByListAndLanguage(provider As GartaNia.Fundamentals.Model.Provider, labelList As GartaNiaObjectList(Of Label), language As Enums.Languages)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        ' A list that is Nothing or empty makes no provider call.
        If labelList IsNot Nothing AndAlso labelList.Count <> 0 Then provider.Label.DeleteCustomsByListAndLanguage(labelList, language)
    End Sub

    ''' <summary>
    ''' <para>
    ''' Delete all custom "lable_item" by "Label" object and Language in the database. 
    ''' </para>
    ''' <para>
    ''' (Type: "UserCreated"; and current Language: English, Chinese).
    ''' </para>
    ''' </summary>
    ''' <remarks>DELETE all custom "lable_item" by Language</remarks>
    Public Sub DeleteCustomByLabelAndLanguage(provider As GartaNia.Fundamentals.Model.Provider, language As Enums.Languages)
        ' The provider argument is used here, not this label's own Provider.
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        provider.Label.DeleteCustomByLabelAndLanguage(Me, language)
    End Sub

#End Region


#Region "RemoveOriginalLabelItem()"

    ''' <summary>
    ''' Remove the value in the OriginalLabels dictionary property for unused Language
    ''' </summary>
    ''' <param name="enumLanguage">
    ''' This is the Language value for the key value (dictionary)
    ''' </param>
    Public Sub RemoveOriginalLabelItem(enumLanguage As Enums.Languages)
        ' Original items may be removed only from UserCreated labels. Custom items have no such
        ' limit.
        If TypeLabel = enTypeLabel.BuiltIn Then Throw New Exception("Cannot delete original label items for builtIn label.")
        If _OriginalLabels IsNot Nothing AndAlso _OriginalLabels.Count <> 0 Then _OriginalLabels.Remove(enumLanguage)
    End Sub

#End Region

#Region "RemoveCustomLabelItem()"

    ''' <summary>
    ''' Remove the value in the CustomLabels dictionary property for unused Language
    ''' </summary>
    ''' <param name="enumLanguage">
    ''' This is the Language value for the key value (dictionary)
    ''' </param>
    Public Sub RemoveCustomLabelItem(enumLanguage As Enums.Languages)
        If _CustomLabels IsNot Nothing AndAlso _CustomLabels.Count <> 0 Then _CustomLabels.Remove(enumLanguage)
    End Sub

#End Region

#Region "InUse() Used only for Maintenance purposes"

    ''' <summary>
    ''' Check the Label is in using 
    ''' </summary>
    ''' <returns>True/False</returns>
    ''' <remarks>Only for Maintenance purposes.</remarks>
    Public Shared Function InUse(ByVal provider As Provider, labelAlias As String) As Boolean
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        ' labelAlias is forwarded without a check, including Nothing.
        Return provider.Label.InUse(labelAlias)
    End Function

#End Region

#Region "CheckName()"

    ''' <summary>
    ''' Check the Label is unique in the database
    ''' </summary>
    ''' <param name="provider">This is the Database connection class</param>
    ''' <param name="labelAlias">This is the current Label or the searching Label.Alias value in string</param>
    ''' <returns>True or False</returns>
    ''' <remarks>
    ''' Prevent to save (insert) duplicate Label.Alias rows to the database
    ''' </remarks>
    Public Shared Function CheckName(provider As Provider, labelAlias As String) As Boolean
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.Label.CheckName(labelAlias)
    End Function

    Public Function CheckName() As Boolean

        If Provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return Provider.Label.CheckName([Alias])
    End Function

#End Region

#Region "Clone()"

    ''' <summary>
    ''' Create a new object from the current Label with cloned OriginalLabels and CustomLabels
    ''' </summary>
    ''' <returns>System.Object</returns>
    Public Function Clone() As Object Implements ICloneable.Clone
        ' The clone shares this label's Provider but not its LanguageFilter, so the clone resolves
        ' its own filter on first use.
        Dim result As New Label(Provider)

        result.Alias = Me.Alias
        result.TypeLabel = Me.TypeLabel
        If Not Me._CustomLabels Is Nothing AndAlso Me._CustomLabels.Count > 0 Then
            For Each Item As CustomLabelItem In Me._CustomLabels.Values
                ' Each item is copied through its own Clone and stored under its own Language.cpb.
                result.CustomLabels(Item.Language.cpb) = CType(Item.Clone, CustomLabelItem)
            Next
        End If
        If Not Me._OriginalLabels Is Nothing AndAlso Me._OriginalLabels.Count > 0 Then
            For Each Item As OriginalLabelItem In Me._OriginalLabels.Values
                ' This assigns through the default property OriginalLabels.
                result(Item.Language.cpb) = CType(Item.Clone, OriginalLabelItem)
            Next
        End If
        Return result
    End Function

#End Region

#Region "Create()"

    Public Shared Function Create(provider As Provider, [alias] As String) As Label
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        ' No check is made on the alias here. TypeLabel starts as BuiltIn, and IsValid stays False
        ' until an original item is added.
        Dim result As New Label(provider)
        result.Alias = [alias]
        Return result
    End Function

#End Region

#Region "FormatByParameters"

    ''' <summary>
    ''' This is an overridable Procedure to refresh the Item 
    ''' Its used to check the ranges, fix the data and may add derived information by default
    ''' </summary>
    ''' <remarks>Never save even if any data changed!!!</remarks>
    Public Overrides Sub Reload()

    End Sub

#End Region

#Region "Debug Properties and Methods"

    ''' <summary>
    ''' This is a ReadOnly (display) property for Debug mode
    ''' </summary>
    ''' <remarks>Only for Debug purposes</remarks>
    Public Const DEBUG_LABEL_ALIAS As String = "@gia_testlabel"

    ''' <summary>
    ''' This is a ReadOnly (display) property for Debug mode
    ''' </summary>
    ''' <remarks>Only for Debug purposes</remarks>
    Public Function DebugString() As String

#If DEBUG = True Then

        ' here we may need to add the entire Text value
        Dim Text As New System.Text.StringBuilder
        Dim item As OriginalLabelItem

        Try
            Text.AppendLine(String.Format("{0} ({1})", Me.Alias, Me.TypeLabel.ToString))
            If Me.OriginalLabelsList IsNot Nothing Then
                ' item is typed OriginalLabelItem, so each value is cast as it is read.
                For Each item In Me._OriginalLabels.Values
                    Text.AppendLine("    " & String.Format("{0} ({1})", item.Language.cpb.ToString, item.TypeLabelItem.ToString))
                    Text.AppendLine("        " & Gartania.StringHelperFunctions.String.CutLongText(item.Text, 50))
                    ' A length note is added only when trimming changes the length. For example, "
                    ' Hi " gives ".Text.Length 5; TrimmedText.Length 2", and text made only of
                    ' whitespace gets the "Zero!!!" line.
                    If Not String.IsNullOrEmpty(item.Text) Then
                        Dim TrimmedText As String = item.Text.Trim()
                        If Not String.IsNullOrEmpty(TrimmedText) Then
                            'we should only write out the message if the lengths are different
                            If item.Text.Length <> TrimmedText.Length Then Text.AppendLine(String.Format(".Text.Length {0}; TrimmedText.Length {1}", item.Text.Length.ToString, TrimmedText.Length.ToString))
                        Else
                            Text.AppendLine(String.Format(".Text.Length {0}; TrimmedText.Length 0 (Zero!!!)", item.Text.Length.ToString))
                        End If
                    End If
                    item = Nothing
                Next
            End If
            If Me.CustomLabelsList IsNot Nothing Then
                For Each customItem As Model.Localization.CustomLabelItem In Me._CustomLabels.Values
                    Text.AppendLine("    " & String.Format("{0} ({1})", customItem.Language.cpb.ToString, customItem.TypeLabelItem.ToString))
                    Text.AppendLine("        " & Gartania.StringHelperFunctions.String.CutLongText(customItem.Text, 50))
                    If Not String.IsNullOrEmpty(customItem.Text) Then
                        Dim TrimmedText As String = customItem.Text.Trim()
                        If Not String.IsNullOrEmpty(TrimmedText) Then
                            'we should only write out the message if the lengths are different
                            If customItem.Text.Length <> TrimmedText.Length Then Text.AppendLine(String.Format(".Text.Length {0}; TrimmedText.Length {1}", customItem.Text.Length.ToString, TrimmedText.Length.ToString))
                        Else
                            Text.AppendLine(String.Format(".Text.Length {0}; TrimmedText.Length 0 (Zero!!!)", customItem.Text.Length.ToString))
                        End If
                    End If
                    customItem = Nothing
                Next
            End If
            Return Text.ToString
        Catch ex As Exception
            Dim s As String = ex.ToString
            If Not String.IsNullOrEmpty(Me.Alias) Then s = String.Format("Exception for Alias: {0}", Me.Alias) & vbNewLine & s
            Return s
        End Try

#End If

        ' In release builds this is the only return. In debug builds it is not reached.
        Return String.Empty
    End Function


#End Region

#End Region

End Class
End Namespace
