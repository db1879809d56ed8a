' Restricts a search to journal data containing any of a chosen set of taxonomy items. ToFilter
' ORs one "journaldata contains (id~~id)" clause per item. ToUserFriendlyFilter lists item aliases
' under a journal label. ToXml and FromXml persist the position, the removable flag and the list
' under "taxonomyList", loading items through provider.Item. Clear empties the list without
' replacing it.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.SearchFilter

    Public Class SearchFilterTaxonomy
        Inherits SearchFilterItem

#Region "Constructors"

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            ' Creates the list up front, so a fresh filter serializes an empty "taxonomyList"
            ' element.
            _TaxonomyList = New GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)
        End Sub

        ''' <summary>
        ''' Public factory behind the Friend constructor. A Nothing provider raises
        ''' ArgumentNullException.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As SearchFilterTaxonomy
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return New SearchFilterTaxonomy(provider)

        End Function

#End Region

        Private _TaxonomyList As GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)
        ''' <summary>Gets or sets the List of Taxonomy Objects the Search-Filter will filter according to.</summary>
        Public Property TaxonomyList As GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)
            Get
                ' Re-creates the list if the setter stored Nothing, so this property never returns
                ' Nothing.
                If _TaxonomyList Is Nothing Then _TaxonomyList = New GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)
                Return _TaxonomyList
            End Get
            Set(ByVal value As GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item))
                _TaxonomyList = value
            End Set
        End Property

#Region "SearchFilterItem Members"

        ''' <summary>
        ''' A list that is Nothing or empty yields an empty string. Example: items 30 and 31 give
        ''' "((journaldata contains (30~~30)) or (journaldata contains (31~~31)))".
        ''' </summary>
        Default Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
            Get
                Dim str As String = String.Empty
                Dim strFilter As String = String.Empty
                If _TaxonomyList IsNot Nothing Then

                    If _TaxonomyList.Count = 0 Then
                        Return String.Empty
                    Else
                        For Each item In _TaxonomyList
                            strFilter = "(journaldata contains (" & item.Id & "~~" & item.Id & "))"
                            str = str & strFilter & " or "
                        Next
                        ' Trim strips any of the characters space, 'o' and 'r' from the ends, not
                        ' the word " or ". This is safe only because each clause is wrapped in
                        ' parentheses.
                        str = str.Trim(" or ".ToCharArray())
                        ' The list is non-empty at this point, so the parentheses always enclose
                        ' at least one clause.
                        str = "(" & str & ")"
                    End If
                End If

                Return str
            End Get
        End Property

        ''' <summary>
        ''' An empty list returns Nothing, while a list that is Nothing gives an entry with an empty
        ''' item string. Aliases are joined with "; ", and the last one keeps its separator.
        ''' </summary>
        Public Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
            Get
                Dim items As String = String.Empty

                If _TaxonomyList IsNot Nothing Then
                    If _TaxonomyList.Count = 0 Then
                        Return Nothing
                    Else
                        For Each item In _TaxonomyList
                            items = items & item.[Alias] & "; "
                        Next
                    End If
                End If
                ToUserFriendlyFilter = FilterItem.CreateArrayFromItem(Label.GetLabel("@Journal_Items"), items)
            End Get
        End Property

#End Region

#Region "Serialization"

        ''' <summary>
        ''' The list element is written only when the field is set. Because the constructor creates
        ''' the list, it is normally written unless the setter stored Nothing.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim filterElement = MyBase.ToXml(parentElement)
            SetAttribute(filterElement, "filterPosition", FilterPosition)
            SetAttribute(filterElement, "removable", Removable)
            If _TaxonomyList IsNot Nothing Then _TaxonomyList.ToXml(filterElement, "taxonomyList")
            Return filterElement
        End Function

        ''' <summary>
        ''' The flag attributes are optional and fall back to the constructor's values. The taxonomy
        ''' list is always read and replaces the existing one. currentElement must not be Nothing.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchFilterTaxonomy
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

            Dim filter As New SearchFilterTaxonomy(provider)

            If currentElement.Attributes("filterPosition") IsNot Nothing Then
                filter.FilterPosition = GetInteger(currentElement, "filterPosition")

            End If
            If currentElement.Attributes("removable") IsNot Nothing Then
                filter.Removable = GetBoolean(currentElement, "removable")

            End If

            ' Items are resolved through provider.Item, and the list is read under the same
            ' "taxonomyList" name that ToXml writes.
            filter._TaxonomyList = GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item).FromXml(provider.Item, currentElement, "taxonomyList")
            Return filter

        End Function

#End Region

        ''' <summary>Resets all internal variables to their default value.</summary>
        Public Overrides Sub Clear()

            ' Clears in place, so callers holding the list from TaxonomyList see it emptied.
            If _TaxonomyList IsNot Nothing Then
                _TaxonomyList.Clear()

            End If

        End Sub

    End Class

End Namespace
