' Minimal JSON model object that serializes itself with Json.NET and leaves out the starter user
' id. It also offers a generic helper that reads any type back from JSON.
Imports GartaNia.Fundamentals.Model
Imports Newtonsoft.Json
Public Class General
    Inherits GartaNiaJsonModelObject
    <JsonIgnore()>
    Public Overrides Property WebHookStarterUserId As Integer
    Public Overrides Function SerializeToJson() As String
        Return JsonConvert.SerializeObject(Me)
    End Function

    ''' <summary>
    ''' An instance equals only itself.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Return ReferenceEquals(Me, obj)
    End Function

    Public Shared Function FromJson(Of T)(json As String) As T
        Return JsonConvert.DeserializeObject(Of T)(json)
    End Function

End Class
