' Keeps a log of web login attempts in SQL Server through stored procedures named WebLogin_*.
' MakeAttempt sends an attempt's name, address, domain, type, action and user id. It reads back
' one row that adds the attempt counts by address and by name, the time since the last attempt,
' and a user id. The WebLoginId in that row is what AttemptSucceeded, LoadById and Delete take
' later. Reads use a private wrapper class per procedure that resolves column ordinals, and a
' FillProperties overload copies the row into a new login object.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Database.Web

    ''' <summary>
    ''' Supplies the database versions of the login operations declared overridable in the base
    ''' provider class.
    ''' </summary>
    Public Class WebLogin
        Inherits Providers.Web.WebLogin

#Region " Constructors "

        Public Sub New(ByVal Provider As Provider)
            MyBase.New(Provider)
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' CType throws InvalidCastException if the base provider is not a database Provider, and
        ''' every procedure call below depends on its connection string.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

#End Region

#Region " Public Functions "

        ''' <summary>
        ''' Returns Nothing when the procedure yields no row. If it yields several rows, only the
        ''' first is read.
        ''' </summary>
        Public Overrides Function LoadById(webLoginId As Integer) As Model.Web.WebLogin
            Dim objData As Model.Web.WebLogin = Nothing

            Dim dr As WebLoginLoadById = Nothing
            Try
                dr = New WebLoginLoadById(WebLoginLoadById_DR(
                                                    webLoginId
                             ))

                If dr.Read Then
                    objData = New Model.Web.WebLogin(DatabaseProvider)
                    FillProperties(objData, dr)
                End If
            Finally
                ' Closing the wrapper ends the reader and, through CloseConnection, the connection
                ' opened in WebLoginLoadById_DR.
                If Not (dr Is Nothing) Then dr.Close()
            End Try

            Return objData

        End Function

        Private Sub FillProperties(ObjectData As Model.Web.WebLogin, dr As WebLoginLoadById)

            ObjectData.WebLoginId = dr.WebLoginId
            ObjectData.Name = dr.Name
            ObjectData.IpAddress = dr.IpAddress
            ObjectData.Domain = dr.Domain
            ObjectData.LoginDate = dr.LoginDate

        End Sub

        ''' <summary>
        ''' Opens the connection and returns a reader that owns it; the caller closes both by
        ''' closing the reader.
        ''' </summary>
        Private Function WebLoginLoadById_DR(webLoginId As Integer) As SqlDataReader

            Dim SQLConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim SQLCommand As New SqlCommand("WebLogin_LoadById", SQLConnection)
            SQLCommand.CommandType = CommandType.StoredProcedure

            With SQLCommand.Parameters
                .Add("@WebLoginId", SqlDbType.Int).Value = webLoginId
            End With

            SQLConnection.Open()
            Return SQLCommand.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' Logs the attempt and returns the row the procedure sends back, or Nothing if it sends
        ''' none. The result is a new object; the one passed in is only read.
        ''' </summary>
        Public Overrides Function MakeAttempt(webLoginObject As Model.Web.WebLogin) As Model.Web.WebLogin
            Dim objData As Model.Web.WebLogin = Nothing

            Dim dr As WebLoginMakeAttempt = Nothing
            Try
                dr = New WebLoginMakeAttempt(WebLoginMakeAttempt_DR(
                                                    webLoginObject
                             ))

                ' Only the first row is used; it carries the counters and the elapsed time along
                ' with the stored attempt.
                If dr.Read Then
                    objData = New Model.Web.WebLogin(DatabaseProvider)
                    FillProperties(objData, dr)
                End If
            Finally
                If Not (dr Is Nothing) Then dr.Close()
            End Try

            Return objData

        End Function

        ''' <summary>
        ''' Copies the LoadById fields plus the attempt counters, the elapsed time and the user id
        ''' that only WebLogin_MakeAttempt returns.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.Web.WebLogin, dr As WebLoginMakeAttempt)

            ObjectData.WebLoginId = dr.WebLoginId
            ObjectData.Name = dr.Name
            ObjectData.IpAddress = dr.IpAddress
            ObjectData.Domain = dr.Domain
            ObjectData.LoginDate = dr.LoginDate
            ObjectData.PeriodFromLastAttempt = dr.PeriodFromLastAttempt
            ObjectData.AttemptsByIp = dr.AttemptsByIp
            ObjectData.AttemptsByName = dr.AttemptsByName
            ObjectData.UserId = dr.UserId

        End Sub

        ''' <summary>
        ''' All six values are taken from the object passed in. The connection stays open after this
        ''' returns and is closed with the reader.
        ''' </summary>
        Private Function WebLoginMakeAttempt_DR(webLogin As Model.Web.WebLogin) As SqlDataReader

            Dim SQLConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim SQLCommand As New SqlCommand("WebLogin_MakeAttempt", SQLConnection)
            SQLCommand.CommandType = CommandType.StoredProcedure

            With SQLCommand.Parameters
                .Add("@Name", SqlDbType.NVarChar, 255).Value = webLogin.Name
                ' No size is given, so SqlClient infers the size from the length of the address
                ' string.
                .Add("@IpAddress", SqlDbType.NVarChar).Value = webLogin.IpAddress
                .Add("@Domain", SqlDbType.NVarChar, 255).Value = webLogin.Domain
                .Add("@LoginType", SqlDbType.Int).Value = webLogin.LoginType
                .Add("@LoginAction", SqlDbType.Int).Value = webLogin.LoginAction
                .Add("@UserId", SqlDbType.Int).Value = webLogin.UserId
            End With

            SQLConnection.Open()
            Return SQLCommand.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' Open sits outside the Try, so an Open failure leaves nothing to close. Once it is open,
        ''' the Finally closes it even if the procedure fails.
        ''' </summary>
        Public Overrides Sub Delete(webLoginId As Integer)

            Dim SQLConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim SQLCommand As New SqlCommand("WebLogin_Delete", SQLConnection)

            With SQLCommand.Parameters
                .Add("@WebLoginId", SqlDbType.Int).Value = webLoginId
            End With
            SQLCommand.CommandType = CommandType.StoredProcedure

            SQLConnection.Open()
            Try
                SQLCommand.ExecuteNonQuery()
            Finally
                SQLConnection.Close()
            End Try

        End Sub

        Public Overrides Function Save(webLogin As Model.Web.WebLogin) As Integer
            Throw New Exception("Not implemented")
        End Function

        ''' <summary>
        ''' Sends the id of a logged attempt together with the account and the user id to
        ''' WebLogin_AttemptSucceeded. It follows the same open-execute-close pattern as Delete.
        ''' </summary>
        Public Overrides Sub AttemptSucceeded(webLoginId As Integer, account As String, userId As Integer)

            Dim SQLConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim SQLCommand As New SqlCommand("WebLogin_AttemptSucceeded", SQLConnection)

            With SQLCommand.Parameters
                .Add("@WebLoginId", SqlDbType.Int).Value = webLoginId
                .Add("@Account", SqlDbType.NVarChar).Value = account
                .Add("@UserId", SqlDbType.NVarChar).Value = userId
            End With
            SQLCommand.CommandType = CommandType.StoredProcedure

            SQLConnection.Open()
            Try
                SQLCommand.ExecuteNonQuery()
            Finally
                SQLConnection.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Sends the value and the action type as an int. Which history rows are affected is
        ''' decided inside WebLogin_ClearHistory.
        ''' </summary>
        Public Overrides Sub ClearHistory(loginActionValue As String, loginAction As WebLoginAction)

            Dim SQLConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim SQLCommand As New SqlCommand("WebLogin_ClearHistory", SQLConnection)

            With SQLCommand.Parameters
                .Add("@ActionValue", SqlDbType.NVarChar).Value = loginActionValue
                .Add("@ActionType", SqlDbType.Int).Value = loginAction
            End With
            SQLCommand.CommandType = CommandType.StoredProcedure

            SQLConnection.Open()
            Try
                SQLCommand.ExecuteNonQuery()
            Finally
                SQLConnection.Close()
            End Try

        End Sub

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebLogin)
            Throw New Exception("Not implemented")
        End Function

