' Called by the workflow studio (007) before it shows a text that needs the label set.
Partial Public Class Label

    ''' <summary>True once the program has put its loaded label set into Label.</summary>
    Public Shared Function LabelsAreLoaded() As Boolean
        Return Label IsNot Nothing
    End Function

End Class
