' Implements user-information lookups by sending jobs to a web service through the Provider held
' by the base class and turning the replies into UserInformation objects. Each method builds a
' fresh Provider.Request, adds named parameters and calls Execute with a Job value. It then checks
' ServerReturnedNull before it reads the reply text or XML. The two-argument LoadById builds on
' the one-argument overload and falls back to an object built locally when the service has
' nothing.
Imports Microsoft.VisualBasic
Imports Cpr.Integration.Properties
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Providers.Users
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService
Public Class UserInformation
    Inherits Fundamentals.Model.Providers.Users.UserInformation

    Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Returns the provider given to the constructor, which each web-service method here uses to
    ''' run its job.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return Me.Provider
        End Get
    End Property

    Public Overrides Function LoadUserId() As Integer
        Dim Request = New Provider.Request
        Dim Response = WebServiceProvider.Execute(Enums.Job.UserInformationLoadUserId, Request)

        ' Nothing is 0 for an Integer return, so a null reply and unparsable text such as "abc"
        ' both come back as 0, while "17" gives 17.
        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Dim Id As Integer
            If Int32.TryParse(Response.ToString(), Id) Then
                Return Id
            Else
                Return Nothing
            End If
        End If
    End Function

    Public Overrides Function LoadById(UserId As Integer) As Fundamentals.Model.Users.UserInformation
        Dim Request = New Provider.Request
        Request.Parameters.Add("userId", UserId)
        Dim Response = WebServiceProvider.Execute(Enums.Job.UserInformationLoadById, Request)

        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return Fundamentals.Model.Users.UserInformation.FromXml(Provider, Response.ToXmlElement)
        End If
    End Function

    ''' <summary>
    ''' When the service returns null for userId 5, a new object is built from 5 and the supplied
    ''' displayName, so this overload hands back a non-null object in that case.
    ''' </summary>
    Public Overrides Function LoadById(userId As Integer, displayName As String) As Fundamentals.Model.Users.UserInformation
        Dim userInformation As Fundamentals.Model.Users.UserInformation = Me.LoadById(userId)
        If userInformation Is Nothing Then
            Return New Fundamentals.Model.Users.UserInformation(Provider, userId, displayName)
        Else
            Return userInformation
        End If
    End Function

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.Users.UserInformation)
        Throw New Exception("Not implemented method")
    End Function
End Class
End Namespace
