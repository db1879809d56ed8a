Namespace Model.Alert
    Partial Public MustInherit Class Alert

        ''' <summary>
        ''' The internal signer a signing alert is for; the database provider sets it when it loads
        ''' signing alerts with their signers.
        ''' </summary>
        Public Property Signer As Model.Signing.Signer


        ''' <summary>The number of new alerts of the provider's current user.</summary>
        Public Shared Function GetNewAlertsCount(ByVal provider As Provider) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Alert.GetNewAlertsCount()
        End Function
    End Class
End Namespace
