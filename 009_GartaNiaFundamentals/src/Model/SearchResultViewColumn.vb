' Describes one column of a search-result view: the field it shows and how that field is
' captioned, sized, sorted and positioned, plus an optional numeric pattern and a list of cell
' formatting rules. The caption is resolved through labels when read. The formatting rules are
' loaded lazily from the provider and cached, and Clone and GetExplorerColumnDescriptor copy them
' rule by rule so the copy never shares them. ToXml and FromXml round-trip the column and keep a
' rule list that was never loaded apart from one that was loaded empty.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Enums

Namespace Model
    <Obsolete("Obsolete", False)>
    Public Class SearchResultViewColumn
        Inherits GartaNiaObject

#Region "Public shared function"

        Public Shared Function Create(provider As Provider) As SearchResultViewColumn
            Return New SearchResultViewColumn(provider)
        End Function

        ''' <summary>
        ''' Builds a column for the IsBestBet flag with both ids 0, sorted descending with SortOrder
        ''' 1 at column index 0. With Caption set to an empty string and Type Bool, the Caption
        ''' getter falls through to the field name and returns "IsBestBet".
        ''' </summary>
        Public Shared Function CreateBestBetColumn(provider As Provider) As SearchResultViewColumn

            Dim column As SearchResultViewColumn = Create(provider)
            column.SearchResultViewColumnId = 0
            column.SearchResultViewId = 0
            column.FieldName = "IsBestBet"
            column.Type = BaseFieldType.Bool
            column.Sorting = SortMode.Desc
            column.SortOrder = 1
            column.ColumnIndex = 0
            column.Caption = ""
            column.Width = 0

            Return column
        End Function

#End Region

#Region "Public property"

        Public Property SearchResultViewColumnId As Integer

        Public Property SearchResultViewId As Integer

        Public Property Sorting As SortMode

        Public Property SortOrder As Integer

        Public Property FieldName As String

        ''' <summary>
        ''' Picks one of three cases. A BuiltInField gets the label for its built-in field name,
        ''' looked up without a provider. Otherwise a non-empty stored caption is resolved through
        ''' Label.GetLabel with the provider. Otherwise the raw field name is returned. The setter
        ''' stores the value as given, so reading it back may return different text.
        ''' </summary>
        Public Property Caption As String
            Get
                If Type = BaseFieldType.BuiltInField Then
                    Return Label.GetLabel(Field.GetLabelByBuiltInField(_FieldName))
                Else
                    If Not String.IsNullOrEmpty(_Caption) Then
                        Return Label.GetLabel(_Caption, Provider)
                    Else
                        Return _FieldName
                    End If
                End If
            End Get
            Set(value As String)
                _Caption = value
            End Set
        End Property
        Private _Caption As String

        ''' <summary>
        ''' Makes the same three-way choice as Caption but skips Label.GetLabel, giving the text
        ''' before label resolution.
        ''' </summary>
        Public ReadOnly Property CaptionWithoutLabel As String
            Get
                If Type = BaseFieldType.BuiltInField Then
                    Return Field.GetLabelByBuiltInField(_FieldName)
                Else
                    If Not String.IsNullOrEmpty(_Caption) Then
                        Return _Caption
                    Else
                        Return _FieldName
                    End If
                End If
            End Get
        End Property

        Public Property Type As BaseFieldType

        Public Property Width As Integer

        Public Property ColumnIndex As Integer

        ''' <summary>
        ''' Lazy and cached: on the first read with no list held, the rules load from the provider
        ''' only when the id is above 0 and loadFromServer is True; in every other case an empty
        ''' list is stored. Because that empty list is cached, a first read with loadFromServer
        ''' False, or on a column whose id is 0, stops any later read from loading. The setter
        ''' ignores the argument.
        ''' </summary>
        Public Property ExplorerCellFormattingRuleList(Optional loadFromServer As Boolean = True) As GartaNiaObjectList(Of ExplorerCellFormattingRule)
            Get
                If _ExplorerCellFormattingRuleList Is Nothing Then
                    If SearchResultViewColumnId > 0 Then
                        If loadFromServer Then
                            _ExplorerCellFormattingRuleList = ExplorerCellFormattingRule.LoadByParent(Provider, SearchResultViewColumnId, NodeType.SearchResultViewColumn)
                        End If
                    End If
                    If _ExplorerCellFormattingRuleList Is Nothing Then
                        _ExplorerCellFormattingRuleList = New GartaNiaObjectList(Of ExplorerCellFormattingRule)
                    End If
                End If
                Return _ExplorerCellFormattingRuleList
            End Get
            Set(ByVal Value As GartaNiaObjectList(Of ExplorerCellFormattingRule))
                _ExplorerCellFormattingRuleList = Value
            End Set
        End Property

        ''' <summary>The rules as held, without a load: the list a provider fills.</summary>
        Public Property CellFormattingRules As GartaNiaObjectList(Of ExplorerCellFormattingRule)
            Get
                Return ExplorerCellFormattingRuleList(False)
            End Get
            Set(value As GartaNiaObjectList(Of ExplorerCellFormattingRule))
                ExplorerCellFormattingRuleList(False) = value
            End Set
        End Property
        Private _ExplorerCellFormattingRuleList As GartaNiaObjectList(Of ExplorerCellFormattingRule)

        Public Const NumericPatternMaxLength As Integer = 255
        ''' <summary>
        ''' Never returns Nothing: a missing pattern is replaced by String.Empty on first read and
        ''' kept. NumericPatternMaxLength is not enforced in this class.
        ''' </summary>
        Public Property NumericPattern As String
            Get
                If _NumericPattern Is Nothing Then
                    _NumericPattern = String.Empty
                End If
                Return _NumericPattern
            End Get
            Set
                _NumericPattern = Value
            End Set
        End Property
        Private _NumericPattern As String
#End Region

#Region "Public function"

        Public Overrides Sub Reload()
        End Sub

        Public Function Save() As Integer
            Return Provider.SearchResultViewColumn.Save(Me)
        End Function

        Public Sub Delete()
            Provider.SearchResultViewColumn.Delete(SearchResultViewColumnId)
        End Sub

        Public Shared Function LoadBySearchResultViewId(provider As Provider, searchResultViewId As Integer) As GartaNiaObjectList(Of SearchResultViewColumn)
            Return provider.SearchResultViewColumn.LoadBySearchResultViewId(searchResultViewId)
        End Function

        ''' <summary>
        ''' Gives the copy a fresh list and clones each held rule into it, so edits to the copy's
        ''' rules do not reach this column. Only rules already held are copied and no load takes
        ''' place, so a column whose rules were never loaded clones with an empty list.
        ''' </summary>
        Public Overloads Function Clone() As SearchResultViewColumn
            Dim clonedColumn As SearchResultViewColumn = CType(MyBase.Clone, SearchResultViewColumn)
            clonedColumn.ExplorerCellFormattingRuleList() = New GartaNiaObjectList(Of ExplorerCellFormattingRule)
            If _ExplorerCellFormattingRuleList IsNot Nothing Then
                For Each formattingRule As ExplorerCellFormattingRule In _ExplorerCellFormattingRuleList
                    clonedColumn.ExplorerCellFormattingRuleList.Add(formattingRule.Clone)
                Next
            End If

            Return clonedColumn
        End Function

        ''' <summary>
        ''' Carries over only the field name, resolved caption, column index, id and clones of the
        ''' held rules. Width, sorting, sort order, type and numeric pattern are not copied, and, as
        ''' in Clone, unloaded rules come across as an empty list.
        ''' </summary>
        Public Function GetExplorerColumnDescriptor() As ExplorerColumnDescriptor

            Dim descriptor As ExplorerColumnDescriptor = ExplorerColumnDescriptor.Create(Provider)

            descriptor.Name = FieldName
            descriptor.Caption = Caption
            descriptor.ColumnIndex = ColumnIndex
            descriptor.ExplorerColumnDescriptorId = SearchResultViewColumnId
            descriptor.ExplorerCellFormattingRuleList() = New GartaNiaObjectList(Of ExplorerCellFormattingRule)
            If _ExplorerCellFormattingRuleList IsNot Nothing Then
                For Each formattingRule As ExplorerCellFormattingRule In _ExplorerCellFormattingRuleList
                    descriptor.ExplorerCellFormattingRuleList.Add(formattingRule.Clone)
                Next
            End If

            Return descriptor

        End Function

        ''' <summary>
        ''' Writes the resolved Caption rather than the stored one, so after FromXml the stored
        ''' caption holds that resolved text. The rule list is written only when already held, so
        ''' serializing never triggers a load.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "searchResultViewColumnId", SearchResultViewColumnId)
            SetAttribute(currentElement, "searchResultViewId", SearchResultViewId)
            SetAttribute(currentElement, "fieldName", FieldName)
            SetAttribute(currentElement, "caption", Caption)
            SetAttribute(currentElement, "type", CInt(Type))
            SetAttribute(currentElement, "width", Width)
            SetAttribute(currentElement, "sorting", CInt(Sorting))
            SetAttribute(currentElement, "sortOrder", SortOrder)
            SetAttribute(currentElement, "columnIndex", ColumnIndex)
            SetAttribute(currentElement, "numericPattern", NumericPattern)

            If _ExplorerCellFormattingRuleList IsNot Nothing Then
                _ExplorerCellFormattingRuleList.ToXml(currentElement, "explorerCellFormattingRuleList")
            End If

            Return currentElement
        End Function

        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchResultViewColumn
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' The element must carry this type's name, or an ArgumentException reports the
            ' expected and actual names.
            If currentElement.Name <> GetType(SearchResultViewColumn).Name Then Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(SearchResultViewColumn).Name}. Was {currentElement.Name}.")

            Dim column As New SearchResultViewColumn(provider)

            With column

                .SearchResultViewColumnId = GetInteger(currentElement, "searchResultViewColumnId")
                .SearchResultViewId = GetInteger(currentElement, "searchResultViewId")
                .FieldName = GetString(currentElement, "fieldName")
                .Caption = GetString(currentElement, "caption")
                .Type = CType(GetInteger(currentElement, "type"), BaseFieldType)
                .Width = GetInteger(currentElement, "width")
                .Sorting = CType(GetInteger(currentElement, "sorting"), SortMode)
                .SortOrder = GetInteger(currentElement, "sortOrder")
                .ColumnIndex = GetInteger(currentElement, "columnIndex")

                ' Without the attribute the pattern stays Nothing, which the getter turns into
                ' String.Empty.
                If currentElement.HasAttribute("numericPattern") Then
                    .NumericPattern = GetString(currentElement, "numericPattern")
                End If

                ._ExplorerCellFormattingRuleList = GartaNiaObjectList(Of ExplorerCellFormattingRule).FromXml(provider.ExplorerCellFormattingRule, currentElement, "explorerCellFormattingRuleList")

                ' If the list reader gives Nothing but a child named
                ' explorerCellFormattingRuleList exists, an empty list is set, so the lazy getter
                ' treats the rules as loaded and does not query the provider. With no such child
                ' the field stays Nothing, and a later read may load from the provider.
                If ._ExplorerCellFormattingRuleList Is Nothing Then
                    For Each childElement As XmlElement In currentElement.ChildNodes
                        If (childElement.Name = "explorerCellFormattingRuleList") Then
                            ._ExplorerCellFormattingRuleList = New GartaNiaObjectList(Of ExplorerCellFormattingRule)
                        End If
                    Next
                End If
            End With

            Return column

        End Function
#End Region

#Region "Private sub"

        ''' <summary>
        ''' Private, so instances come only from Create, CreateBestBetColumn or FromXml within this
        ''' class.
        ''' </summary>
        Private Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

    End Class

End Namespace
