' Routes every cell-formatting-rule operation to SharedOnlineProvider and keeps no offline copy of
' these rules. Each of the four overrides passes its arguments on unchanged when an online
' provider is set. Otherwise it throws NotImplementedException. Nothing is cached here, so loaded
' lists and saved ids come straight from the online side.
Imports GartaNia.Fundamentals.Enums


Namespace Model.Providers.Offline
    Public Class ExplorerCellFormattingRule
        Inherits GartaNia.Fundamentals.Model.Providers.Explorers.ExplorerCellFormattingRule

        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property OfflineProvider As Provider
            Get
                ' DirectCast throws InvalidCastException if the base Provider is not the offline
                ' Provider type, where TryCast would have returned Nothing.
                Return DirectCast(Me.Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Returns the id the online provider assigns. Without an online provider the rule is
        ''' stored nowhere and the call fails.
        ''' </summary>
        Public Overrides Function Save(explorerCellFormattingRule As Model.Explorers.ExplorerCellFormattingRule) As Integer
            If Not Me.SharedOnlineProvider Is Nothing Then
                Return Me.SharedOnlineProvider.ExplorerCellFormattingRule.Save(explorerCellFormattingRule)
            End If

            Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
        End Function

        Public Overrides Function LoadByExplorerColumnDescriptorId(explorerColumnDescriptorId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerCellFormattingRule)
            If Not Me.SharedOnlineProvider Is Nothing Then
                Return Me.SharedOnlineProvider.ExplorerCellFormattingRule.LoadByExplorerColumnDescriptorId(explorerColumnDescriptorId)
            End If

            Throw New NotImplementedException("Offline provider shouldn't call LoadByExplorerColumnDescriptorId method for this object type")
        End Function

        Public Overrides Function LoadByParent(parentId As Integer, parentType As Enums.NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerCellFormattingRule)
            If Not Me.SharedOnlineProvider Is Nothing Then
                Return Me.SharedOnlineProvider.ExplorerCellFormattingRule.LoadByParent(parentId, parentType)
            End If

            Throw New NotImplementedException("Offline provider shouldn't call LoadByParent method for this object type")
        End Function

        ''' <summary>
        ''' Delete returns nothing, so the forward and the throw sit in an If/Else instead of using
        ''' an early Return.
        ''' </summary>
        Public Overrides Sub Delete(explorerCellFormattingRuleId As Integer)
            If Not Me.SharedOnlineProvider Is Nothing Then
                Me.SharedOnlineProvider.ExplorerCellFormattingRule.Delete(explorerCellFormattingRuleId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If
        End Sub

    End Class
End Namespace
