' The label look-up as the client's forms call it through the namespace (Client.GetLabel).
''' <summary>The labels of the client, reachable as GartaNia.Client.GetLabel.</summary>
Public Module LabelFunctions
    Public Function GetLabel(ByVal [alias] As String) As String
        Return Label.GetLabel([alias])
    End Function

    Public Function GetLabel(ByVal [alias] As String, ByVal ParamArray args() As String) As String
        Return Label.GetLabel([alias], args)
    End Function
End Module
