' A label with arguments when its alias exists, as the client's start (008 My/MyApplication.Designer.vb) asks for it.

Partial Public Class Label
    ''' <summary>As GetLabelIfAliasExists(alias), with {0}, {1} ... replaced by args.</summary>
    Public Shared Function GetLabelIfAliasExists(ByVal [alias] As String, ByVal ParamArray args() As String) As String
        Dim text As String = GetLabelIfAliasExists([alias])
        If String.IsNullOrEmpty(text) OrElse args Is Nothing OrElse args.Length = 0 Then Return text
        Return String.Format(text, args)
    End Function
End Class
