' The log window opened on one node or explorer item (GartaNia.Explorer.vb, Ctrl+L): the log of that
' record; 008E's Logs.Log holds the window itself.

Namespace UserInterface.Logs
    Partial Public Class Log
        ''' <summary>The log of the record the node stands for.</summary>
        Public Sub New(node As Fundamentals.Model.Nodes.NodeBase)
            MyBase.New("@General_Log", Function(p) LoadRecordLog(p, node.NodeType, node.Id))
        End Sub

        ''' <summary>The log of the record the explorer item stands for.</summary>
        Public Sub New(item As OU.OUItem)
            MyBase.New("@General_Log", Function(p) LoadRecordLog(p, item.NodeType, item.Id))
        End Sub

        ''' <summary>The action type the log's filter starts with (110: all actions).</summary>
        Public Property InitialActionType As Integer

        Private Shared Function LoadRecordLog(provider As Fundamentals.Model.Provider, nodeType As Fundamentals.Enums.NodeType, id As Integer) As IEnumerable
            Dim query As Fundamentals.Model.Log.SearchQuery = Fundamentals.Model.Log.SearchQuery.Create(provider)
            query.TableId = Fundamentals.Enums.Convert.NodeTypeToTableId(nodeType)
            query.RecordId = id
            Return Fundamentals.Model.Log.LogEntry.LoadLog(provider, query)
        End Function
    End Class
End Namespace
