Imports System.Collections.ObjectModel
Imports System.Reflection

' The client's (008, GartaNia.exe) start rules through its own code (My.MyApplication, a Friend class
' reached by reflection): the server instance name the start takes from the server URL of its settings,
' and the command-line keys the start reads (/login, /nosplash, a "gartania:" protocol prefix and the
' /casenumber= value).
Public Class ClientStartTests

    Private Shared ReadOnly ClientAssembly As Assembly = GetType(GartaNia.Client.ItemMoveHelper).Assembly

    ' Made without its constructor: the constructor joins the application's unhandled-exception dialog
    ' to every later WinForms exception of the test process, where it would wait for a click.
    Private Shared Function NewApplication() As Object
        Return Runtime.Serialization.FormatterServices.GetUninitializedObject(ClientAssembly.GetType("GartaNia.Client.My.MyApplication", True))
    End Function

    Private Shared Function Invoke(target As Object, name As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(target, args)
    End Function

    Private Shared Function Key(name As String) As Object
        Return [Enum].Parse(ClientAssembly.GetType("GartaNia.Client.My.MyApplication+CommandLineKeys", True), name)
    End Function

    Private Shared Function Lines(ParamArray items As String()) As ReadOnlyCollection(Of String)
        Return New ReadOnlyCollection(Of String)(items)
    End Function

    <Fact>
    Public Sub TakeInstanceName_JoinsTheUrlPartsWithoutProtocolPunctuationAndServicePage()
        Dim app = NewApplication()
        Assert.Equal("1270018790GartaNiaGartaNiaWebServer", Invoke(app, "TakeInstanceName", "http://127.0.0.1:8790/GartaNia/GartaNiaWebServer/Service.asmx"))
        Assert.Equal("myserverGartaNia", Invoke(app, "TakeInstanceName", "https://my-server/Garta_Nia/DocumentStore.asmx"))
    End Sub

    <Fact>
    Public Sub ExistsInCommandLineKey_FindsLoginOnlyWhenGiven()
        Dim app = NewApplication()
        Assert.True(CBool(Invoke(app, "ExistsInCommandLineKey", Key("Login"), Lines("/login"))))
        Assert.False(CBool(Invoke(app, "ExistsInCommandLineKey", Key("Login"), Lines("/nosplash"))))
        Assert.True(CBool(Invoke(app, "ExistsInCommandLineKey", Key("NoSplash"), Lines("gartania:/nosplash"))))
    End Sub

    <Fact>
    Public Sub ExistsInCommandLineKey_CaseNumberKeepsTheValue()
        Dim app = NewApplication()
        Assert.True(CBool(Invoke(app, "ExistsInCommandLineKey", Key("CaseNumber"), Lines("/casenumber=2024-17", "/nosplash"))))
        Assert.Equal("2024-17", CStr(app.GetType().GetProperty("CaseNumber").GetValue(app)))
    End Sub
End Class
