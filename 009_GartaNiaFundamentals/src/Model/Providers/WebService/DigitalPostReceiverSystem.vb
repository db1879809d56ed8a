' Manages digital post receiver systems through the web service: listing, loading by id, saving,
' deleting and checking a name. Each method builds a Request with named parameters, runs one job
' on the provider and converts the reply. Lists go through FromXmlString, single systems through
' FromXml, numbers through CInt and flags through CBool. Whole systems travel as XML from
' ToXmlString, and a null reply is turned into Nothing before any conversion.
Imports GartaNia.Fundamentals.Model.DigitalPost

Namespace Model.Providers.WebService
Public Class DigitalPostReceiverSystem
    Inherits Providers.DigitalPostReceiverSystem

    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As WebService.Provider
        Get
            Return DirectCast(Provider, Provider)
        End Get
    End Property

    Public Overrides Function LoadAll(ByVal checkPermissions As Boolean) As GartaNiaObjectList(Of Model.DigitalPost.DigitalPostReceiverSystem)

        Dim request As Provider.Request = New Provider.Request
        ' checkPermissions is used here only as a request parameter; nothing in this method
        ' filters the result locally.
        request.Parameters.Add("checkPermissions", checkPermissions)
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Load_DigitalPostReceiverSystems_10717001, request)

        If response.ServerReturnedNull = True Then
            Return Nothing
        Else
            Dim digitalPostReceiverSystems As GartaNiaObjectList(Of Model.DigitalPost.DigitalPostReceiverSystem) = New GartaNiaObjectList(Of Model.DigitalPost.DigitalPostReceiverSystem)
            Return GartaNiaObjectList(Of Model.DigitalPost.DigitalPostReceiverSystem).FromXmlString(Provider.DigitalPostReceiverSystem, response.ToString)
        End If

    End Function

    Public Overrides Function Save(ByVal DigitalPostReceiverSystem As Model.DigitalPost.DigitalPostReceiverSystem) As Integer

        Dim request As Provider.Request = New Provider.Request
        request.Parameters.Add("DigitalPostReceiverSystem", DigitalPostReceiverSystem.ToXmlString)
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Save_DigitalPostReceiverSystem_10717002, request)
        ' A null reply gives 0 from this Integer function. Otherwise CInt turns the reply text
        ' into the returned number and throws on non-numeric text.
        If response.ServerReturnedNull = True Then
            Return Nothing
        Else
            Return CInt(response.ToString())
        End If

    End Function

    Public Overrides Function LoadById(ByVal id As Integer) As Model.DigitalPost.DigitalPostReceiverSystem
        Dim request As Provider.Request = New Provider.Request
        request.Parameters.Add("id", id)
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Load_DigitalPostReceiverSystem_10717003, request)
        If response.ServerReturnedNull = True Then
            Return Nothing
        Else
            Return Model.DigitalPost.DigitalPostReceiverSystem.FromXml(Provider, response.ToXmlElement())
        End If

    End Function

    Public Overrides Sub Delete(ByVal id As Integer)

        Dim request As Provider.Request = New Provider.Request
        request.Parameters.Add("id", id)
        ' The reply is not read, so this method gives the caller no confirmation that anything was
        ' deleted.
        WebServiceProvider.Execute(Enums.Job.Delete_DigitalPostReceiverSystem_10717004, request)

    End Sub

    Public Overrides Function CheckName(ByVal id As Integer, ByVal name As String) As Boolean

        Dim request As Provider.Request = New Provider.Request
        request.Parameters.Add("id", id)
        request.Parameters.Add("name", name)
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.CheckName_DigitalPostReceiverSystem_10717006, request)

        ' Returning Nothing from a Boolean function yields False, so a null reply looks the same
        ' as a False answer. Otherwise CBool parses the reply text, for example "True".
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Return CBool(response.ToString)
        End If
    End Function

End Class
End Namespace
