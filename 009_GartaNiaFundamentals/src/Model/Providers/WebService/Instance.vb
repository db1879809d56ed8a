' Relays instance records between the client and the web service. Save and LoadAll pass
' addGartaniaMasterPrefix through unchanged. Single and multiple instances are rebuilt from XML,
' while the master password, server port and server name come back as plain response text. On a
' null answer, Save returns 0 and every other method returns Nothing; no method here returns an
' empty string.
Imports GartaNia.Fundamentals.Enums


Namespace Model.Providers.WebService
    Public Class Instance
        Inherits GartaNia.Fundamentals.Model.Providers.Instance

        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(provider)
        End Sub


        Public ReadOnly Property WebServiceProvider() As WebService.Provider
            Get
                Return CType(Provider, WebService.Provider)
            End Get
        End Property

#Region " INSERT / UPDATE "

        ''' <summary>
        ''' inserts/updates the Instance in the repository
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Function Save(ByVal instance As Model.Instance, ByVal addGartaniaMasterPrefix As Boolean) As Integer
            Dim request As New Provider.Request
            ' The instance travels as XML, and addGartaniaMasterPrefix is passed through for the
            ' service to apply.
            request.Parameters.Add("instance", instance.ToXmlString)
            request.Parameters.Add("addGartaniaMasterPrefix", addGartaniaMasterPrefix)
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.Instance_Save, request)
            ' 0 means the server sent nothing back.
            If resp.ServerReturnedNull Then
                Return 0
            End If
            ' CInt parses the response text, for example "15" gives 15.
            Return CInt(resp.ToString)
        End Function

#End Region


#Region " FETCH MORE THEN ONE OBJECT "

        ''' <summary>
        ''' gets all the Instance objects from the repository
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function LoadAll(ByVal addGartaniaMasterPrefix As Boolean) As GartaNiaObjectList(Of Model.Instance)
            Dim request As New Provider.Request
            ' The flag is forwarded as is, and the service decides what the prefix changes in the
            ' returned instances.
            request.Parameters.Add("addGartaniaMasterPrefix", addGartaniaMasterPrefix)
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.Instance_LoadAll, request)
            If resp.ServerReturnedNull Then
                ' Nothing, not an empty list, when the server answers null.
                Return Nothing
            End If
            Dim returnValue As New GartaNiaObjectList(Of Model.Instance)
            ' Each instance is rebuilt with Provider.Instance as its provider.
            Return GartaNiaObjectList(Of Model.Instance).FromXmlString(Me.Provider.Instance, resp.ToString)
        End Function

        ''' <summary>
        ''' gets all the Instance objects from the repository with specific computerName
        ''' </summary>
        ''' <param name="computerName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function LoadByComputerName(ByVal computerName As String) As GartaNiaObjectList(Of Model.Instance)
            Dim request As New Provider.Request
            ' The computer name is sent as given, and matching is done by the service.
            request.Parameters.Add("computerName", computerName)
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.Instance_LoadByComputerName, request)
            If resp.ServerReturnedNull Then
                Return Nothing
            End If
            Dim returnValue As New GartaNiaObjectList(Of Model.Instance)
            Return GartaNiaObjectList(Of Model.Instance).FromXmlString(Me.Provider.Instance, resp.ToString)
        End Function

#End Region


#Region " FETCH ONE OBJECT "

        ''' <summary>
        ''' gets a instance given by DatabaseName from the repository
        ''' databasename = Database property of Instance
        ''' </summary>
        ''' <param name="databaseName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function LoadByDatabaseName(ByVal databaseName As String) As Model.Instance
            Dim request As New Provider.Request
            ' The name is matched by the service against the instance's Database property, per the
            ' summary above.
            request.Parameters.Add("databaseName", databaseName)
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.Instance_LoadByDatabaseName, request)
            If resp.ServerReturnedNull Then
                Return Nothing
            End If
            ' A single instance is parsed from the response as an XmlElement and bound to the full
            ' provider.
            Return Model.Instance.FromXml(Me.Provider, resp.ToXmlElement)
        End Function

#End Region


#Region " INTERFACE "

        ''' <summary>
        ''' retourneerd de master password van Instance
        ''' </summary>
        Public Overrides Function LoadMasterPassword() As String
            Dim request As New Provider.Request
            ' The request carries no parameters, and the raw response text is returned without any
            ' conversion.
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.Instance_LoadMasterPassword, request)
            If resp.ServerReturnedNull Then
                ' Nothing, rather than String.Empty as in General.Check_ServerVersion, so callers
                ' must test for Nothing.
                Return Nothing
            Else
                Return resp.ToString
            End If
        End Function

        ''' <summary>
        ''' The port is returned as text and is not parsed into a number; it is Nothing on a null
        ''' answer.
        ''' </summary>
        Public Overrides Function LoadServerPort() As String
            Dim request As New Provider.Request
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.Instance_LoadServerPort, request)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Return resp.ToString
            End If
        End Function

        Public Overrides Function GetServerName() As String
            Dim request As New Provider.Request
            ' The server name is returned as plain text, or Nothing when the server sends null.
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.Instance_GetServerName, request)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Return resp.ToString
            End If
        End Function

#End Region


    End Class

End Namespace
