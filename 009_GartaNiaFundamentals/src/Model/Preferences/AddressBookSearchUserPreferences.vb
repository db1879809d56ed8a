' Holds one saved address-book search: the company/person flags, phonetic mode, text criteria,
' contact list, search filter set and grid column view. PackXml stores these as attributes on an
' element named after the runtime type, wrapped in an "object" root, and writes the result to the
' inherited Xml string. UnPackXml reads that string back, accepting either the wrapped form or a
' bare root element. GetBriefSummary and ToSummaryArray turn the same criteria into display text:
' a comma-joined line cut to 100 characters, and a list of labelled FilterItems. Create and
' LoadByUserId are the entry points for new and stored instances through a Provider.
Imports System.Collections.Generic
Imports System.Xml
Imports GartaNia.CommonEnums
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.SearchFilter

Namespace Model.Preferences
Public Class AddressBookSearchUserPreferences : Inherits UserPreferences

    Private _Phonetic As Boolean
    Private _SearchCompanies As Boolean
    Private _SearchPersons As Boolean
    Private _ContactListId As Integer
    ''' <summary>
    ''' Neither PackXml nor UnPackXml touches this field, so it lives only in memory; ToSummaryArray
    ''' prefers it over a lookup by ContactListId.
    ''' </summary>
    Private _ContactListName As String

    'Property bag  
    Private _Name As String
    Private _FreeText As String
    Private _Street As String
    Private _Region As String
    Private _ZipCode As String
    Private _CityName As String
    Private _Country As String

    'Searchfilter
    Private _SearchFilters As GartaNiaDictionary(Of SearchFilterItem, Boolean)
    ''' <summary>
    ''' Not persisted by PackXml or UnPackXml; in this class only IsEmpty reads it.
    ''' </summary>
    Private _SearchFilterString As String

    'Grid saved state

    Private _ColumnView As Integer

    ''' <summary>
    ''' UnPackXml only assigns this when the attribute exists, so XML without filterEmptyCVR leaves
    ''' this False default in place.
    ''' </summary>
    Private _FilterEmptyCVR As Boolean = False

    ''' <summary>
    ''' Starts SearchFilters as an empty dictionary rather than Nothing, so PackXml passes it to
    ''' FromDictionaryToXml until Clear(True) sets it to Nothing.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        Me.Type = UserPreferencesEnum.AddressBookSearchPreferences
        _SearchFilters = New GartaNiaDictionary(Of SearchFilterItem, Boolean)
    End Sub

    ''' <summary>
    ''' Resets the search criteria, but leaves Phonetic, ContactListName, SearchFilterString,
    ''' ColumnView and FilterEmptyCVR unchanged. Passing False keeps the current SearchFilters
    ''' dictionary. Passing True sets it to Nothing, so PackXml then writes no searchFilters node
    ''' and ToSummaryArray lists no filter items.
    ''' </summary>
    Public Sub Clear(Optional clearFilters As Boolean = True)
        SearchCompanies = False
        SearchPersons = False
        Me.FreeText = String.Empty
        Me.Name = String.Empty
        Me.Street = String.Empty
        Me.Region = String.Empty
        Me.ContactListId = 0
        If clearFilters Then
            Me.SearchFilters = Nothing
        End If
        Me.ZipCode = String.Empty
        Me.CityName = String.Empty
        Me.Country = String.Empty
    End Sub

    ''' <summary>
    ''' Looks only at the text criteria and SearchFilterString. The flags, ContactListId and the
    ''' SearchFilters dictionary are ignored, so a search that sets only a contact list or only
    ''' dictionary filters still counts as empty.
    ''' </summary>
    Public Function IsEmpty() As Boolean
        Return String.IsNullOrEmpty(Me.FreeText) AndAlso String.IsNullOrEmpty(Me.Name) AndAlso String.IsNullOrEmpty(Me.Street) AndAlso
            String.IsNullOrEmpty(Me.Region) AndAlso String.IsNullOrEmpty(Me.ZipCode) AndAlso
            String.IsNullOrEmpty(Me.CityName) AndAlso String.IsNullOrEmpty(Me.Country) AndAlso String.IsNullOrEmpty(Me.SearchFilterString)
    End Function

    ''' <summary>
    ''' Produces &lt;object&gt;&lt;TypeName attr.../&gt;&lt;/object&gt;, where the inner element
    ''' name comes from GetType().Name. UnPackXml reads the first child whatever its name.
    ''' ContactListName and SearchFilterString are not written, so they are lost on a round trip.
    ''' </summary>
    Public Overrides Sub PackXml()
        Dim xmlDoc As New XmlDocument()
        Dim objectNode As XmlElement = xmlDoc.CreateElement("object")
        Dim node As XmlElement = objectNode.OwnerDocument.CreateElement(Me.GetType().Name)
        objectNode.AppendChild(node)
        xmlDoc.AppendChild(objectNode)
        SetAttribute(node, "id", Me.Id)
        SetAttribute(node, "searchCompanies", Me.SearchCompanies)
        SetAttribute(node, "searchPersons", Me.SearchPersons)
        SetAttribute(node, "contactListId", Me.ContactListId)
        SetAttribute(node, "phonetic", Me.Phonetic)
        SetAttribute(node, "freeText", Me.FreeText)
        SetAttribute(node, "name", Me.Name)
        SetAttribute(node, "street", Me.Street)
        SetAttribute(node, "region", Me.Region)
        SetAttribute(node, "zipCode", Me.ZipCode)
        SetAttribute(node, "cityName", Me.CityName)
        SetAttribute(node, "country", Me.Country)
        SetAttribute(node, "filterEmptyCVR", Me.FilterEmptyCVR)
        ' Skipped after Clear(True) has set the dictionary to Nothing, so FromDictionaryToXml is
        ' never handed a null dictionary.
        If Me.SearchFilters IsNot Nothing Then
            SearchFilterItem.FromDictionaryToXml(node, _SearchFilters, "searchFilters")
        End If
        SetAttribute(node, "columnView", Me.ColumnView)
        Xml = xmlDoc.OuterXml
    End Sub

    ''' <summary>
    ''' Needs Xml to hold well-formed text, because LoadXml throws on malformed input.
    ''' </summary>
    Public Overrides Sub UnPackXml()
        Dim xmlDoc As New XmlDocument()
        xmlDoc.LoadXml(Xml)

        Dim node As XmlElement = TryCast(xmlDoc.SelectSingleNode("object"), XmlElement)
        Dim userPreferencesNode As XmlElement

        ' When the root is "object" with children, its first child holds the data. Otherwise the
        ' document root itself is used, so bare XML such as <AddressBookSearchUserPreferences
        ' id="3" .../> also loads.
        If node IsNot Nothing AndAlso node.HasChildNodes AndAlso node.ChildNodes.Count > 0 Then
            userPreferencesNode = TryCast(node.ChildNodes.Item(0), XmlElement)
        Else
            userPreferencesNode = TryCast(xmlDoc.SelectSingleNode("/*"), XmlElement)
        End If

        If userPreferencesNode IsNot Nothing Then
            ' These attributes are assigned without a HasAttribute check, unlike freeText,
            ' filterEmptyCVR, searchFilters and columnView. Those four keep their current values
            ' when absent from the XML.
            Me.Id = GetInteger(userPreferencesNode, "id")
            Me.SearchCompanies = GetBoolean(userPreferencesNode, "searchCompanies")
            Me.SearchPersons = GetBoolean(userPreferencesNode, "searchPersons")
            Me.ContactListId = GetInteger(userPreferencesNode, "contactListId")

            If userPreferencesNode.HasAttribute("freeText") Then
                Me.FreeText = GetString(userPreferencesNode, "freeText")
            End If

            Me.Phonetic = GetBoolean(userPreferencesNode, "phonetic")
            Me.Name = GetString(userPreferencesNode, "name")
            Me.Street = GetString(userPreferencesNode, "street")
            Me.Region = GetString(userPreferencesNode, "region")
            Me.ZipCode = GetString(userPreferencesNode, "zipCode")
            Me.CityName = GetString(userPreferencesNode, "cityName")
            Me.Country = GetString(userPreferencesNode, "country")
            If userPreferencesNode.HasAttribute("filterEmptyCVR") Then
                Me.FilterEmptyCVR = GetBoolean(userPreferencesNode, "filterEmptyCVR")
            End If

            ' When the searchFilters child is absent, SearchFilters keeps whatever it held before,
            ' such as the empty dictionary from the constructor.
            If userPreferencesNode.SelectSingleNode("searchFilters") IsNot Nothing Then
                Me.SearchFilters = SearchFilterItem.FromXmlToDictionary(Me.Provider, userPreferencesNode, "searchFilters")
            End If

            If userPreferencesNode.HasAttribute("columnView") Then
                Me.ColumnView = GetInteger(userPreferencesNode, "columnView")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each part is "Label: value"; colons are trimmed from both ends of the label first, so
    ''' "Name:" becomes "Name: Smith". The whole joined string is returned through tooltipText, and
    ''' the return value is that string cut to length.
    ''' </summary>
    Public Function GetBriefSummary(searchFilterCaptions As ArrayList, searchFilterValues As ArrayList, ByRef tooltipText As String) As String
        Dim filters As New List(Of String)
        ' Xor adds a Type entry only when exactly one flag is set; both set or neither set means
        ' no type restriction is shown.
        If Me.SearchCompanies Xor Me.SearchPersons Then
            If Me.SearchCompanies Then
                filters.Add(Fundamentals.Label.GetLabel("@General_Type", Me.Provider).Trim(":".ToCharArray()) & ": " & Fundamentals.Label.GetLabel("@General_Company", Me.Provider))
            End If
            If Me.SearchPersons Then
                filters.Add(Fundamentals.Label.GetLabel("@General_Type", Me.Provider).Trim(":".ToCharArray()) & ": " & Fundamentals.Label.GetLabel("@General_Person", Me.Provider))
            End If
        End If

        If Not String.IsNullOrEmpty(Me.FreeText) Then
            filters.Add(Fundamentals.Label.GetLabel("@scan_freetext", Me.Provider).Trim(":".ToCharArray()) & ": " & Me.FreeText)
        End If

        If Not String.IsNullOrEmpty(Me.Name) Then
            filters.Add(Fundamentals.Label.GetLabel("@bw_Name", Me.Provider).Trim(":".ToCharArray()) & ": " & Me.Name)
        End If

        If Not String.IsNullOrEmpty(Me.Street) Then
            filters.Add(Fundamentals.Label.GetLabel("@General_Street", Me.Provider).Trim(":".ToCharArray()) & ": " & Me.Street)
        End If

        If Not String.IsNullOrEmpty(Me.Region) Then
            filters.Add(Fundamentals.Label.GetLabel("@General_Region", Me.Provider).Trim(":".ToCharArray()) & ": " & Me.Region)
        End If

        If Not String.IsNullOrEmpty(Me.ZipCode) Then
            filters.Add(Fundamentals.Label.GetLabel("@AddressBook_ZipCode", Me.Provider).Trim(":".ToCharArray()) & ": " & Me.ZipCode)
        End If

        If Not String.IsNullOrEmpty(Me.CityName) Then
            filters.Add(Fundamentals.Label.GetLabel("@General_City", Me.Provider).Trim(":".ToCharArray()) & ": " & Me.CityName)
        End If

        If Not String.IsNullOrEmpty(Me.Country) Then
            filters.Add(Fundamentals.Label.GetLabel("@General_Country", Me.Provider).Trim(":".ToCharArray()) & ": " & Me.Country)
        End If

        ' The two lists are read in parallel by caption index. searchFilterValues therefore needs
        ' at least as many items as searchFilterCaptions, and both must hold strings for
        ' DirectCast to succeed.
        If Not searchFilterCaptions Is Nothing AndAlso Not searchFilterValues Is Nothing Then
            For i As Integer = 0 To searchFilterCaptions.Count - 1
                filters.Add(DirectCast(searchFilterCaptions.Item(i), String).Trim(":".ToCharArray()) & ": " & DirectCast(searchFilterValues.Item(i), String))
            Next
        End If

        Dim summaryString As String = String.Join(", ", filters.ToArray)
        tooltipText = summaryString
        ' A 99-character summary is returned unchanged. A 100-character one becomes its first 100
        ' characters plus "...", which is 103 characters in all.
        If (summaryString.Length < 100) Then
            Return summaryString
        Else
            Return summaryString.Substring(0, 100) + "..."
        End If
    End Function

