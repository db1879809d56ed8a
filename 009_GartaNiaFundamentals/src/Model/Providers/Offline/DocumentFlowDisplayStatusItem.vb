' Offline provider for document flow display status items; adds nothing beyond the base
' constructor.
Namespace Model.Providers.Offline

    Public Class DocumentFlowDisplayStatusItem
        Inherits Providers.DocumentFlowDisplayStatusItem
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

    End Class
End Namespace
