' Each method carries environment statistics, system-disk data and report dates between the client
' and the web service provider as XML, strings or dates. GetUnsended and MarkAsSended work as a
' pair: one fetches records the server lists as unsent, and the other sends an id string back for
' the server to mark. When the response reports ServerReturnedNull, each method falls back to a
' fixed value: Nothing for objects, 0 for saved ids and MIN_DATE for dates.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService.PerfomanceTest
Public Class EnvironmentStatistics
    Inherits Model.Providers.PerfomanceTest.EnvironmentStatistics

    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return DirectCast(Me.Provider, Provider)
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing rather than an empty list on a null reply, so callers must check for Nothing
    ''' before they iterate.
    ''' </summary>
    Public Overrides Function GetUnsended() As GartaNiaObjectList(Of Model.PerfomanceTest.EnvironmentStatistics)
        Dim request As New Provider.Request
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetUnsendedEnvironmentStatistics, request)
        If response.ServerReturnedNull Then Return Nothing

        Dim returnValue As New GartaNiaObjectList(Of Model.PerfomanceTest.EnvironmentStatistics)
        returnValue = GartaNiaObjectList(Of Model.PerfomanceTest.EnvironmentStatistics).FromXmlString(Me.Provider.EnvironmentStatistics, response.ToString)
        Return returnValue
    End Function
    ''' <summary>
    ''' The id string is passed through without parsing, so its format is set by the server job.
    ''' </summary>
    Public Overrides Sub MarkAsSended(environmentStatisticsIdString As String)
        Dim request As New Provider.Request()
        request.Parameters.Add("environmentStatisticsIdString", environmentStatisticsIdString)
        WebServiceProvider.Execute(Job.MarkEnvironmentStatisticsAsSended, request)
    End Sub
    Public Overrides Function Save(environmentStatistics As Model.PerfomanceTest.EnvironmentStatistics) As Integer
        Dim request As New Provider.Request()
        request.Parameters.Add("environmentStatistics", environmentStatistics.ToXmlString)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.SaveEnvironmentStatistics, request)
        ' Zero stands for no id when the server returns null. Any other reply must convert with
        ' CInt.
        If response.ServerReturnedNull Then Return 0
        Return CInt(response.ToString)
    End Function
    Public Overrides Function SaveSystemDisks(systemDisks As Model.PerfomanceTest.SystemDisks) As Integer
        Dim request As New Provider.Request()
        request.Parameters.Add("systemDisks", systemDisks.ToXmlString)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.SaveSystemDisks, request)
        If response.ServerReturnedNull Then Return 0
        Return CInt(response.ToString)
    End Function
    Public Overrides Function LoadSystemDisks() As Model.PerfomanceTest.SystemDisks
        Dim request As New Provider.Request()
        Dim result As Model.PerfomanceTest.SystemDisks = Nothing
        Dim debugInfo As String = String.Empty
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.EnvironmentStatistics_SystemDisks_Load, request)
        If response.ServerReturnedNull Then Return Nothing

        ' A failure while parsing the reply is not rethrown. The exception text is appended to
        ' debugInfo, which FromXml was also given. The whole text is logged through
        ' LogException.LogFromServer, and result stays Nothing.
        Try
            result = Model.PerfomanceTest.SystemDisks.FromXml(response.ToString(), debugInfo)
        Catch ex As Exception
            debugInfo &= vbCrLf & "118507 - LoadSystemDisks (Response.ToString :" & vbCrLf & ex.ToString
            Model.Log.LogException.LogFromServer(Me.Provider, debugInfo, True)
        End Try
        Return result
    End Function
    Public Overrides Function LoadLastStatistics() As Model.PerfomanceTest.EnvironmentStatistics
        Dim request As New Provider.Request()
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadLastEnvironmentStatistics, request)
        If response.ServerReturnedNull Then Return Nothing

        Return Model.PerfomanceTest.EnvironmentStatistics.FromXml(Me.Provider, response.ToXmlElement)
    End Function
    ''' <summary>
    ''' MIN_DATE is returned both for a null reply and for text that Date.TryParse rejects. Callers
    ''' therefore cannot tell those two cases apart from a real earliest date.
    ''' </summary>
    Public Overrides Function GetLatestDateSendReport() As Date
        Dim request As New Provider.Request()
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetLatestDateSendReport, request)
        If response.ServerReturnedNull Then Return GartaNia.Fundamentals.General.MIN_DATE

        Dim resultData As Date = GartaNia.Fundamentals.General.MIN_DATE
        If Date.TryParse(response.ToString, resultData) Then
            Return resultData
        Else
            Return GartaNia.Fundamentals.General.MIN_DATE
        End If
    End Function
End Class
End Namespace
