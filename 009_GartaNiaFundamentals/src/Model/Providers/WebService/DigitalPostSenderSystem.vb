' Manages digital post sender systems through the web service: listing, loading by id, saving,
' deleting and checking a name. Every method packs its arguments into a Request under fixed key
' names, runs one job on the shared provider and converts the reply. Lists use FromXmlString,
' single systems use FromXml, the saved number uses CInt and the name check uses CBool. Systems
' are sent as XML from ToXmlString, and a null server reply becomes Nothing before any conversion.
Imports GartaNia.Fundamentals.Model.DigitalPost

Namespace Model.Providers.WebService
Public Class DigitalPostSenderSystem
    Inherits Providers.DigitalPostSenderSystem

    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As WebService.Provider
        Get
            Return DirectCast(Provider, Provider)
        End Get
    End Property

    Public Overrides Function LoadAll(ByVal checkPermissions As Boolean) As GartaNiaObjectList(Of Model.DigitalPost.DigitalPostSenderSystem)

        Dim request As Provider.Request = New Provider.Request
        ' checkPermissions only travels as a request parameter; this method does no filtering of
        ' its own.
        request.Parameters.Add("checkPermissions", checkPermissions)
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Load_DigitalPostSenderSystems_10716001, request)

        If response.ServerReturnedNull = True Then
            Return Nothing
        Else

            Dim digitalPostSenderSystems As GartaNiaObjectList(Of Model.DigitalPost.DigitalPostSenderSystem) = New GartaNiaObjectList(Of Model.DigitalPost.DigitalPostSenderSystem)
            Return GartaNiaObjectList(Of Model.DigitalPost.DigitalPostSenderSystem).FromXmlString(Provider.DigitalPostSenderSystem, response.ToString)
        End If

    End Function

    Public Overrides Function Save(ByVal DigitalPostSenderSystem As Model.DigitalPost.DigitalPostSenderSystem) As Integer

        Dim request As Provider.Request = New Provider.Request
        request.Parameters.Add("DigitalPostSenderSystem", DigitalPostSenderSystem.ToXmlString)
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Save_DigitalPostSenderSystem_10716002, request)
        ' When the server replies with null, this Integer function returns 0. Otherwise CInt
        ' converts the reply text, which must be numeric or the conversion throws.
        If response.ServerReturnedNull = True Then
            Return Nothing
        Else
            Return CInt(response.ToString())
        End If

    End Function

    Public Overrides Function LoadById(ByVal id As Integer) As Model.DigitalPost.DigitalPostSenderSystem
        Dim request As Provider.Request = New Provider.Request
        request.Parameters.Add("id", id)
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Load_DigitalPostSenderSystem_10716003, request)
        If response.ServerReturnedNull = True Then
            Return Nothing
        Else
            Return Model.DigitalPost.DigitalPostSenderSystem.FromXml(Provider, response.ToXmlElement())
        End If

    End Function

    Public Overrides Sub Delete(ByVal id As Integer)

        Dim request As Provider.Request = New Provider.Request
        request.Parameters.Add("id", id)
        ' The job's reply is ignored, so a failed or empty delete is not reported back through
        ' this method.
        WebServiceProvider.Execute(Enums.Job.Delete_DigitalPostSenderSystem_10716004, request)

    End Sub

    Public Overrides Function CheckName(ByVal id As Integer, ByVal name As String) As Boolean

        Dim request As Provider.Request = New Provider.Request
        request.Parameters.Add("id", id)
        request.Parameters.Add("name", name)
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.CheckName_DigitalPostSenderSystem_10716006, request)

        ' Nothing returned from a Boolean function becomes False, so a null reply cannot be told
        ' apart from a False result. Otherwise CBool reads the reply text.
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Return CBool(response.ToString)
        End If
    End Function

End Class
End Namespace
