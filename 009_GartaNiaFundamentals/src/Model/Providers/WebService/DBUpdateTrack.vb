' Records and checks database update scripts through the web service. Each call puts the script
' description into a request under the key "scriptDescription" and runs one job on the shared
' provider.
Namespace Model.Providers.WebService
Public Class DBUpdateTrack
    Inherits Providers.DBUpdateTrack

    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Private ReadOnly Property WebServiceProvider() As Provider
        Get
            Return DirectCast(Me.Provider, Provider)
        End Get
    End Property

    Public Overrides Sub Insert(scriptDescription As String)

        Dim request As Provider.Request = New Provider.Request

        request.Parameters.Add("scriptDescription", scriptDescription)

        WebServiceProvider.Execute(Enums.Job.Insert_DBUpdateTrack_10706001, request)

    End Sub

    Public Overrides Function Exist(scriptDescription As String) As Boolean

        Dim request As WebService.Provider.Request = New WebService.Provider.Request
        request.Parameters.Add("scriptDescription", scriptDescription)
        Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Enums.Job.Exist_DBUpdateTrack_10706002, request)
        ' The reply text is converted implicitly to Boolean, so the server must send text such as
        ' True or False. Any other text raises an InvalidCastException.
        Return response.ToString()

    End Function

End Class
End Namespace
