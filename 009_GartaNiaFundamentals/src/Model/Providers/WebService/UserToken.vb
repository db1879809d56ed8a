' Asks the web service for a user id by running UserTokenGetUserId with an empty request through
' the base class's Provider. A null reply becomes 0, because Nothing is 0 for Integer, and any
' other text goes through CInt, which throws on non-numeric text.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService
Public NotInheritable Class UserToken
    Inherits Fundamentals.Model.Providers.UserToken

    Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return Me.Provider
        End Get
    End Property

    Public Overrides Function GetUserId() As Integer
        Dim Request = New Provider.Request
        Dim Response = WebServiceProvider.Execute(Enums.Job.UserTokenGetUserId, Request)

        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return CInt(Response.ToString)
        End If
    End Function

End Class
End Namespace
