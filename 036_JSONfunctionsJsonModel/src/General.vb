Imports GartaNia.Fundamentals.Model
Imports Newtonsoft.Json
''' <summary>
''' Carries JSON whose shape is not fixed by this class.
''' </summary>
Public Class General
    Inherits GartaNiaJsonModelObject
    <JsonIgnore()>
    Public Overrides Property WebHookStarterUserId As Integer
    Public Overrides Function SerializeToJson() As String
        Return JsonConvert.SerializeObject(Me)
    End Function

    ''' <summary>
    ''' Always False, so no instance equals anything, not even itself.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Return False
    End Function

    Public Shared Function FromJson(Of T)(json As String) As T
        Return JsonConvert.DeserializeObject(Of T)(json)
    End Function

End Class
