' Adapts the shared explorer-items base class to this namespace's Provider type. It adds a typed
' view of the base class's provider and overrides loading by parent.
Namespace Model.Providers.Database.Explorers
  Public Class ExplorerItems
    Inherits Providers.Explorers.ExplorerItems

    ''' <summary>
    ''' The provider is passed only to the base constructor, and this class keeps no copy of its
    ''' own.
    ''' </summary>
    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Private ReadOnly Property DatabaseProvider As Provider
      Get

        ' CType throws InvalidCastException if the base Provider is not of this namespace's
        ' Provider type, and yields Nothing when it is Nothing.
        Return CType(Provider, Provider)

      End Get
    End Property

    ''' <summary>
    ''' Always returns Nothing, whatever arguments are passed. Callers of this provider must treat
    ''' Nothing as "no items".
    ''' </summary>
    Public Overrides Function LoadByParent(parentId As Integer, parentType As Enums.NodeType, documentViewId As Integer, fileViewId As Integer, nextNodeId As Integer, nextNodeType As Enums.NodeType, isOffline As Boolean, logAction As Boolean, loadOnlyPublishedTemplates As Boolean, isOpenedFromFavouriteTab As Boolean, isRootForOfflineFolder As Boolean, shortCutId As Integer, explorerViewId As Integer, dateFormat As String, timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer) As Model.Explorers.ExplorerItems
      Return Nothing
    End Function

  End Class
End Namespace
