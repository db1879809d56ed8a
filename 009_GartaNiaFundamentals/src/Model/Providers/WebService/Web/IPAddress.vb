' Reads and updates per-address login state through the web service. LoadAll returns the whole
' address list parsed from the reply's XML text, or Nothing on a null reply. SetLoginState sends
' an address with its blocked flag and attempt count and does not read the reply. Delete and Save
' throw NotImplementedException, so this provider only supports listing addresses and updating
' their state.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.Web
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService.Web
Public Class IPAddress
    Inherits Fundamentals.Model.Providers.Web.IPAddress

    Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return Me.Provider
        End Get
    End Property

    Public Overrides Sub Delete(address As String)
        Throw New NotImplementedException
    End Sub

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.Web.IPAddress)
        Dim Request = New Provider.Request
        Dim Response = WebServiceProvider.Execute(Enums.Job.IpAddressLoadAll, Request)

        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return GartaNiaObjectList(Of Fundamentals.Model.Web.IPAddress).FromXmlString(Provider.IPAddress, Response.ToString)
        End If
    End Function

    ''' <summary>
    ''' The three values travel as separate parameters, and the Boolean is added as it is, not
    ''' converted to a number.
    ''' </summary>
    Public Overrides Sub SetLoginState(iPAddress As String, blocked As Boolean, attempts As Integer)
        Dim Request = New Provider.Request
        Request.Parameters.Add("iPAddress", iPAddress)
        Request.Parameters.Add("blocked", blocked)
        Request.Parameters.Add("attempts", attempts)
        WebServiceProvider.Execute(Enums.Job.IpAddressSetLoginState, Request)
    End Sub

    Public Overrides Function Save(iPAddress As Fundamentals.Model.Web.IPAddress) As Integer
        Throw New NotImplementedException
    End Function

End Class
End Namespace
