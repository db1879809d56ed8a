Namespace Model
    Partial Public Class Document

        ''' <summary>The document's node of the tree (as File and FileFolder give theirs).</summary>
        Public Overrides Function ToNodeBase() As Nodes.NodeBase
            Return Nodes.Document.Create(Me)
        End Function

        ''' <summary>
        ''' Whether the current user owns the document's agenda item (the same rule as
        ''' HierarchyItems' Document.IsOwnAgendaItem: the item's responsible, else the creator).
        ''' </summary>
        Public ReadOnly Property IsOwnAgendaItem As Boolean
            Get
                Return IsDocumentOwnAgendaItem(Me.AgendaItem, CreatedBy, Me.Provider)
            End Get
        End Property

        ''' <summary>
        ''' A document in the daily mail folder (id 84) that is not yet journalized into a file, by
        ''' the same rule as Nodes.Document.IsNotJournalizedDailyMailDocument.
        ''' </summary>
        Public ReadOnly Property IsNotJournalizedDailyMailDocument As Boolean
            Get
                If FileId > 0 Then Return False
                Return ParentType = Enums.NodeType.DailyMailFolder AndAlso ParentId = Enums.VirtualNodeType.DailyMailRoot
            End Get
        End Property

        ''' <summary>DocumentDirection as its number (the index the direction combo box shows).</summary>
        Public Property DocumentDirectionInt As Integer
            Get
                Return CInt(DocumentDirection)
            End Get
            Set(value As Integer)
                DocumentDirection = CType(value, Enums.DocumentDirection)
            End Set
        End Property

        ''' <summary>Locked itself or lying in a locked file (as NodeBase.LockedOrParentFileLocked for a document).</summary>
        Public ReadOnly Property LockedOrParentFileIsLocked As Boolean
            Get
                Return Locked OrElse ParentFileIsLocked
            End Get
        End Property


        ''' <summary>
        ''' The agenda item; with loadIfNotLoaded it is loaded by AgendaItemId on first read.
        ''' </summary>
        Public Property AgendaItem(ByVal loadIfNotLoaded As Boolean) As Agenda.AgendaItem
            Get
                If _AgendaItem Is Nothing AndAlso loadIfNotLoaded AndAlso AgendaItemId > 0 AndAlso Provider IsNot Nothing Then
                    _AgendaItem = Agenda.AgendaItem.LoadById(Provider, AgendaItemId)
                End If
                Return _AgendaItem
            End Get
            Set(value As Agenda.AgendaItem)
                _AgendaItem = value
            End Set
        End Property
    End Class
End Namespace
