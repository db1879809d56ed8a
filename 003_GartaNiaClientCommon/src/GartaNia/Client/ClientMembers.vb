' Members of the client's shared classes that the client's (008) start and main window use,
' written from those callers: only the members they use.

Namespace Global.GartaNia.Client
    Partial Public Class LoginForm
        ''' <summary>The external sign-in (Entra ID) the user logged on with; Nothing for the GartaNia login.</summary>
        Public Property EntraIDProvider As Object
    End Class

    Partial Public Class Label
        ''' <summary>The label of alias; defaultText when the label set has none for it.</summary>
        Public Shared Function GetLabelWithDefaultText(ByVal [alias] As String, ByVal defaultText As String) As String
            Dim text As String = Global.GartaNia.Fundamentals.Label.GetLabelIfAliasExists([alias])
            Return If(String.IsNullOrEmpty(text) OrElse text = [alias], defaultText, text)
        End Function

        ''' <summary>Loads the label set anew (in the language the settings now give) and makes it the program's labels.</summary>
        Public Shared Sub ReloadLabels()
            LoadLabels("")
            Global.GartaNia.Fundamentals.Label.Label = LabelClient
        End Sub
    End Class

    Namespace Forms
        Partial Public Class ExceptionMessage
            ''' <summary>The user the client ran for when the error occurred (shown with the details).</summary>
            Public Property CurrentUser As Global.GartaNia.Fundamentals.Model.Users.User
        End Class
    End Namespace
End Namespace
