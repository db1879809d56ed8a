Namespace Model.Providers.Database
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class Workflow

        Public Overrides Function Start(workflowId As Integer, recordId As Integer, tableId As GartaNia.Fundamentals.Enums.TableId, customData As String, partList As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part), userId As Integer) As Integer
            Throw New NotImplementedException("Start is not implemented in DatabaseProvider")
        End Function

    End Class
End Namespace
