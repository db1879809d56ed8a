' Represents a saved search, either a user's own search or a search template, and moves it between
' the database provider, XML and callers. The static loaders and the instance Save and Delete all
' hand the work to the provider's SearchCriteria store, so each one needs a working provider. One
' private field holds the attached preferences and exposes them through two typed views, so
' setting one view replaces the other. FromXml reads the same attribute and child names that ToXml
' writes, so a serialized criteria reads back with the same values. A one-off conversion routine
' reclassifies older records by the kinds of item their preferences search.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports GartaNia.Fundamentals.Code
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Fundamentals.Model.Icon
Imports GartaNia.Fundamentals.Model.Providers.Database

Namespace Model
Public Class SearchCriteria
    Inherits GartaNiaObject

    ''' <summary>
    ''' Fixed negative ids for the quick search and the DNO search. IsNewObject tests only for zero,
    ''' so a criteria carrying -1 or -2 is not treated as new.
    ''' </summary>
    Public Const QuickSearch_SearchCriteriaId As Integer = -1
    Public Const SearchByDNO_SearchCriteriaId As Integer = -2

    Public Property SearchCriteriaId As Integer
    ''' <summary>
    ''' Upper bound for Name length. Nothing in this class checks it, so any code that validates
    ''' input has to apply it.
    ''' </summary>
    Public Const NameMaxLength As Integer = 50

    Public Property Name As String
    Public Property CreatedBy As Integer
    Public Property CreatedBy_DisplayName As String = String.Empty
    Public Property Created As Date
    ''' <summary>
    ''' Created is kept in UTC, and this view converts it on every read and write.
    ''' DateTime.ToLocalTime treats a value of unspecified kind as UTC, while ToUniversalTime treats
    ''' one as local, so setting the time through this property keeps Created in UTC.
    ''' </summary>
    Public Property Created_LocalTime As Date
        Get
            Return Created.ToLocalTime()
        End Get
        Set

            Created = Value.ToUniversalTime()
        End Set
    End Property

    ''' <summary>
    ''' Single store behind both preference properties below. Whichever setter runs last decides
    ''' what the criteria holds, and the getter of the other type then returns Nothing through
    ''' TryCast.
    ''' </summary>
    Private _UserPreference As GartaNia.Fundamentals.Model.Preferences.UserPreferences

    Public Property SearchPreference As SearchUserPreferences
        Get
            Return TryCast(_UserPreference, SearchUserPreferences)
        End Get
        Set

            _UserPreference = Value
        End Set
    End Property

    Public Property AddressBookSearchPreference As AddressBookSearchUserPreferences
        Get
            Return TryCast(_UserPreference, AddressBookSearchUserPreferences)
        End Get
        Set

            _UserPreference = Value
        End Set
    End Property

    Public Property [Shared] As Boolean
    Public Property LastEdited As Date
    ''' <summary>
    ''' Uses the same UTC convention as Created_LocalTime, applied to LastEdited.
    ''' </summary>
    Public Property LastEdited_LocalTime As Date
        Get
            Return LastEdited.ToLocalTime()
        End Get
        Set

            LastEdited = Value.ToUniversalTime()
        End Set
    End Property

    Public Property LastEditedBy As Integer
    Public Property LastEditedBy_DisplayName As String = String.Empty

    ''' <summary>
    ''' Zero marks a criteria that has not been saved yet; Save replaces it with the id the provider
    ''' returns.
    ''' </summary>
    Public Overrides ReadOnly Property IsNewObject As Boolean
        Get
            Return SearchCriteriaId = 0
        End Get
    End Property

    Public Property SearchCriteriaType As SearchCriteriaType
    ' Added for showing search templates on stationary search, but it can be used for showing search templates on OU Search.
    Public Property DefaultSearchTemplate As Boolean
    Public Property SearchTemplateIconId As Integer = 0

    ''' <summary>
    ''' Loads the icon on first read and caches it in _SearchTemplateIcon. When SearchTemplateIconId
    ''' is 0 or below, nothing is loaded and the result is Nothing. When the id is positive but the
    ''' load finds nothing, a new icon from Icon.Create is cached instead, so later reads return
    ''' that object without another lookup. Changing SearchTemplateIconId after a non-Nothing result
    ''' has been cached does not refresh it.
    ''' </summary>
    Public ReadOnly Property SearchTemplateIcon As Icon.Icon
        Get
            If _SearchTemplateIcon Is Nothing AndAlso SearchTemplateIconId > 0 Then
                ' TryCast gives Nothing when this object's provider is not a database provider,
                ' and that Nothing is passed on to the load as it is.
                Dim databaseProvider As Providers.Database.Provider = TryCast(Provider, Providers.Database.Provider)
                _SearchTemplateIcon = Icon.Icon.LoadById(databaseProvider, SearchTemplateIconId, True)

                If _SearchTemplateIcon Is Nothing Then
                    _SearchTemplateIcon = Icon.Icon.Create(Provider)
                End If
            End If

            Return _SearchTemplateIcon
        End Get
    End Property

    Private _SearchTemplateIcon As Icon.Icon

    ''' <summary>
    ''' True for the five template kinds listed here. Every other SearchCriteriaType gives False,
    ''' including OUSearchTemplate and Search.
    ''' </summary>
    Public ReadOnly Property IsSearchTemplate As Boolean
        Get
            Select Case SearchCriteriaType
                Case SearchCriteriaType.FileSearchTemplate,
                     SearchCriteriaType.DocumentSearchTemplate,
                     SearchCriteriaType.FolderSearchTemplate,
                     SearchCriteriaType.OUFolderSearchTemplate,
                     SearchCriteriaType.CommonSearchTemplate
                    Return True
            End Select

            Return False
        End Get
    End Property

    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Returns an unsaved criteria whose id is 0. The overload below also sets its type.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As SearchCriteria
        Return New SearchCriteria(provider)
    End Function

    Public Shared Function Create(provider As Provider, type As SearchCriteriaType) As SearchCriteria
        Return New SearchCriteria(provider) With {.SearchCriteriaType = type}
    End Function

    ''' <summary>
    ''' Saves through the provider and returns the id the provider reports. The If test converts any
    ''' non-zero result to True and copies it into SearchCriteriaId, so the first save turns a new
    ''' object into an existing one. A zero result leaves the id unchanged and is returned as it is.
    ''' </summary>
    Public Function Save() As Integer
        Dim id As Integer = Provider.SearchCriteria.Save(Me)

        If id Then
            SearchCriteriaId = id
        End If

        Return id
    End Function

    ''' <summary>
    ''' Like the other static members below, this checks the provider for Nothing and then hands the
    ''' call to the provider's SearchCriteria store.
    ''' </summary>
    Public Shared Function LoadById(provider As Provider, searchCriteriaId As Integer) As SearchCriteria
        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

        Return provider.SearchCriteria.LoadById(searchCriteriaId)
    End Function

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of SearchCriteria)
        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

        Return provider.SearchCriteria.LoadAll()
    End Function

    Public Shared Function LoadMySearchCriteria(provider As Provider,
                                                searchCriteriaType As SearchCriteriaType) _
        As GartaNiaObjectList(Of SearchCriteria)
        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
        Return provider.SearchCriteria.LoadMySearchCriteria(searchCriteriaType)
    End Function

    Public Shared Function LoadAllSharedForUser(provider As Provider) As GartaNiaObjectList(Of SearchCriteria)
        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

        Return provider.SearchCriteria.LoadAllSharedForUser()
    End Function

    ''' <summary>
    ''' Deletes by the current id without clearing it, so the object keeps its old id and
    ''' IsNewObject stays False afterwards.
    ''' </summary>
    Public Sub Delete()
        Provider.SearchCriteria.Delete(SearchCriteriaId)
    End Sub

    Public Shared Function CheckName(provider As Provider,
                                     searchCriteriaId As Integer,
                                     name As String,
                                     searchCriteriaType As SearchCriteriaType) As Boolean
        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

        Return provider.SearchCriteria.CheckName(searchCriteriaId, name, searchCriteriaType)
    End Function

    Public Shared Function LoadByType(provider As Provider, searchCriteriaType As SearchCriteriaType) _
        As GartaNiaObjectList(Of SearchCriteria)
        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

        Return provider.SearchCriteria.LoadByType(searchCriteriaType)
    End Function

    Public Shared Function LoadCompanyDefaultSearchCriteria(provider As Provider,
                                                            searchCriteriaType As SearchCriteriaType) _
        As SearchCriteria
        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

        Return provider.SearchCriteria.LoadCompanyDefaultSearchCriteria(searchCriteriaType)
    End Function

    Public Shared Function InUse(provider As Provider, searchCriteriaId As Integer) As Boolean
        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

        Return provider.SearchCriteria.InUse(searchCriteriaId)
    End Function

    ''' <summary>
    '''  Sets Search Template Type (FilesearchtTemplate, DocumentSearchTemplate, FolderSearchTemplate, OUFolderSearchTemplate) on those search templates that group search and columns to dispaly preferences.
    ''' and converts the Serach Template Type of the Search Templates that were created in 3.5 to or lower version to Common Search Template.
    ''' </summary>
    ''' <param name="provider">Current Database Provider.</param>
    ''' <returns>Boolean Flag for Sucess or Failure of this function.</returns>
    ''' <remarks>This function should be fired only once from Documentation Tab on Control Panel.</remarks>
    Public Shared Function ConvertSearchTemplatesTo3_6Version(provider As Provider) As Boolean

        Dim allSearchTemplates As GartaNiaObjectList(Of SearchCriteria)
        Dim result As Boolean = False

        Try
            allSearchTemplates = New GartaNiaObjectList(Of SearchCriteria)

            ' Loads OU search templates and plain searches into one list. AddRange appends the
            ' second load to the list object that the first load returned.
            allSearchTemplates = LoadByType(provider, SearchCriteriaType.OUSearchTemplate)
            allSearchTemplates.AddRange(LoadByType(provider, SearchCriteriaType.Search))

            ' Each record that has a search preference is classified by how many of its four
            ' search flags are set.
            For Each criteria As SearchCriteria In allSearchTemplates
                If criteria.SearchPreference IsNot Nothing Then
                    Dim includeFiles, includeDocuments, searchfiledFolder, SearchOUFolder As Boolean             '' Getting What kind of Search Template it is.
                    Dim flagSearchTemplate As Integer = 0

                    includeFiles = criteria.SearchPreference.SearchFiles
                    includeDocuments = criteria.SearchPreference.SearchDocuments
                    searchfiledFolder = criteria.SearchPreference.SearchFileFolders
                    SearchOUFolder = criteria.SearchPreference.SearchOuFolders

                    If includeFiles Then
                        flagSearchTemplate += 1
                    End If
                    If includeDocuments Then
                        flagSearchTemplate += 1
                    End If
                    If searchfiledFolder Then
                        flagSearchTemplate += 1
                    End If
                    If SearchOUFolder Then
                        flagSearchTemplate += 1
                    End If

                    ' Every record that has a search preference loses its default-template flag
                    ' during conversion.
                    criteria.DefaultSearchTemplate = False

                    ' Exactly one set flag picks the matching specific template type, while no
                    ' flags or several flags give CommonSearchTemplate. For example, SearchFiles
                    ' and SearchDocuments both true count to 2, so the preference becomes
                    ' CommonSearchTemplate. SearchOuFolders alone counts to 1 and gives
                    ' OUFolderSearchTemplate.
                    If flagSearchTemplate = 0 OrElse flagSearchTemplate > 1 Then
                        criteria.SearchPreference.SearchCriteriaType = SearchCriteriaType.CommonSearchTemplate
                    ElseIf includeFiles Then
                        criteria.SearchPreference.SearchCriteriaType = SearchCriteriaType.FileSearchTemplate
                    ElseIf includeDocuments Then
                        criteria.SearchPreference.SearchCriteriaType = SearchCriteriaType.DocumentSearchTemplate
                    ElseIf searchfiledFolder Then
                        criteria.SearchPreference.SearchCriteriaType = SearchCriteriaType.FolderSearchTemplate
                    ElseIf SearchOUFolder Then
                        criteria.SearchPreference.SearchCriteriaType = SearchCriteriaType.OUFolderSearchTemplate
                    End If

                    ' Only records stored as OUSearchTemplate take the new type themselves. Search
                    ' records keep their own type, and the change is made only inside their
                    ' preference.
                    If criteria.SearchCriteriaType = SearchCriteriaType.OUSearchTemplate Then
                        criteria.SearchCriteriaType = criteria.SearchPreference.SearchCriteriaType
                    End If
                End If

                ' Save runs for every loaded record, including those without a search preference,
                ' which are written back with no changes.
                criteria.Save()
            Next

            result = True
        Catch
            ' Any exception ends the loop and the method reports False. Records saved before the
            ' exception stay saved, because nothing here undoes them.
            result = False
        End Try

        Return result
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchCriteria
        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

        ' The element name is compared case-sensitively with the class name, SearchCriteria.
        If currentElement.Name <> GetType(SearchCriteria).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not " &
                                                      "correct. Expected: {0}. Was {1}.",
                                                      GetType(SearchCriteria).Name, currentElement.Name))
        End If

        Dim criteria As New SearchCriteria(provider)

        With criteria
            .SearchCriteriaId = GetInteger(currentElement, "searchCriteriaId")
            .Name = GetString(currentElement, "name")
            .CreatedBy = GetInteger(currentElement, "createdBy")
            .Created = GetDate(currentElement, "created")
            .CreatedBy_DisplayName =
                GetString(currentElement, "createdBy_DisplayName")
            .LastEditedBy = GetInteger(currentElement, "lastEditedBy")
            .LastEdited = GetDate(currentElement, "lastEdited")
            .LastEditedBy_DisplayName =
                GetString(currentElement, "lastEditedBy_DisplayName")

            Dim xpathSelectExpression As String = "searchPreference/SearchUserPreferences"
            Dim preferenceNode As XmlElement =
                    TryCast(currentElement.SelectSingleNode(xpathSelectExpression), XmlElement)

            ' Each preference child is optional, and a missing node or a Nothing parse leaves that
            ' preference unset. CType here throws if the parsed object is of another subtype,
            ' unlike the TryCast in the property getters.
            If preferenceNode IsNot Nothing Then
                Dim preference As GartaNia.Fundamentals.Model.Preferences.UserPreferences = GartaNia.Fundamentals.Model.Preferences.UserPreferences.FromXml(provider, preferenceNode)

                If preference IsNot Nothing Then
                    .SearchPreference = CType(preference, SearchUserPreferences)
                End If
            End If

            ' Read after the search preference and stored in the same field, so when both children
            ' are present the address-book preference is the one kept.
            xpathSelectExpression = "addressBookSearchUserPreference/AddressBookSearchUserPreferences"
            preferenceNode = TryCast(currentElement.SelectSingleNode(xpathSelectExpression), XmlElement)

            If preferenceNode IsNot Nothing Then
                Dim preference As GartaNia.Fundamentals.Model.Preferences.UserPreferences = GartaNia.Fundamentals.Model.Preferences.UserPreferences.FromXml(provider, preferenceNode)

                If preference IsNot Nothing Then
                    .AddressBookSearchPreference = CType(preference, AddressBookSearchUserPreferences)
                End If
            End If

            ' Stored as the enum's integer value. CType accepts any integer, including one that
            ' matches no named member.
            .SearchCriteriaType = CType(GetInteger(currentElement, "searchCriteriaType"), SearchCriteriaType)
            ' These two attributes are optional when reading and keep False and 0 when absent.
            ' ToXml always writes them.
            If currentElement.HasAttribute("defaultSearchTemplate") Then
                .DefaultSearchTemplate = GetBoolean(currentElement, "defaultSearchTemplate")
            End If

            If currentElement.HasAttribute("searchTemplateIconId") Then
                .SearchTemplateIconId = GetInteger(currentElement, "searchTemplateIconId")
            End If

            .Shared = GetBoolean(currentElement, "shared")
        End With

        Return criteria
    End Function

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim element As XmlElement = MyBase.ToXml(parentElement)
        SetAttribute(element, "searchCriteriaId", SearchCriteriaId)
        SetAttribute(element, "name", Name)
        SetAttribute(element, "createdBy", CreatedBy)
        SetAttribute(element, "created", Created)
        SetAttribute(element, "createdBy_DisplayName", CreatedBy_DisplayName)
        SetAttribute(element, "lastEditedBy", LastEditedBy)
        SetAttribute(element, "lastEdited", LastEdited)
        SetAttribute(element, "lastEditedBy_DisplayName", LastEditedBy_DisplayName)
        SetAttribute(element, "searchCriteriaType", CInt(SearchCriteriaType))
        SetAttribute(element, "defaultSearchTemplate", DefaultSearchTemplate)
        SetAttribute(element, "searchTemplateIconId", SearchTemplateIconId)

        ' Each getter gives Nothing unless the shared preference field casts to its type, so only
        ' the child for the held preference type is written. The child names match the XPath
        ' parents that FromXml reads.
        If SearchPreference IsNot Nothing Then
            SearchPreference.ToXml(element, "searchPreference")
        End If

        If AddressBookSearchPreference IsNot Nothing Then
            AddressBookSearchPreference.ToXml(element, "addressBookSearchUserPreference")
        End If

        SetAttribute(element, "shared", [Shared])

        Return element
    End Function

    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' Hides the base Clone to return the typed object. DirectCast throws if the base copy is not a
    ''' SearchCriteria.
    ''' </summary>
    Public Shadows Function Clone() As SearchCriteria
        Return DirectCast(MyBase.Clone(), SearchCriteria)
    End Function

    ''' <summary>
    ''' Returns Nothing for a criteria whose Name has not been set.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
End Namespace
