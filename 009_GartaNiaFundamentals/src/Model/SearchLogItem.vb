' Records one executed search in the search log and builds a readable summary of it from the
' stored query. The query text holds serialized user preferences. SummaryArray parses them on
' first use into FilterItem entries, and Summary takes its text from the first entry, so reading
' Summary can start the parse. ToXml and FromXml carry only the stored fields, not the derived
' summary, and LoadLog hands its work to the provider's log store. FilterItem pairs a field
' caption with one or two values.
Imports System.Xml
Imports GartaNia.Fundamentals.Classes
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Enums

Namespace Model
Public Class SearchLogItem
    Inherits GartaNiaObject

    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As SearchLogItem
        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

        Return New SearchLogItem(provider)
    End Function

    Public Property SearchLogItemId As Integer
    Public Property SearcherId As Integer
    Public Property SearcherName As String
    Public Property SearchDate As Date

    ''' <summary>
    ''' SearchDate is kept in UTC, and this view converts it on read and write, the same way as the
    ''' time properties in SearchCriteria.
    ''' </summary>
    Public Property SearchDate_LocalTime As Date
        Get
            Return SearchDate.ToLocalTime()
        End Get
        Set

            SearchDate = Value.ToUniversalTime()
        End Set
    End Property

    Public Property Duration As Integer
    Public Property Query As String
    Public Property NumberOfResults As Integer
    Public Property RecordsCount As Integer
    Private _Summary As String

    ''' <summary>
    ''' Built on first read from the first filter entry as caption, colon, first value. For example,
    ''' a first entry with caption Title and value report yields "Title: report". A non-empty value
    ''' that was set directly is returned as it is and never recomputed. With no entries, the stored
    ''' value is returned, which may be Nothing.
    ''' </summary>
    Public Property Summary As String
        Get
            If String.IsNullOrEmpty(_Summary) AndAlso SummaryArray IsNot Nothing AndAlso SummaryArray.Count > 0 Then
                _Summary = SummaryArray(0).FieldCaption & ": " & SummaryArray(0).FirstValue
            End If

            Return _Summary
        End Get
        Set

            _Summary = Value
        End Set
    End Property

    Private _SummaryArray As List(Of FilterItem)

    ''' <summary>
    ''' Parses Query as XML on first read and caches the resulting list. The preference element is
    ''' taken as the first child of the document's first top-level node. The address-book type is
    ''' chosen when the query text contains AddressBookSearchUserPreferences in any letter case.
    ''' </summary>
    Public Property SummaryArray As List(Of FilterItem)
        Get
            If _SummaryArray Is Nothing Then
                Try
                    Dim doc As New XmlDocument()
                    doc.LoadXml(Query)
                    If Query.ToLower().Contains("AddressBookSearchUserPreferences".ToLower()) Then

                        Dim searchPref As AddressBookSearchUserPreferences =
                                CType(UserPreferences.FromXml(Provider, CType(doc.ChildNodes(0).ChildNodes(0), XmlElement)), AddressBookSearchUserPreferences)

                        If searchPref IsNot Nothing Then
                            _SummaryArray = searchPref.ToSummaryArray()
                        End If

                    Else
                        Dim searchPref As SearchUserPreferences =
                                CType(UserPreferences.FromXml(Provider, CType(doc.ChildNodes(0).ChildNodes(0), XmlElement)), SearchUserPreferences)

                        If searchPref IsNot Nothing Then
                            _SummaryArray = searchPref.ToSummaryArray()
                        End If
                    End If

                Catch ex As Exception

                End Try
            End If

            ' When the parse fails, for example because Query is Nothing or not XML, the exception
            ' is discarded and _SummaryArray stays Nothing. The next read then tries the parse
            ' again, and Summary falls back to its stored value.
            Return _SummaryArray
        End Get
        Set

            _SummaryArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Summary and SummaryArray are not written; after FromXml they are rebuilt from the query
    ''' attribute.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim element As XmlElement = MyBase.ToXml(parentElement)
        SetAttribute(element, "searchLogItemId", SearchLogItemId)
        SetAttribute(element, "searcherId", SearcherId)
        SetAttribute(element, "searcherName", SearcherName)
        SetAttribute(element, "searchDate", SearchDate)
        SetAttribute(element, "duration", Duration)
        SetAttribute(element, "query", Query)
        SetAttribute(element, "numberOfResults", NumberOfResults)
        SetAttribute(element, "recordsCount", RecordsCount)

        Return element
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchLogItem
        If currentElement.Name <> GetType(SearchLogItem).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not " &
                                                      "correct. Expected: {0}. Was {1}.", GetType(SearchLogItem).Name,
                                                      currentElement.Name))
        End If

        Return New SearchLogItem(provider) With {
            .SearchLogItemId = GetInteger(currentElement, "searchLogItemId"),
            .SearcherId = GetInteger(currentElement, "searcherId"),
            .SearcherName = GetString(currentElement, "searcherName"),
            .SearchDate = GetDate(currentElement, "searchDate"),
            .Duration = GetInteger(currentElement, "duration"),
            .Query = GetString(currentElement, "query"),
            .NumberOfResults = GetInteger(currentElement, "numberOfResults"),
            .RecordsCount = GetInteger(currentElement, "recordsCount")
        }
    End Function

    ''' <summary>
    ''' Checks the provider and then passes the searchQuery filter to the provider's log store.
    ''' </summary>
    Public Shared Function LoadLog(provider As Provider, searchQuery As SearchQuery) As _
        GartaNiaObjectList(Of SearchLogItem)
        If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

        Return provider.SearchLogItem.LoadLog(searchQuery)
    End Function

    Public Overrides Sub Reload()
    End Sub
End Class

''' <summary>
''' Holds one summarized filter: a caption and its value, or two values when the filter has a second
''' one.
''' </summary>
Public Class FilterItem
    ''' <summary>
    ''' A filter of one value leaves secondValue out; it is then Nothing.
    ''' </summary>
    Public Sub New(fieldCaption As String, firstValue As String, Optional secondValue As String = Nothing)
        Me.FieldCaption = fieldCaption
        Me.FirstValue = firstValue
        Me.SecondValue = secondValue
    End Sub

    Public Property FieldCaption As String
    Public Property FirstValue As String
    Public Property SecondValue As String

    ''' <summary>
    ''' Wraps a single FilterItem in a new list, for callers that expect the list shape SummaryArray
    ''' uses.
    ''' </summary>
    Public Shared Function CreateArrayFromItem(fieldCaption As String,
                                               firstValue As String,
                                               Optional secondValue As String = Nothing) _
        As List(Of FilterItem)
        Return New List(Of FilterItem) From {New FilterItem(fieldCaption, firstValue, secondValue)}
    End Function
End Class
End Namespace
