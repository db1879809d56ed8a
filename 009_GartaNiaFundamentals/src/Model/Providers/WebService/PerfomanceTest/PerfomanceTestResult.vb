' Sends performance-test and address-book jobs to a web service and turns each reply into a typed
' value. Every overriding method builds a Provider.Request, adds named parameters when it takes
' arguments, sends it with one Job value through WebServiceProvider.Execute, and converts the
' Response. Most methods check ServerReturnedNull before converting; DataBaseClear and
' MarkAsSended do not. Object results are rebuilt from the reply's XML, counts and ids are parsed
' from its text, text results are passed through as they are, and the unsent list is parsed from
' the reply string. The methods share only the provider given to the constructor, so each call
' stands alone.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService.PerfomanceTest
''' <summary>
''' Web service provider for performance test runs. Each method triggers one server-side test and
''' returns its result or raw text.
''' </summary>
Public Class PerfomanceTestResult
    Inherits Model.Providers.PerfomanceTest.PerfomanceTestResult

    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' DirectCast throws rather than giving Nothing if the stored provider is not a Provider. The
    ''' constructor accepts only a WebService.Provider, and the cast relies on that.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return DirectCast(Me.Provider, Provider)
        End Get
    End Property
    Public Overrides Function DataBaseClear() As Boolean
        Dim request As New Provider.Request
        ' This call does not check ServerReturnedNull; the reply text must convert to Boolean or
        ' CBool throws.
        Return CBool(WebServiceProvider.Execute(Job.PerformanceTestDataBaseClear, request).ToString())
    End Function
    Public Overrides Function DataBaseInsert(countOfRecords As Integer) As Model.PerfomanceTest.PerfomanceTestResult
        Dim request As New Provider.Request()
        ' Parameter names are string keys, so renaming one here changes what the server receives.
        request.Parameters.Add("countOfRecords", countOfRecords)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.PerformanceTestDataBaseInsert, request)
        If response.ServerReturnedNull Then Return Nothing
        ' The base-typed provider and the reply's XML element are passed to FromXml.
        ' DataBaseQueryLike, DataBaseLoadAll and AddressBookHeavySelect follow the same pattern.
        Return Model.PerfomanceTest.PerfomanceTestResult.FromXml(Me.Provider, response.ToXmlElement)
    End Function
    Public Overrides Function DataBaseGetCountRecords() As Integer
        Dim request As New Provider.Request()
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.PerformanceTestDataBaseGetCountRecords, request)
        ' -1 marks "unknown" so it cannot be mistaken for a real count of 0. A null reply or
        ' non-integer text both give -1.
        If response.ServerReturnedNull Then Return -1
        Dim result As Integer = -1
        ' TryParse decides the result. A reply of "250" gives 250, while "abc" or an empty reply
        ' makes TryParse fail and gives -1.
        If Integer.TryParse(response.ToString(), result) Then
            Return result
        Else
            Return -1
        End If
    End Function
    Public Overrides Function DataBaseQueryLike(searchString As String) As Model.PerfomanceTest.PerfomanceTestResult
        Dim request As New Provider.Request()
        request.Parameters.Add("searchString", searchString)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.PerformanceTestDataBaseQueryLike, request)
        If response.ServerReturnedNull Then Return Nothing
        Return Model.PerfomanceTest.PerfomanceTestResult.FromXml(Me.Provider, response.ToXmlElement)
    End Function
    Public Overrides Function Save(perfomanceTestResult As Model.PerfomanceTest.PerfomanceTestResult) As Integer
        Dim request As New Provider.Request()
        ' The result is serialized to an XML string before sending. This is the reverse of the
        ' FromXml step the loading methods use.
        request.Parameters.Add("perfomanceTestResult", perfomanceTestResult.ToXmlString)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.SavePerfomanceTestResult, request)
        ' A null reply gives 0 instead of an id.
        If response.ServerReturnedNull Then Return 0
        ' CInt converts the reply text. "12" gives 12, but text that is not a number throws
        ' InvalidCastException instead of returning 0.
        Return CInt(response.ToString)
    End Function
    Public Overrides Function DataBaseLoadAll() As Model.PerfomanceTest.PerfomanceTestResult
        Dim request As New Provider.Request()
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.PerformanceTestDataBaseLoadAll, request)
        If response.ServerReturnedNull Then Return Nothing
        Return Model.PerfomanceTest.PerfomanceTestResult.FromXml(Me.Provider, response.ToXmlElement)
    End Function
    Public Overrides Function AddressBookGetTheMostBigContactListIdAndLetter() As String
        Dim request As New Provider.Request()
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.AddressBookGetTheMostBigContactListIdAndLetter, request)
        ' Text-returning calls map a null reply to an empty string, never Nothing.
        If response.ServerReturnedNull Then Return String.Empty
        ' The text is returned without parsing. AddressBookHeavySelect takes the id and the letter
        ' as two separate parameters, so a caller combining the two calls must split this text.
        Return response.ToString
    End Function
    Public Overrides Function AddressBookHeavySelect(contactListId As Integer, letter As String) As Model.PerfomanceTest.PerfomanceTestResult
        Dim request As New Provider.Request()
        request.Parameters.Add("contactListId", contactListId)
        request.Parameters.Add("letter", letter)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.AddressBookHeavySelect, request)
        If response.ServerReturnedNull Then Return Nothing
        Return Model.PerfomanceTest.PerfomanceTestResult.FromXml(Me.Provider, response.ToXmlElement)
    End Function
    Public Overrides Function WSGetEmptyDataFromWebService() As String
        Dim request As New Provider.Request()
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.WSGetEmptyData, request)
        If response.ServerReturnedNull Then Return String.Empty
        Return response.ToString
    End Function
    Public Overrides Function WSGetHeavyDataFromWebService(lengthOfText As Integer) As String
        Dim request As New Provider.Request()
        ' lengthOfText is sent unchecked; the size of the reply depends on it.
        request.Parameters.Add("lengthOfText", lengthOfText)
        ' The reply text is returned in full, so its size follows whatever length was requested.
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.WSGetHeavyData, request)
        If response.ServerReturnedNull Then Return String.Empty
        Return response.ToString
    End Function
    Public Overrides Function GetUnsended() As GartaNiaObjectList(Of Model.PerfomanceTest.PerfomanceTestResult)
        Dim request As New Provider.Request
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetUnsendedPerfomanceTestResult, request)
        ' A null reply gives Nothing, not an empty list.
        If response.ServerReturnedNull Then Return Nothing
        Dim returnValue As New GartaNiaObjectList(Of Model.PerfomanceTest.PerfomanceTestResult)
        ' FromXmlString receives the provider's PerfomanceTestResult member and the raw reply
        ' text, not an XML element. Its result replaces the list created just above.
        returnValue = GartaNiaObjectList(Of Model.PerfomanceTest.PerfomanceTestResult).FromXmlString(Me.Provider.PerfomanceTestResult, response.ToString)
        Return returnValue
    End Function
    ''' <summary>
    ''' The id string is forwarded as is, in whatever form the server accepts.
    ''' </summary>
    Public Overrides Sub MarkAsSended(testResultsIdString As String)
        Dim request As New Provider.Request()
        request.Parameters.Add("testResultsIdString", testResultsIdString)
        ' The response is not read, so the caller gets no sign of whether the server marked
        ' anything.
        WebServiceProvider.Execute(Job.MarkPerfomanceTestResultAsSended, request)
    End Sub
    Public Overrides Function GetTestStatistics() As String
        Dim request As New Provider.Request
        ' The statistics come back as plain text in whatever format the server produces. Like the
        ' other text calls, a null reply gives an empty string.
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetStatisticsPerfomanceTestResult, request)
        If response.ServerReturnedNull Then Return String.Empty
        Return response.ToString
    End Function
End Class
End Namespace
