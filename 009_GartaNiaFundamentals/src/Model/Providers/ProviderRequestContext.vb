Namespace Model.Providers
''' <summary>
''' Holds per-request flags for providers. It has only shared members and is never instantiated.
''' </summary>
Public NotInheritable Class ProviderRequestContext

#Region "Constructors"

    Private Sub New()
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' AsyncLocal keeps the flag per async flow, so concurrent requests don't see each other's
    ''' value. An unset value reads as False.
    ''' </summary>
    Private Shared ReadOnly _avoidPreload As New System.Threading.AsyncLocal(Of Boolean?)()

    ''' <summary>
    ''' Properties that normally would be preloaded dont load now if set.
    ''' </summary>
    Public Shared Property AvoidPreloadingLazyProperties As Boolean
        Get
            Dim data = _avoidPreload.Value
            Return data.HasValue AndAlso data.Value
        End Get
        Set(value As Boolean)
            _avoidPreload.Value = value
        End Set
    End Property

#End Region

End Class
End Namespace
