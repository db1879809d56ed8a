' The external publishing view of the main window (the list of published elements), written from its
' callers in this part; the elements are loaded through the provider by the filter view's query.
Namespace UserInterface.Forms.ExternalPublish

    ''' <summary>
    ''' A row of the published elements list: the element and whether the user marked it.
    ''' </summary>
    Public Class ElementFormattingWrapper
        Public Sub New(element As Fundamentals.Model.ExternalPublish.ExternalPublishedElement)
            Me.Element = element
        End Sub

        Public ReadOnly Property Element As Fundamentals.Model.ExternalPublish.ExternalPublishedElement
        Public Property Marked As Boolean

        Public ReadOnly Property Title As String
            Get
                Return Element.Title
            End Get
        End Property

        Public ReadOnly Property PublishName As String
            Get
                Return Element.PublishName
            End Get
        End Property

        Public ReadOnly Property PublishDate As Date
            Get
                Return Element.PublishDate_LocalTime
            End Get
        End Property

        Public ReadOnly Property LastEditedBy As String
            Get
                Return Element.LastEditedBy_DisplayName
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Lists the published elements found by the filter view's query; rows can be marked for the
    ''' republish / unpublish actions of the ribbon.
    ''' </summary>
    Public Class ExternalPublishedElementsExplorer
        Inherits BaseClasses.ItemGridExplorer(Of ElementFormattingWrapper)

        Public Event SelectionChanged As EventHandler
        Public Event Reloaded As EventHandler

        Private _SearchQuery As Fundamentals.Model.ExternalPublish.SearchQuery

        Public Sub New()
            MainGrid.ReadOnly = False
            MainGrid.Columns.Add(New DataGridViewCheckBoxColumn() With {.DataPropertyName = "Marked", .HeaderText = "", .Width = 30})
            AddColumn("Title", "@General_Title", True)
            AddColumn("PublishName", "@ExternalPublish_PublishName")
            AddColumn("PublishDate", "@ExternalPublish_PublishDate")
            AddColumn("LastEditedBy", "@General_LastEditedBy")
            For Each column As DataGridViewColumn In MainGrid.Columns
                column.ReadOnly = Not TypeOf column Is DataGridViewCheckBoxColumn
            Next
        End Sub

        ''' <summary>The filter; setting it loads the list.</summary>
        Public Property SearchQuery As Fundamentals.Model.ExternalPublish.SearchQuery
            Get
                Return _SearchQuery
            End Get
            Set(value As Fundamentals.Model.ExternalPublish.SearchQuery)
                _SearchQuery = value
                Reload()
            End Set
        End Property

        ''' <summary>The listed elements.</summary>
        Public ReadOnly Property ExternalPublishedElements As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.ExternalPublish.ExternalPublishedElement)

        ''' <summary>Loads the elements of the query again.</summary>
        Public Sub Reload()
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing Then Return
            _ExternalPublishedElements = If(_SearchQuery Is Nothing,
                Fundamentals.Model.ExternalPublish.ExternalPublishedElement.LoadAll(provider),
                Fundamentals.Model.ExternalPublish.ExternalPublishedElement.LoadFiltered(provider, _SearchQuery))
            SetItems(_ExternalPublishedElements.Select(Function(element) New ElementFormattingWrapper(element)))
            RaiseEvent Reloaded(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The marked elements.</summary>
        Public Function GetMarkedElements() As Fundamentals.Model.ExternalPublish.ExternalPublishedElement()
            MainGrid.EndEdit()
            Return Items.Where(Function(row) row.Marked).Select(Function(row) row.Element).ToArray()
        End Function

        ''' <summary>The document id of the selected element; 0 when it is not a document.</summary>
        Public ReadOnly Property SelectedObjectDocumentId As Integer
            Get
                Dim row As ElementFormattingWrapper = SelectedItem
                If row Is Nothing OrElse row.Element.TableId <> Fundamentals.Enums.TableId.Document Then Return 0
                Return row.Element.RecordId
            End Get
        End Property

        ''' <summary>Shows the selected element's document in the organisation tree.</summary>
        Public Sub LocateDocument()
            If SelectedObjectDocumentId > 0 Then
                Common.MyApplication.ExplorerManager.LocateItem(Fundamentals.Enums.NodeType.Document, SelectedObjectDocumentId)
            End If
        End Sub

        Protected Overrides Sub OnGridSelectionChanged()
            RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace
