' Holds one user's set of search options, with default values, XML conversion in both directions,
' and save and lookup through the provider. Create fills in the defaults from the provider's
' current user. ToXml writes the scalar options as attributes and the two advanced-search parts as
' named children. The two FromXml overloads read them back; the named overload first finds a child
' element and then passes it to the strict overload. Saving and the lookups by id or by user all
' go through the provider's SearchPreferences store.
Imports System.Xml
Imports GartaNia.Fundamentals.Code
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.SearchFilter
Imports GartaNia.Fundamentals.Model.Users

Namespace Model
Public Class SearchPreferences
    Inherits GartaNiaObject

    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Property ItemsPerPage As SearchItemsPerPage
    Public Property Phonetic As Boolean
    Public Property SearchFiles As Boolean
    Public Property SearchDocuments As Boolean
    Public Property SearchText As String
    Public Property SearchTitle As String
    Public Property StartInNodeId As Integer
    Public Property StartInNodeType As NodeType
    Public Property Sorting As SearchSorting
    Public Property Id As Integer
    Public Property UserId As Integer
    Public Property User As UserInformation
    Public Property LookInFileNotes As Boolean
    Public Property LookInDocumentNotes As Boolean
    Public Property ProfileDocumentId As Integer
    Public Property SearchFilters As GartaNiaDictionary(Of SearchFilterItem, Boolean)
    Public Property TitleAdvancedSearch As AdvancedSearch
    Public Property TextAdvancedSearch As AdvancedSearch

    ''' <summary>
    ''' Enums are written as integers, and the user id is written under the attribute name Userid.
    ''' SearchTitle, User and SearchFilters are not serialized, so FromXml leaves them unset.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim element As XmlElement = MyBase.ToXml(parentElement)
        SetAttribute(element, "id", Id)
        SetAttribute(element, "ItemsPerPage", CInt(ItemsPerPage))
        SetAttribute(element, "Phonetic", Phonetic)
        SetAttribute(element, "SearchDocuments", SearchDocuments)
        SetAttribute(element, "SearchFiles", SearchFiles)
        SetAttribute(element, "SearchText", SearchText)
        SetAttribute(element, "Sorting", CInt(Sorting))
        SetAttribute(element, "StartInNodeId", StartInNodeId)
        SetAttribute(element, "StartInNodeType", CInt(StartInNodeType))
        SetAttribute(element, "Userid", UserId)
        SetAttribute(element, "LookInDocumentNotes", LookInDocumentNotes)
        SetAttribute(element, "LookInFileNotes", LookInFileNotes)
        SetAttribute(element, "ProfileDocumentId", ProfileDocumentId)

        If TitleAdvancedSearch IsNot Nothing Then
            TitleAdvancedSearch.ToXml(element, "titleAdvancedSearch")
        End If

        If TextAdvancedSearch IsNot Nothing Then
            TextAdvancedSearch.ToXml(element, "textAdvancedSearch")
        End If

        Return element
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchPreferences
        ' The element must be named exactly SearchPreferences. Attribute names match those ToXml
        ' writes, including the Userid spelling, and each advanced search is looked up by its
        ' child name.
        If currentElement.Name <> GetType(SearchPreferences).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not " &
                                                      "correct. Expected: {0}. Was {1}.",
                                                      GetType(SearchPreferences).Name, currentElement.Name))
        End If

        Return New SearchPreferences(provider) With {
            .Id = GetInteger(currentElement, "id"),
            .ItemsPerPage = CType(GetInteger(currentElement, "ItemsPerPage"), SearchItemsPerPage),
            .Phonetic = GetBoolean(currentElement, "Phonetic"),
            .SearchDocuments = GetBoolean(currentElement, "SearchDocuments"),
            .SearchFiles = GetBoolean(currentElement, "SearchFiles"),
            .SearchText = GetString(currentElement, "SearchText"),
            .Sorting = CType(GetInteger(currentElement, "Sorting"), SearchSorting),
            .StartInNodeId = GetInteger(currentElement, "StartInNodeId"),
            .StartInNodeType = CType(GetInteger(currentElement, "StartInNodeType"), NodeType),
            .UserId = GetInteger(currentElement, "Userid"),
            .LookInDocumentNotes = GetBoolean(currentElement, "LookInDocumentNotes"),
            .LookInFileNotes = GetBoolean(currentElement, "LookInFileNotes"),
            .ProfileDocumentId = GetInteger(currentElement, "ProfileDocumentId"),
            .TitleAdvancedSearch = AdvancedSearch.FromXml(provider, currentElement, "titleAdvancedSearch"),
            .TextAdvancedSearch = AdvancedSearch.FromXml(provider, currentElement, "textAdvancedSearch")
        }
    End Function

    ''' <summary>
    ''' Saves the object passed in, not Me, using this instance's Provider, and returns the store's
    ''' result.
    ''' </summary>
    Public Function Save(SearchPref As SearchPreferences) As Integer
        If Provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return Provider.SearchPreferences.Save(SearchPref)
    End Function

    Public Shared Function GetLastByUserId(UserId As Integer, PrefsCount As Integer, provider As Provider) _
        As GartaNiaObjectList(Of SearchPreferences)

        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
        ' UserId must be above 0. PrefsCount is passed on without a check.
        If UserId <= 0 Then Throw New ArgumentOutOfRangeException(NameOf(UserId), UserId, "The parameter have a value above 0")

        Return provider.SearchPreferences.GetLastByUserId(UserId, PrefsCount)
    End Function

    Public Overrides Sub Reload()
    End Sub

    Public Shared Function Load(provider As Provider) As SearchPreferences
    End Function

    Public Shared Function FromXml(provider As Provider, parentElement As XmlElement, name As String) _
        As SearchPreferences

        ' Finds the first child whose name equals name, ignoring letter case, and parses it with
        ' the strict overload. That overload also requires the element to be named exactly
        ' SearchPreferences, so a match on any other name throws ArgumentException. When no
        ' element child matches, the result is Nothing.
        If parentElement.HasChildNodes Then
            For Each childNode As XmlNode In parentElement.ChildNodes
                If childNode.Name.ToLower() = name.ToLower() Then
                    Dim currentElement As XmlElement = TryCast(childNode, XmlElement)

                    If currentElement IsNot Nothing Then
                        Dim instance As New SearchPreferences(provider)
                        Return FromXml(provider, currentElement)
                    End If
                End If
            Next
        End If

        Return Nothing
    End Function

    Public Shared Function Create(provider As Provider) As SearchPreferences
        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

        ' Defaults for a new set: ten items per page, no phonetic matching, searching both files
        ' and documents, sorting by relevance, and the provider's current user as owner. Id stays
        ' 0.
        Return _
            New SearchPreferences(provider) With {
                .ItemsPerPage = SearchItemsPerPage.TenItems,
                .Phonetic = False,
                .SearchDocuments = True,
                .SearchFiles = True,
                .Sorting = SearchSorting.Relevance,
                .UserId = provider.UserId
            }
    End Function

    Public Shared Function GetById(Id As Integer, provider As Provider) As SearchPreferences
        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
        ' Rejects ids of 0 or below before asking the store.
        If Id <= 0 Then Throw New ArgumentOutOfRangeException("UserId", Id, "The parameter have a value above 0")
        Return provider.SearchPreferences.GetById(Id)
    End Function
End Class
End Namespace
