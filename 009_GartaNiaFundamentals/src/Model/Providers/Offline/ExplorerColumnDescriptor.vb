' Handles explorer column descriptors in offline mode without a local store. Name checks, saves,
' loads and deletes go to SharedOnlineProvider.ExplorerColumnDescriptor with their arguments
' unchanged, including the delete of every descriptor belonging to one view. When no online
' provider is attached, each of the five overrides throws NotImplementedException, so an
' offline-only session cannot work with column descriptors through this class.
Namespace Model.Providers.Offline
    Public Class ExplorerColumnDescriptor
        Inherits GartaNia.Fundamentals.Model.Providers.Explorers.ExplorerColumnDescriptor

        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property OfflineProvider As Provider
            Get
                ' DirectCast fails with InvalidCastException when the owning provider is not the
                ' offline Provider type.
                Return DirectCast(Me.Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' The boolean answer comes entirely from the online provider; nothing here validates the
        ''' name or the id.
        ''' </summary>
        Public Overrides Function CheckName(explorerColumnDescriptorId As Integer, name As String) As Boolean
            If Not Me.SharedOnlineProvider Is Nothing Then
                Return Me.SharedOnlineProvider.ExplorerColumnDescriptor.CheckName(explorerColumnDescriptorId, name)
            End If

            Throw New NotImplementedException("Offline provider shouldn't call CheckName method for this object type")
        End Function

        Public Overrides Sub Delete(explorerColumnDescriptorId As Integer)
            If Not Me.SharedOnlineProvider Is Nothing Then
                Me.SharedOnlineProvider.ExplorerColumnDescriptor.Delete(explorerColumnDescriptorId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Forwarded as one bulk call keyed by the view id; no descriptors are enumerated or
        ''' deleted one by one here.
        ''' </summary>
        Public Overrides Sub DeleteByExplorerViewId(explorerViewId As Integer)
            If Not Me.SharedOnlineProvider Is Nothing Then
                Me.SharedOnlineProvider.ExplorerColumnDescriptor.DeleteByExplorerViewId(explorerViewId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call DeleteByExplorerViewId method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Returns the online list as is. Without an online provider there is no offline file to
        ''' fall back to, so the call throws.
        ''' </summary>
        Public Overrides Function LoadByExplorerViewId(viewId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
            If Not Me.SharedOnlineProvider Is Nothing Then
                Return Me.SharedOnlineProvider.ExplorerColumnDescriptor.LoadByExplorerViewId(viewId)
            End If

            Throw New NotImplementedException("Offline provider shouldn't call LoadByExplorerViewId method for this object type")
        End Function

        Public Overrides Function Save(explorerColumnDescriptor As Model.Explorers.ExplorerColumnDescriptor) As Integer
            If Not Me.SharedOnlineProvider Is Nothing Then
                Return Me.SharedOnlineProvider.ExplorerColumnDescriptor.Save(explorerColumnDescriptor)
            End If

            Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
        End Function

    End Class
End Namespace
