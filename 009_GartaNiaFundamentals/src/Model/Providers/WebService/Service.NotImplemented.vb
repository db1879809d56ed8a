Namespace Model.Providers.WebService
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class Service

        Public Overrides Sub Save(service As GartaNia.Fundamentals.Model.Diagnostics.Service)
            Throw New NotImplementedException("Save is not implemented in WebServiceProvider")
        End Sub

        Public Overrides Function LoadAll() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Diagnostics.Service)
            Throw New NotImplementedException("LoadAll is not implemented in WebServiceProvider")
        End Function

        Public Overrides Sub Delete(service As GartaNia.Fundamentals.Model.Diagnostics.Service)
            Throw New NotImplementedException("Delete is not implemented in WebServiceProvider")
        End Sub

        Public Overrides Sub TrackActivity(service As GartaNia.Fundamentals.Model.Diagnostics.Service)
            Throw New NotImplementedException("TrackActivity is not implemented in WebServiceProvider")
        End Sub

        Public Overrides Function LoadByNameAndHost(serviceName As String, host As String) As GartaNia.Fundamentals.Model.Diagnostics.Service
            Throw New NotImplementedException("LoadByNameAndHost is not implemented in WebServiceProvider")
        End Function

    End Class
End Namespace
