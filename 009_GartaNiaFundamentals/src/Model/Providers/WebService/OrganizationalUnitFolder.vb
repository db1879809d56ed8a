' Relays one organizational unit folder check to the web service. Its single override sends a
' folder id, reads back a Boolean and falls back to False when the server returns null. That
' override carries an Obsolete attribute set as an error.
Imports GartaNia.Fundamentals.Enums


Namespace Model.Providers.WebService
    Public Class OrganizationalUnitFolder
        Inherits GartaNia.Fundamentals.Model.Providers.OrganizationalUnitFolder

        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As WebService.Provider
            Get
                Return CType(Provider, WebService.Provider)
            End Get
        End Property

        ''' <summary>
        ''' geeft true terug indien er ou's aanwezig zijn onder de folder
        ''' </summary>
        ''' <param name="organizationalUnitFolderId"></param>
        ''' <returns></returns>
        ''' <remarks> </remarks>
        <Obsolete("InUse method has been obsolete in scope of 3886 task. Moved to GartaNia\Fundamentals\Model\Providers\WebServiceProvider\OU\OUFolder.vb", True)>
        Public Overrides Function InUse(ByVal organizationalUnitFolderId As Integer) As Boolean
            ' Because the Obsolete attribute is set with True, any call to this override fails to
            ' compile, although the body still sends organizationalUnitFolderId to the
            ' OrganizationalUnitFolder_InUse job.
            Dim request As New Provider.Request
            request.Parameters.Add("organizationalUnitFolderId", organizationalUnitFolderId)
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.OrganizationalUnitFolder_InUse, request)

            ' A null answer counts as "no units under the folder", and otherwise CBool parses the
            ' text, so "True" gives True.
            If resp.ServerReturnedNull Then
                Return False
            Else
                Return CBool(resp.ToString)
            End If
        End Function
    End Class

End Namespace