#End Region

#Region " Data Reader Classes "
        ' Note: We should create seperate DR for each stored procedure that 
        '       returns a resultset

        Private Class WebLoginLoadById
            Inherits Provider.StoredProcedureWrapperBase

#Region " Class Data "
            ''' <summary>
            ''' These hold column positions in the WebLogin_LoadById result, filled by GetOrdinal,
            ''' not the values themselves.
            ''' </summary>
            Private _webLoginId As Integer
            Private _Name As Integer
            Private _ipAddress As Integer
            Private _domain As Integer
            Private _loginDate As Integer
#End Region

            Public Sub New(dr As SqlDataReader)

                MyBase.New(dr)

            End Sub


            ''' <summary>
            ''' Each name must exist in the result set, or SqlDataReader.GetOrdinal throws
            ''' IndexOutOfRangeException.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()

                With GartaNiaDB.SQLDataReader
                    _webLoginId = .GetOrdinal("WebLoginId")
                    _Name = .GetOrdinal("Name")
                    _ipAddress = .GetOrdinal("IpAddress")
                    _domain = .GetOrdinal("Domain")
                    _loginDate = .GetOrdinal("LoginDate")
                End With

            End Sub

            Public ReadOnly Property WebLoginId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_webLoginId)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property IpAddress As String
                Get
                    Return GartaNiaDB.GetString(_ipAddress)
                End Get
            End Property

            Public ReadOnly Property Domain As String
                Get
                    Return GartaNiaDB.GetString(_domain)
                End Get
            End Property

            Public ReadOnly Property LoginDate As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_loginDate)
                End Get
            End Property

        End Class

        Private Class WebLoginMakeAttempt
            Inherits Provider.StoredProcedureWrapperBase

#Region " Class Data "
            ''' <summary>
            ''' Holds column positions for the MakeAttempt result, which has four more columns than
            ''' the LoadById result.
            ''' </summary>
            Private _webLoginId As Integer
            Private _name As Integer
            Private _ipAddress As Integer
            Private _domain As Integer
            Private _loginDate As Integer
            Private _periodFromLastAttempt As Integer
            Private _attemptsByIp As Integer
            Private _attemptsByName As Integer
            Private _userId As Integer
#End Region

            Public Sub New(dr As SqlDataReader)

                MyBase.New(dr)

            End Sub

            ''' <summary>
            ''' All nine names must be present in the WebLogin_MakeAttempt result set, or GetOrdinal
            ''' throws.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()

                With GartaNiaDB.SQLDataReader
                    _webLoginId = .GetOrdinal("WebLoginId")
                    _name = .GetOrdinal("Name")
                    _ipAddress = .GetOrdinal("IpAddress")
                    _domain = .GetOrdinal("Domain")
                    _loginDate = .GetOrdinal("LoginDate")
                    ' The property is named PeriodFromLastAttempt but reads the column
                    ' MillisecondsPassed, so renaming either side breaks the mapping.
                    _periodFromLastAttempt = .GetOrdinal("MillisecondsPassed")
                    _attemptsByIp = .GetOrdinal("AttemptsByIp")
                    _attemptsByName = .GetOrdinal("AttemptsByName")
                    _userId = .GetOrdinal("UserId")
                End With

            End Sub

            Public ReadOnly Property WebLoginId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_webLoginId)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_name)
                End Get
            End Property

            Public ReadOnly Property IpAddress As String
                Get
                    Return GartaNiaDB.GetString(_ipAddress)
                End Get
            End Property

            Public ReadOnly Property Domain As String
                Get
                    Return GartaNiaDB.GetString(_domain)
                End Get
            End Property

            Public ReadOnly Property LoginDate As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_loginDate)
                End Get
            End Property

            ''' <summary>
            ''' Returns the MillisecondsPassed value as an Integer, so the period is a count of
            ''' milliseconds.
            ''' </summary>
            Public ReadOnly Property PeriodFromLastAttempt As Integer
                Get
                    Return GartaNiaDB.GetInteger(_periodFromLastAttempt)
                End Get
            End Property

            Public ReadOnly Property AttemptsByIp As Integer
                Get
                    Return GartaNiaDB.GetInteger(_attemptsByIp)
                End Get
            End Property

            Public ReadOnly Property AttemptsByName As Integer
                Get
                    Return GartaNiaDB.GetInteger(_attemptsByName)
                End Get
            End Property


            ''' <summary>
            ''' The user id comes from the procedure's result row, which can differ from the UserId
            ''' that was sent in.
            ''' </summary>
            Public ReadOnly Property UserId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_userId)
                End Get
            End Property

        End Class

#End Region

    End Class

End Namespace
