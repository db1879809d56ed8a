' Stores and looks up tracking records through the web service. Each method sends named parameters
' on one job and converts the reply. Lists and single records come back as XML, while Save returns
' the number the server replies with. Every method checks ServerReturnedNull before converting, so
' a missing reply gives Nothing, or 0 from Save.
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Diagnostics
Imports System.ServiceModel

Namespace Model.Providers.WebService
Public Class GartaniaTracking
    Inherits Model.Providers.GartaniaTracking

    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As WebService.Provider
        Get
            Return DirectCast(Provider, Provider)
        End Get
    End Property

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Diagnostics.GartaniaTracking)
        Dim request As Provider.Request = New Provider.Request
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Load_GartaniaTrackings_10202002, request)

        ' A null reply returns Nothing. Otherwise the whole reply text is parsed into a list using
        ' the provider's GartaniaTracking member.
        If response.ServerReturnedNull = True Then
            Return Nothing
        Else
            Dim trackings As GartaNiaObjectList(Of Model.Diagnostics.GartaniaTracking) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Diagnostics.GartaniaTracking)
            Return GartaNiaObjectList(Of Model.Diagnostics.GartaniaTracking).FromXmlString(Provider.GartaniaTracking, response.ToString)
        End If
    End Function

    Public Overrides Function Save(ByVal gartaniaTracking As Model.Diagnostics.GartaniaTracking) As Integer
        Dim request As Provider.Request = New Provider.Request()
        request.Parameters.Add("gartaniaTracking", gartaniaTracking.ToXmlString())
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Save_GartaniaTrackings_10202001, request)
        ' Unlike the other Save methods in these files, the null case returns 0 explicitly.
        ' Otherwise CInt converts the reply text and throws if it is not numeric.
        If response.ServerReturnedNull = True Then Return 0
        Return CInt(response.ToString())
    End Function

    Public Overrides Function LoadById(ByVal gartaniaTrackingId As Integer) As Model.Diagnostics.GartaniaTracking
        Dim request As Provider.Request = New Provider.Request()
        request.Parameters.Add("gartaniaTrackingId", gartaniaTrackingId)
        ' Lookup by id runs the Find job and rebuilds a single record from the reply with FromXml.
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Find_GartaniaTracking_10202003, request)
        If response.ServerReturnedNull = True Then
            Return Nothing
        Else

            Return GartaNia.Fundamentals.Model.Diagnostics.GartaniaTracking.FromXml(Provider, response.ToXmlElement())
        End If
    End Function

    Public Overrides Function LoadByUserId(ByVal userId As Integer) As GartaNiaObjectList(Of Model.Diagnostics.GartaniaTracking)
        Dim request As Provider.Request = New Provider.Request()
        request.Parameters.Add("userId", userId)
        ' The user id is sent under the key "userId". The matching records come back as one XML
        ' list and are parsed the same way as in LoadAll.
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Find_GartaniaTrackingsByUserId_10202004, request)
        If response.ServerReturnedNull = True Then
            Return Nothing
        Else
            Dim gartaniaTrackingByUserId As GartaNiaObjectList(Of Model.Diagnostics.GartaniaTracking) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Diagnostics.GartaniaTracking)
            Return GartaNiaObjectList(Of Model.Diagnostics.GartaniaTracking).FromXmlString(Provider.GartaniaTracking, response.ToString)
        End If
    End Function
End Class
End Namespace
