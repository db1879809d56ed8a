' Members of the web-service provider that the client (008) uses, written from its callers.
Namespace Model.Providers.WebService
    Partial Public Class Provider
        ''' <summary>
        ''' In administrator mode, the id of the administrator the session acts as (the client sets
        ''' it to RealUserId when the administrator logs on); 0 outside administrator mode.
        ''' </summary>
        Public Property AdminUserId As Integer
    End Class
End Namespace
