' Manages stored database connections over the web service. Every method builds a Request, adds
' its arguments as named parameters, runs one job through the provider that WebServiceProvider
' returns, and turns the Response back into model objects, a number or text. Connections travel as
' XML produced by ToXmlString and come back through FromXml or FromXmlString. Except in
' ExecuteQuery, a null server reply is mapped to Nothing or an empty string before any parsing is
' tried.
Imports GartaNia.Fundamentals.Model.DatabaseConnection
Namespace Model.Providers.Webservice.DatabaseConnection
    Public Class DatabaseConnection
        Inherits Model.Providers.DatabaseConnection.DatabaseConnection

        Public Sub New(provider As WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the base class's provider to the web-service provider; DirectCast throws
        ''' InvalidCastException if the base holds any other provider type.
        ''' </summary>
        Private ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                Return DirectCast(Provider, Provider)
            End Get
        End Property

        Public Overrides Function LoadById(connectionId As Integer) As Model.DatabaseConnection.DatabaseConnection

            Dim request As WebService.Provider.Request = New WebService.Provider.Request()
            request.Parameters.Add("connectionId", connectionId)

            Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Enums.Job.Load_DatabaseConnections_10611003, request)

            ' The null check comes before ToXmlElement, so a missing connection yields Nothing
            ' instead of being handed to the XML parser.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.DatabaseConnection.DatabaseConnection.FromXml(Provider, response.ToXmlElement())
            End If

        End Function

        Public Overrides Function Save(dbConnection As Model.DatabaseConnection.DatabaseConnection) As Integer

            Dim request As WebService.Provider.Request = New WebService.Provider.Request
            request.Parameters.Add("dbConnection", dbConnection.ToXmlString)
            Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Enums.Job.Save_DatabaseConnection_10611001, request)
            ' Returning Nothing from an Integer function gives 0, so a null reply reads as 0.
            ' Otherwise the reply text is converted implicitly to Integer and must be numeric.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return response.ToString
            End If

        End Function

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DatabaseConnection.DatabaseConnection)

            Dim request As WebService.Provider.Request = New WebService.Provider.Request()
            Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Enums.Job.Load_DatabaseConnections_10611002, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The provider's DatabaseConnection member is handed to the list parser along with
                ' the raw reply text.
                Return GartaNiaObjectList(Of Model.DatabaseConnection.DatabaseConnection).FromXmlString(Provider.DatabaseConnection, response.ToString)
            End If

        End Function

        Public Overrides Sub Delete(connectionId As Integer)

            Dim request As WebService.Provider.Request = New WebService.Provider.Request()
            request.Parameters.Add("connectionId", connectionId)
            WebServiceProvider.Execute(Enums.Job.Delete_DatabaseConnection_10611005, request)

        End Sub

        Public Overrides Function TestConnection(dbConnection As Model.DatabaseConnection.DatabaseConnection) As String

            Dim request As WebService.Provider.Request = New WebService.Provider.Request()
            request.Parameters.Add("dbConnection", dbConnection.ToXmlString)
            Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Enums.Job.TestConnection_10611004, request)
            ' A null reply becomes String.Empty rather than Nothing, so the result is never a null
            ' string.
            If response.ServerReturnedNull Then
                Return String.Empty
            Else
                Return response.ToString()
            End If

        End Function

        Public Overrides Function ExecuteQuery(dbConnection As Model.DatabaseConnection.DatabaseConnection, queryString As String, ResultColumnCount As Integer) As QueryResultItem

            Dim request As WebService.Provider.Request = New WebService.Provider.Request()
            request.Parameters.Add("queryString", queryString)
            request.Parameters.Add("resultColumnCount", ResultColumnCount)
            request.Parameters.Add("dbConnection", dbConnection.ToXmlString)
            Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Enums.Job.ExecuteQuery_10611006, request)
            ' No ServerReturnedNull check is made here, so the reply text is always passed to
            ' QueryResultItem.FromXmlString. The three parameters are added in the order query,
            ' column count, connection.
            Return QueryResultItem.FromXmlString(Provider, response.ToString)

        End Function

    End Class

End Namespace
