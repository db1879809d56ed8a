' Runs an email merge through the provider. The email is serialized to XML and sent with the
' PerformEmailMerge job, and the reply is parsed into a new Email tied to this provider.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Email
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService.Email
Public Class Email
    Inherits GartaNia.Fundamentals.Model.Providers.Email.Email

    Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return Provider
        End Get
    End Property

    Public Overrides Function PerformMerge(ByVal email As Model.Email.Email) As Model.Email.Email
        Dim request As New Provider.Request
        request.Parameters.Add("email", email.ToXmlString)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.PerformEmailMerge, request)
        ' A null reply returns the very email instance that was passed in, rather than Nothing.
        If response.ServerReturnedNull Then
            Return email
        Else
            Return Model.Email.Email.FromXml(Provider, response.ToXmlElement)
        End If
    End Function
End Class
End Namespace
