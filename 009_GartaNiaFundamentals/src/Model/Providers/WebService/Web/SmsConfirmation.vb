' Stores, finds and removes SMS confirmation records by running web-service jobs through the base
' class's Provider. Lookups send a user id or an account together with a PIN code, and turn a
' non-null reply into one SmsConfirmation built from its XML element. LoadAll parses the reply's
' XML text into a list. Save serialises the whole record with ToXmlString into a single parameter,
' and Delete sends the user id and account without reading the reply.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.Web
Imports GartaNia.Fundamentals.Model.Providers.WebService
Namespace Model.Providers.WebService.Web
Public Class SmsConfirmation
    Inherits Fundamentals.Model.Providers.Web.SmsConfirmation

    Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return Me.Provider
        End Get
    End Property

    Public Overrides Function LoadByPin(userId As Integer, pinCode As String) As Fundamentals.Model.Web.SmsConfirmation
        Dim Request = New Provider.Request
        Request.Parameters.Add("userId", userId)
        Request.Parameters.Add("pinCode", pinCode)
        Dim Response = WebServiceProvider.Execute(Enums.Job.SmsConfirmationLoadByPin, Request)

        ' Nothing tells the caller that the service had no record to return; otherwise FromXml
        ' builds the object from the reply's XML element.
        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return Fundamentals.Model.Web.SmsConfirmation.FromXml(Provider, Response.ToXmlElement)
        End If
    End Function

    Public Overrides Sub Delete(userId As Integer, account As String)
        Dim Request = New Provider.Request
        Request.Parameters.Add("userId", userId)
        Request.Parameters.Add("account", account)
        WebServiceProvider.Execute(Enums.Job.SmsConfirmationDelete, Request)
    End Sub

    Public Overrides Function Save(smsConfirmation As Fundamentals.Model.Web.SmsConfirmation) As Integer
        Dim Request = New Provider.Request
        ' The record travels as one XML string. The reply text, such as "8", is converted
        ' implicitly to Integer, and non-numeric text throws InvalidCastException.
        Request.Parameters.Add("smsConfirmation", smsConfirmation.ToXmlString)
        Return WebServiceProvider.Execute(Enums.Job.SmsConfirmationSave, Request).ToString
    End Function

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.Web.SmsConfirmation)
        Dim Request = New Provider.Request
        Dim Response = WebServiceProvider.Execute(Enums.Job.SmsConfirmationLoadAll, Request)
        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return GartaNiaObjectList(Of Fundamentals.Model.Web.SmsConfirmation).FromXmlString(Provider.SmsConfirmation, Response.ToString)
        End If
    End Function

    ''' <summary>
    ''' Unlike LoadByPin, this looks up by account instead of user id, sending "account" and
    ''' "pinCode".
    ''' </summary>
    Public Overrides Function LoadByPinAndAccount(account As String, pinCode As String) As Fundamentals.Model.Web.SmsConfirmation
        Dim Request = New Provider.Request
        Request.Parameters.Add("account", account)
        Request.Parameters.Add("pinCode", pinCode)
        Dim Response = WebServiceProvider.Execute(Enums.Job.SmsConfirmationLoadByPinAndAccount, Request)

        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return Fundamentals.Model.Web.SmsConfirmation.FromXml(Provider, Response.ToXmlElement)
        End If
    End Function
End Class
End Namespace