#Region "Property bag"

    Property Phonetic() As Boolean
        Get
            Return _Phonetic
        End Get
        Set(ByVal Value As Boolean)
            _Phonetic = Value
        End Set
    End Property

    Property SearchCompanies() As Boolean
        Get
            Return _SearchCompanies
        End Get
        Set(ByVal Value As Boolean)
            _SearchCompanies = Value
        End Set
    End Property

    Property SearchPersons() As Boolean
        Get
            Return _SearchPersons
        End Get
        Set(ByVal Value As Boolean)
            _SearchPersons = Value
        End Set
    End Property

    Property ContactListId() As Integer
        Get
            Return _ContactListId
        End Get
        Set(ByVal Value As Integer)
            _ContactListId = Value
        End Set
    End Property

    Property ContactListName As String
        Get
            Return _ContactListName
        End Get
        Set(value As String)
            _ContactListName = value
        End Set
    End Property

    Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Property FreeText() As String
        Get
            Return _FreeText
        End Get
        Set(ByVal value As String)
            _FreeText = value
        End Set
    End Property

    Property Street() As String
        Get
            Return _Street
        End Get
        Set(ByVal Value As String)
            _Street = Value
        End Set
    End Property

    Property Region() As String
        Get
            Return _Region
        End Get
        Set(ByVal Value As String)
            _Region = Value
        End Set
    End Property

    Property ZipCode() As String
        Get
            Return _ZipCode
        End Get
        Set(ByVal Value As String)
            _ZipCode = Value
        End Set
    End Property

    Property CityName() As String
        Get
            Return _CityName
        End Get
        Set(ByVal Value As String)
            _CityName = Value
        End Set
    End Property

    Property Country() As String
        Get
            Return _Country
        End Get
        Set(ByVal Value As String)
            _Country = Value
        End Set
    End Property

    ''' <summary>
    ''' Can be Nothing after Clear(True). Only the keys are used in this class, by ToSummaryArray
    ''' and by PackXml through FromDictionaryToXml.
    ''' </summary>
    Property SearchFilters As GartaNiaDictionary(Of SearchFilterItem, Boolean)
        Get
            Return _SearchFilters
        End Get
        Set(ByVal Value As GartaNiaDictionary(Of SearchFilterItem, Boolean))
            _SearchFilters = Value
        End Set
    End Property

    Public Property SearchFilterString() As String
        Get
            Return _SearchFilterString
        End Get
        Set(ByVal Value As String)
            _SearchFilterString = Value
        End Set
    End Property


    ''' <summary>
    ''' Saved as an integer attribute, and restored only when columnView is present in the XML.
    ''' </summary>
    Public Property ColumnView() As Integer
        Get
            Return _ColumnView
        End Get
        Set(ByVal Value As Integer)
            _ColumnView = Value
        End Set
    End Property

    Public Property FilterEmptyCVR() As Boolean
        Get
            Return _FilterEmptyCVR
        End Get
        Set(value As Boolean)
            _FilterEmptyCVR = value
        End Set
    End Property

#End Region

#Region "Shared methods"

    ''' <summary>
    ''' Returns a new, unsaved instance with an empty SearchFilters dictionary, or throws
    ''' ArgumentNullException for a null provider.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider) As AddressBookSearchUserPreferences
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return New AddressBookSearchUserPreferences(provider)
    End Function

    ''' <summary>
    ''' Returns every stored search preference of this type for the user, so a user may have many.
    ''' CType throws InvalidCastException if the provider returns an entry of another
    ''' UserPreferences type.
    ''' </summary>
    Public Shared Function LoadByUserId(ByVal provider As Provider, ByVal userId As Integer) As GartaNiaObjectList(Of AddressBookSearchUserPreferences)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Dim preferences As GartaNiaObjectList(Of UserPreferences)
        Dim addressBookSearchUserPreferences As New GartaNiaObjectList(Of AddressBookSearchUserPreferences)

        preferences = provider.UserPreferences.LoadByUserIdNew(userId, UserPreferencesEnum.AddressBookSearchPreferences)
        For Each preference As UserPreferences In preferences
            addressBookSearchUserPreferences.Add(CType(preference, AddressBookSearchUserPreferences))
        Next

        Return addressBookSearchUserPreferences
    End Function

    ''' <summary>
    ''' Builds labelled FilterItems, each with an empty third argument, in fixed order: free text,
    ''' contact list, the three flags, the address fields, then items from each search filter.
    ''' </summary>
    Public Function ToSummaryArray() As List(Of FilterItem)
        Dim returnArray As List(Of FilterItem) = New List(Of FilterItem)

        If Not String.IsNullOrEmpty(Me.FreeText) Then
            returnArray.Add(New FilterItem(Label.GetLabel("@scan_freetext", Me.Provider), Me.FreeText, String.Empty))
        End If

        ' A non-empty ContactListName wins. With only ContactListId > 0, the ContactType is loaded
        ' and its Description is shown, and nothing is added if the load returns Nothing. When the
        ' id is 0 or less and the name is empty, no contact-list item is added.
        If Me.ContactListId > 0 AndAlso String.IsNullOrEmpty(Me.ContactListName) Then
            Dim ct As ContactType = Me.Provider.ContactType.LoadById(Me.ContactListId)
            If ct IsNot Nothing Then
                returnArray.Add(New FilterItem(Label.GetLabel("@Webservice_ContactListName", Me.Provider), ct.Description, String.Empty))
            End If
        ElseIf Not String.IsNullOrEmpty(Me.ContactListName) Then
            returnArray.Add(New FilterItem(Label.GetLabel("@Webservice_ContactListName", Me.Provider), Me.ContactListName, String.Empty))
        End If

        ' This changes the instance itself: with neither flag set, both become True, and a later
        ' PackXml saves that state.
        If Not (Me.SearchCompanies Or Me.SearchPersons) Then
            Me.SearchCompanies = True
            Me.SearchPersons = True
        End If

        ' These three items are always added, with values from Boolean.ToString, so they read
        ' "True" or "False".
        returnArray.Add(New FilterItem(Label.GetLabel("@Search_Phonetic", Me.Provider), Me.Phonetic.ToString, String.Empty))
        returnArray.Add(New FilterItem(Label.GetLabel("@PartpickerDesign_SearchCompanies", Me.Provider), Me.SearchCompanies.ToString, String.Empty))
        returnArray.Add(New FilterItem(Label.GetLabel("@PartpickerDesigner_SearchPersons", Me.Provider), Me.SearchPersons.ToString, String.Empty))

        If Not String.IsNullOrEmpty(Me.Name) Then
            returnArray.Add(New FilterItem(Label.GetLabel("@General_Name", Me.Provider), Me.Name, String.Empty))
        End If

        If Not String.IsNullOrEmpty(Me.Street) Then
            returnArray.Add(New FilterItem(Label.GetLabel("@AddressBook_Street", Me.Provider), Me.Street, String.Empty))
        End If

        If Not String.IsNullOrEmpty(Me.Region) Then
            returnArray.Add(New FilterItem(Label.GetLabel("@AddressBook_Region", Me.Provider), Me.Region, String.Empty))
        End If

        If Not String.IsNullOrEmpty(Me.ZipCode) Then
            returnArray.Add(New FilterItem(Label.GetLabel("@General_ZipCode", Me.Provider), Me.ZipCode, String.Empty))
        End If

        If Not String.IsNullOrEmpty(Me.CityName) Then
            returnArray.Add(New FilterItem(Label.GetLabel("@AddressBook_City", Me.Provider), Me.CityName, String.Empty))
        End If

        If Not String.IsNullOrEmpty(Me.Country) Then
            returnArray.Add(New FilterItem(Label.GetLabel("@AddressBook_Country", Me.Provider), Me.Country, String.Empty))
        End If

        ' Each key adds its own ToUserFriendlyFilter items; the dictionary's Boolean values are
        ' not read, and null or empty lists are skipped.
        If Me.SearchFilters IsNot Nothing Then
            For Each searchFilter As SearchFilterItem In Me.SearchFilters.Keys
                Dim filters As List(Of FilterItem) = searchFilter.ToUserFriendlyFilter
                If filters IsNot Nothing AndAlso filters.Count > 0 Then
                    returnArray.AddRange(filters)
                End If
            Next
        End If

        Return returnArray
    End Function

#End Region

End Class

End Namespace
