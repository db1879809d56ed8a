Namespace Model.Providers.WebService
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class Icon

        Public Overrides Function GetLastEditedDate() As Double
            Throw New NotImplementedException("GetLastEditedDate is not implemented in WebServiceProvider")
        End Function

        Public Overrides Sub UpdateOffline(iconList As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Icon.Icon), updateDate As Double)
            Throw New NotImplementedException("UpdateOffline is not implemented in WebServiceProvider")
        End Sub

    End Class
End Namespace
