' The signing view of the main window (the envelope explorer and the arguments of its events),
' written from its callers in this part; envelopes are loaded through the provider.
Namespace UserInterface.Signing

    ''' <summary>Where a search of the envelope explorer comes from.</summary>
    Public Enum SourceOfFilter
        Filter
        QuickSearch
    End Enum

    ''' <summary>
    ''' The search the envelope explorer runs: a filter view query, or a quick search text.
    ''' </summary>
    Public Class EnvelopeExplorerRefreshArgs
        Inherits EventArgs

        Public Sub New(searchQuery As Fundamentals.Model.Signing.SearchQuery, quickSearchText As String, source As SourceOfFilter)
            Me.SearchQuery = searchQuery
            Me.QuickSearchText = quickSearchText
            Me.Source = source
        End Sub

        Public ReadOnly Property SearchQuery As Fundamentals.Model.Signing.SearchQuery
        Public ReadOnly Property QuickSearchText As String
        Public ReadOnly Property Source As SourceOfFilter
    End Class

    ''' <summary>
    ''' The envelope now selected in the envelope explorer.
    ''' </summary>
    Public Class EnvelopeExplorerSelectionChangedArgs
        Inherits EventArgs

        Public Sub New(envelope As Fundamentals.Model.Signing.Envelope)
            Me.Envelope = envelope
        End Sub

        Public ReadOnly Property Envelope As Fundamentals.Model.Signing.Envelope
    End Class

    ''' <summary>
    ''' The quick search bar of the envelope explorer.
    ''' </summary>
    Public Class EnvelopeSearchFilter
        Inherits UserControl

        ''' <summary>Raised when Enter is pressed in the search box.</summary>
        Public Event SearchRequested As EventHandler

        Public ReadOnly QuickSearchTextBoxX As New DevComponents.DotNetBar.Controls.TextBoxX() With {.Dock = DockStyle.Fill}

        Public Sub New()
            Height = 24
            Controls.Add(QuickSearchTextBoxX)
            AddHandler QuickSearchTextBoxX.KeyDown, Sub(sender As Object, e As KeyEventArgs)
                                                        If e.KeyCode = Keys.Enter Then RaiseEvent SearchRequested(Me, EventArgs.Empty)
                                                    End Sub
        End Sub
    End Class

    ''' <summary>
    ''' Lists the envelopes found by the signing filter view or by the quick search.
    ''' </summary>
    Public Class EnvelopeExplorer
        Inherits BaseClasses.ItemGridExplorer(Of Fundamentals.Model.Signing.Envelope)

        ''' <summary>How far the first loading of the list has come.</summary>
        Public Enum StatusOfUpdating
            NotStarted
            InProgress
            Complete
        End Enum

        Public Event GridSelectionChanged(sender As Object, e As EnvelopeExplorerSelectionChangedArgs)
        ''' <summary>Raised after a quick search changed the list.</summary>
        Public Event EnvelopeSearchFilterOnUpdateRequest()

        Public ReadOnly EnvelopeSearchFilter1 As New EnvelopeSearchFilter() With {.Dock = DockStyle.Top}

        Public Sub New()
            AddColumn("MainDocumentTitle", "@General_Title", True)
            AddColumn("MainDocumentParentFileTitle", "@General_File")
            AddColumn("CreatedByName", "@General_CreatedBy")
            AddColumn("Created", "@General_Created")
            AddColumn("Status", "@General_Status")
            Controls.Add(EnvelopeSearchFilter1)
            AddHandler EnvelopeSearchFilter1.SearchRequested, Sub(sender As Object, e As EventArgs)
                                                                  RefreshList(New EnvelopeExplorerRefreshArgs(Nothing, EnvelopeSearchFilter1.QuickSearchTextBoxX.Text, SourceOfFilter.QuickSearch))
                                                                  RaiseEvent EnvelopeSearchFilterOnUpdateRequest()
                                                              End Sub
        End Sub

        Public Property CurrentStatusOfUpdating As StatusOfUpdating = StatusOfUpdating.NotStarted

        ''' <summary>True until the list has been loaded once.</summary>
        Public ReadOnly Property IsFirstShowing As Boolean
            Get
                Return CurrentStatusOfUpdating = StatusOfUpdating.NotStarted
            End Get
        End Property

        ''' <summary>Empties the list.</summary>
        Public Sub ClearPrimaryPanel()
            SetItems(Nothing)
        End Sub

        ''' <summary>Runs the search of args and lists the envelopes found.</summary>
        Public Sub RefreshList(args As EnvelopeExplorerRefreshArgs)
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing OrElse args Is Nothing Then Return
            CurrentStatusOfUpdating = StatusOfUpdating.InProgress
            If args.Source = SourceOfFilter.QuickSearch OrElse args.SearchQuery Is Nothing Then
                SetItems(Fundamentals.Model.Signing.Envelope.LoadBySimpleSearch(provider, If(args.QuickSearchText, String.Empty)))
            Else
                SetItems(Fundamentals.Model.Signing.Envelope.LoadBySearchQuery(provider, args.SearchQuery))
            End If
            CurrentStatusOfUpdating = StatusOfUpdating.Complete
        End Sub

        ''' <summary>The selected envelope; selectedRow is given a row that holds it.</summary>
        Public Function GetSelectedEnvelope(ByRef selectedRow As DevComponents.DotNetBar.SuperGrid.GridRow) As Fundamentals.Model.Signing.Envelope
            Dim envelope As Fundamentals.Model.Signing.Envelope = SelectedItem
            selectedRow = If(envelope Is Nothing, Nothing, New DevComponents.DotNetBar.SuperGrid.GridRow() With {.Tag = envelope})
            Return envelope
        End Function

        Protected Overrides Sub OnGridSelectionChanged()
            RaiseEvent GridSelectionChanged(Me, If(SelectedItem Is Nothing, Nothing, New EnvelopeExplorerSelectionChangedArgs(SelectedItem)))
        End Sub
    End Class

End Namespace
