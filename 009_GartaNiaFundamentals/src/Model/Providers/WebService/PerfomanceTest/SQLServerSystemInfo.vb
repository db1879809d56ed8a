' Asks the web service provider for SQL Server facts: current server info, current database size
' and the result of a document-size calculation. The replies are parsed into an info object, a
' Long or a Date. Parsing failures give the fixed values 0 or MIN_DATE instead of exceptions.
Imports GartaNia.Fundamentals.Enums
Namespace Model.Providers.WebService.PerfomanceTest

Public Class SQLServerSystemInfo
    Inherits Model.Providers.PerfomanceTest.SQLServerSystemInfo

    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return DirectCast(Me.Provider, Provider)
        End Get
    End Property

    Public Overrides Function GetCurrentServerInfo() As Model.PerfomanceTest.SQLServerSystemInfo
        Dim request As New Provider.Request()
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.SQLServerGetCurrentServerInfo, request)
        If response.ServerReturnedNull Then Return Nothing
        Return Model.PerfomanceTest.SQLServerSystemInfo.FromXml(Me.Provider, response.ToXmlElement)
    End Function

    ''' <summary>
    ''' Unlike the other methods, this one tests the reply text for null or empty rather than
    ''' ServerReturnedNull. An empty, null or non-numeric reply gives 0, while a reply of "2048"
    ''' gives 2048.
    ''' </summary>
    Public Overrides Function GetCurrentDatabaseSize() As Long
        Dim request As New Provider.Request()
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.SQLServerGetCurrentDatabaseSize, request)
        If String.IsNullOrEmpty(response.ToString()) Then Return 0
        Dim result As Long = 0
        If Long.TryParse(response.ToString(), result) Then
            Return result
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' The configuration enum is sent as its integer. The reply is read as a date, and MIN_DATE is
    ''' returned for a null or unparseable reply.
    ''' </summary>
    Public Overrides Function CalculateSizeAllDocuments(initializerConfigEnum As GartaNia.Fundamentals.Model.Configuration.ConfigurationEnum, ByRef sizeAllDocuments As Long) As Date
        Dim request As New Provider.Request()
        request.Parameters.Add("initializerConfigEnum", CInt(initializerConfigEnum))
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.CalculateSizeAllDocuments, request)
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
