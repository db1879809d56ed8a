''' <summary>
''' Declares label lookup by alias: a plain lookup, lookups with ParamArray string arguments or a
''' parseParams flag, and GetLabelIfIsLabel.
''' </summary>
Public Interface ILabel
    Function GetLabel(ByVal [Alias] As String) As String
    Function GetLabel(ByVal [Alias] As String, ByVal ParamArray args() As String) As String
    Function GetLabelIfIsLabel(ByVal [Alias] As String) As String
    Function GetLabel(ByVal [Alias] As String, ByVal parseParams As Boolean, ByVal ParamArray args() As String) As String
End Interface
