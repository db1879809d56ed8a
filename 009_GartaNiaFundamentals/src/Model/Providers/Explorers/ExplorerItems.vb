' Abstract provider for Model.Explorers.ExplorerItems with a single loading operation,
' LoadByParent, plus XML construction through the model type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Explorers
Namespace Model.Providers.Explorers
    Public MustInherit Class ExplorerItems
        Inherits ProviderBase(Of Model.Explorers.ExplorerItems)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' The trailing underscore continues the declaration onto the next line. Overrides must
        ''' repeat all 17 parameters in this order, and the result is one ExplorerItems object
        ''' rather than a list.
        ''' </summary>
        Public MustOverride Function LoadByParent(parentId As Integer, parentType As NodeType, documentViewId As Integer, fileViewId As Integer, nextNodeId As Integer, nextNodeType As NodeType, isOffline As Boolean, logAction As Boolean, loadOnlyPublishedTemplates As Boolean, isOpenedFromFavouriteTab As Boolean, isRootForOfflineFolder As Boolean, shortCutId As Integer, explorerViewId As Integer, dateFormat As String, timeFormat As String, _
                                            localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer) As Model.Explorers.ExplorerItems
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.Explorers.ExplorerItems
            Return Model.Explorers.ExplorerItems.FromXml(Me.Provider, currentElement)
        End Function

    End Class
End Namespace
