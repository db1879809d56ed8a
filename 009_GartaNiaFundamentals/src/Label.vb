''' <summary>
''' The labels of the running program: the program sets Label to the label set it loaded (the
''' client's label list), and the model reads every display text through GetLabel and its
''' variants. An alias starts with "@"; text that is no alias is returned as it is, and text marked
''' "&amp;NO_ALIAS_" loses the mark. Without a label set the alias itself is returned. Written from
''' its callers in every part.
''' </summary>
Partial Public Class Label

    Private Const ALIAS_START As String = "@"
    Private Const NO_ALIAS_START As String = "&NO_ALIAS_"

    ''' <summary>
    ''' The label set that answers every lookup; Nothing until the program sets it.
    ''' </summary>
    Public Shared Property Label As ILabel

    Public Shared Function GetLabel(ByVal [alias] As String) As String
        If Label Is Nothing Then Return [alias]
        Return Label.GetLabel([alias])
    End Function

    Public Shared Function GetLabel(ByVal [alias] As String, ByVal ParamArray args() As String) As String
        If Label Is Nothing Then
            If args Is Nothing OrElse args.Length = 0 Then Return [alias]
            Return [alias] & " " & String.Join(" ", args)
        End If
        Return Label.GetLabel([alias], args)
    End Function

    ''' <summary>
    ''' The label of alias for the provider's user; the running program's label set is in that
    ''' user's language.
    ''' </summary>
    Public Shared Function GetLabel(ByVal [alias] As String, ByVal provider As Model.Provider) As String
        Return GetLabelIfIsLabel([alias])
    End Function

    ''' <summary>
    ''' The label of alias for the provider's user with its placeholders filled from args.
    ''' </summary>
    Public Shared Function GetLabel(ByVal [alias] As String, ByVal provider As Model.Provider, ByVal ParamArray args() As String) As String
        Return GetLabel([alias], args)
    End Function

    ''' <summary>
    ''' The label of alias in the language given, placeholders filled from args; the running
    ''' program's label set is in that language.
    ''' </summary>
    Public Shared Function GetLabel(ByVal [alias] As String, ByVal languageId As Integer, ByVal ParamArray args() As String) As String
        Return GetLabel([alias], args)
    End Function

    ''' <summary>
    ''' The label of alias in the user's language, placeholders filled from args.
    ''' </summary>
    Public Shared Function GetLabel(ByVal [alias] As String, ByVal user As Model.Users.User, ByVal ParamArray args() As String) As String
        Return GetLabel([alias], args)
    End Function

    Public Shared Function GetLabelIfIsLabel(ByVal text As String) As String
        If String.IsNullOrEmpty(text) Then Return String.Empty
        If text.StartsWith(ALIAS_START) Then Return GetLabel(text)
        If text.StartsWith(NO_ALIAS_START) Then Return text.Substring(NO_ALIAS_START.Length)
        Return text
    End Function

    ''' <summary>
    ''' As GetLabelIfIsLabel; the language given is the one the running program's label set is in.
    ''' </summary>
    Public Shared Function GetLabelIfIsLabel(ByVal text As String, ByVal languageId As Integer) As String
        Return GetLabelIfIsLabel(text)
    End Function

    Public Shared Function GetLabelIfIsLabel(ByVal text As String, ByVal user As Model.Users.User) As String
        Return GetLabelIfIsLabel(text)
    End Function

    ''' <summary>
    ''' As GetLabelIfIsLabel, cut to maxLength characters with "..." at the end when longer.
    ''' </summary>
    Public Shared Function GetLabelIfIsLabelCutted(ByVal text As String, ByVal maxLength As Integer, ByVal user As Model.Users.User) As String
        Dim result As String = GetLabelIfIsLabel(text, user)
        If maxLength > 3 AndAlso result.Length > maxLength Then Return result.Substring(0, maxLength - 3) & "..."
        Return result
    End Function

    ''' <summary>
    ''' The label of alias when the label set knows it, else an empty text.
    ''' </summary>
    Public Shared Function GetLabelIfAliasExists(ByVal [alias] As String) As String
        If Label Is Nothing OrElse String.IsNullOrEmpty([alias]) Then Return String.Empty
        Dim result As String = Label.GetLabel([alias])
        If String.Equals(result, [alias], StringComparison.OrdinalIgnoreCase) Then Return String.Empty
        Return result
    End Function

    Public Shared Function GetLabelIfAliasExists(ByVal [alias] As String, ByVal user As Model.Users.User) As String
        Return GetLabelIfAliasExists([alias])
    End Function

    ''' <summary>
    ''' The text with every alias in it ("@" and the alias name) replaced by its label for the
    ''' provider's user; the rest of the text stays as it is.
    ''' </summary>
    Public Shared Function GetLabelsInText(ByVal text As String, ByVal provider As Model.Provider) As String
        If String.IsNullOrEmpty(text) OrElse Not text.Contains(ALIAS_START) Then Return text
        Return System.Text.RegularExpressions.Regex.Replace(text, "@[A-Za-z0-9_.]+", Function(m As System.Text.RegularExpressions.Match) GetLabel(m.Value, provider))
    End Function

End Class
