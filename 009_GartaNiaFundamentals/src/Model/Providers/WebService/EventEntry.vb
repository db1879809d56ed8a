' Reads and writes event log entries through the web service. LoadAll runs a job with no
' parameters and parses the XML reply into a list, and Save sends one entry as XML. Reload is
' empty because this class keeps no state between calls.
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Diagnostics
Namespace Model.Providers.WebService
Public Class EventEntry
    Inherits Model.Providers.EventEntry

    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As WebService.Provider
        Get
            Return DirectCast(Provider, Provider)
        End Get
    End Property

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Diagnostics.EventEntry)

        'Load event log data for client application
        Dim request As WebService.Provider.Request = New WebService.Provider.Request()
        Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Enums.Job.Load_Events_10074002, request)

        ' A null reply returns Nothing rather than an empty list.
        If response.ServerReturnedNull = True Then
            Return Nothing
        Else
            Dim errorList As GartaNiaObjectList(Of Model.Diagnostics.EventEntry) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Diagnostics.EventEntry)
            Return GartaNiaObjectList(Of Model.Diagnostics.EventEntry).FromXmlString(Provider.EventEntry, response.ToString)
        End If

    End Function

    Public Overrides Sub Reload()
        'Do nothing, just reads database on each call
    End Sub

    Public Overrides Sub Save(ByVal eventEntry As Model.Diagnostics.EventEntry)
        Dim request As Provider.Request = New Provider.Request()
        ' The entry is serialised with ToXmlString and sent under the key "eventEntry"; the reply
        ' is not examined.
        request.Parameters.Add("eventEntry", eventEntry.ToXmlString())
        WebServiceProvider.Execute(Enums.Job.Save_Event_10074001, request)
    End Sub

End Class
End Namespace
