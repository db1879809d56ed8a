' Search filter that selects items by the templates they were made from, held as a list of
' Document objects. ToFilter ORs one clause per document id into a single parenthesised group, and
' ToUserFriendlyFilter joins the document titles into one display value. ToXml stores
' filterPosition, removable and the list under "documentList", and FromXml rebuilds the list
' through provider.Document. Clear empties the list in place but leaves position and removable
' untouched. The field may be Nothing after the setter or FromXml, so every member reading
' _DocumentList directly checks for that first.
Imports System.Xml
Imports GartaNia.Fundamentals.Model

Namespace Model.SearchFilter

  Public Class SearchFilterUsedTemplate
    Inherits SearchFilterItem

#Region " Members "
    ''' <summary>
    ''' The list is created at construction, so a new filter starts with an empty list, not Nothing.
    ''' </summary>
    Private _DocumentList As New GartaNiaObjectList(Of Document)
#End Region

#Region " Constructors "
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Constructor for internal use (use Create instead)
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Friend Sub New(ByVal provider As Fundamentals.Model.Provider)
      MyBase.New(provider)
    End Sub

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Standard constructur for search filter object
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function Create(ByVal provider As Fundamentals.Model.Provider) As SearchFilterUsedTemplate
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New SearchFilterUsedTemplate(provider)
    End Function

#End Region

#Region " Properties "

    Public Property DocumentList() As GartaNiaObjectList(Of Document)
      Get
        ' The getter replaces Nothing with a new empty list, so a caller going through
        ' DocumentList never sees Nothing.
        If _DocumentList Is Nothing Then _DocumentList = New GartaNiaObjectList(Of Document)
        Return _DocumentList
      End Get
      Set(ByVal Value As GartaNiaObjectList(Of Document))
        ' Nothing is accepted here, so code that reads _DocumentList directly must test for
        ' Nothing.
        _DocumentList = Value
      End Set
    End Property

#End Region

#Region " ToFilter and ToUser Filter "

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Get the string filter representation for the filter
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
      Get
        Dim tmpFilter As String = String.Empty
        Dim oneTemplateFilter As String = String.Empty

        ' A Nothing list falls through and returns the empty tmpFilter, and an empty list returns
        ' early. Both cases give an empty string rather than "()".
        If Not _DocumentList Is Nothing Then
          If _DocumentList.Count = 0 Then Return String.Empty
          For Each templateDocument As Document In _DocumentList
            ' The id appears twice, joined by "~~". For example, ids 5 and 7 build
            ' "(fielddata_usedtemplate contains (5~~5)) or " and then the same clause for 7.
            oneTemplateFilter = "(fielddata_usedtemplate contains (" & CStr(templateDocument.Id) & "~~" & CStr(templateDocument.Id) & "))"
            tmpFilter += oneTemplateFilter & " or "
          Next
          ' Trim removes the characters space, 'o' and 'r' from both ends, not the substring " or
          ' ". This is correct only because each clause ends with ')' and starts with '(', so the
          ' trimming stops at the clause. The example yields "((fielddata_usedtemplate contains
          ' (5~~5)) or (fielddata_usedtemplate contains (7~~7)))".
          tmpFilter = tmpFilter.Trim(" or ".ToCharArray)
          tmpFilter = "(" & tmpFilter & ")"
        End If

        'Return filter
        Return tmpFilter
      End Get
    End Property

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Get as user friendly representation of this filter
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Overrides ReadOnly Property ToUserFriendlyFilter() As System.Collections.Generic.List(Of FilterItem)
      Get
        Dim tmpDocumentList As String = String.Empty

        If Not _DocumentList Is Nothing Then
          ' An empty list gives Nothing. A Nothing list skips this block and still returns an item
          ' whose value is an empty string.
          If _DocumentList.Count = 0 Then Return Nothing
          'Make list of document titles to show as user friendly filter
          For Each templateDocument As Document In _DocumentList
            ' Every title is followed by "; ", including the last one, so titles "A" and "B" give
            ' "A; B; ".
            tmpDocumentList = tmpDocumentList & templateDocument.Title & "; "
          Next
        End If

        'Return a filter with document titles
        Return FilterItem.CreateArrayFromItem(Label.GetLabel("@General_UsedTemplates"), tmpDocumentList, String.Empty)
      End Get
    End Property

#End Region

#Region " Serialization "

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Serialize this object to xml
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim element As XmlElement
      element = MyBase.ToXml(parentElement)
      SetAttribute(element, "filterPosition", FilterPosition)
      SetAttribute(element, "removable", Removable)

      ' The documentList child is omitted when the list is Nothing.
      If Not _DocumentList Is Nothing Then
        _DocumentList.ToXml(element, "documentList")
      End If

      Return element
    End Function

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Deserialize the serialized xml string
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function FromXml(ByVal provider As Fundamentals.Model.Provider, ByVal currentElement As System.Xml.XmlElement) As SearchFilterUsedTemplate
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Dim searchFilter As New SearchFilterUsedTemplate(provider)

      If Not currentElement.Attributes("filterPosition") Is Nothing Then
        searchFilter.FilterPosition = GetInteger(currentElement, "filterPosition")
      End If
      If Not currentElement.Attributes("removable") Is Nothing Then
        searchFilter.Removable = GetBoolean(currentElement, "removable")
      End If

      ' The property setter is used, so whatever GartaNiaObjectList.FromXml returns, including
      ' Nothing, replaces the list.
      searchFilter.DocumentList = GartaNiaObjectList(Of Document).FromXml(provider.Document, currentElement, "documentList")
      Return searchFilter
    End Function
#End Region

    Public Overrides Sub Clear()
      ' The list is emptied in place, so any caller holding the same list object sees it cleared.
      If Not _DocumentList Is Nothing Then _DocumentList.Clear()
    End Sub


  End Class

End Namespace
