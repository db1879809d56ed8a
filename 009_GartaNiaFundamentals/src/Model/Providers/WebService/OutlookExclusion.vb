' Loads the full list of Outlook exclusions. It reads from the offline provider when a cache
' exists, and otherwise calls the web service and parses the XML reply into a list.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
Public Class OutlookExclusion
    Inherits Model.Providers.OutlookExclusion

    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return DirectCast(Me.Provider, Provider)
        End Get
    End Property
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Outlook.OutlookExclusion)
        ' While CacheExists is true, no request is sent. The result comes entirely from
        ' SharedOfflineProvider.OutlookExclusion.LoadAll.
        If CacheExists Then
            Return SharedOfflineProvider.OutlookExclusion.LoadAll()
        Else
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetAllOutlookExclusion, request)
            If response.ServerReturnedNull Then Return Nothing
            Dim returnValue As New GartaNiaObjectList(Of Model.Outlook.OutlookExclusion)
            returnValue = GartaNiaObjectList(Of Model.Outlook.OutlookExclusion).FromXmlString(Me.Provider.OutlookExclusion, response.ToString())
            Return returnValue
        End If
    End Function
End Class
End Namespace
