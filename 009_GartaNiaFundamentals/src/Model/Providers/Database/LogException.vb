' Stores client exception reports in SQL Server and reads back the ones marked unsent, as the
' database version of the log provider. Save sends one report's fields to LogException_Save and
' returns the procedure's RETURN value. GetUnsended opens a reader on LogException_GetUnsended and
' wraps it in a nested column-mapping class. It then copies each row into a new model object
' through FillProperties. The connection string and user id come from the provider reached through
' DatabaseProvider, and each call opens its own connection and closes it before returning.
Namespace Model.Providers.Database
    Public Class LogException
        Inherits Model.Providers.Log.LogException

#Region " Constructors "
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub
#End Region

#Region " Variables and Properties "
        ''' <summary>
        ''' Re-types the inherited Provider member as this namespace's Provider so the methods can
        ''' read its ConnectionString and UserId; every database call in the class goes through it.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property
#End Region

#Region " Methods "
        ''' <summary>
        ''' Saves one exception report and returns the integer that the stored procedure passes back
        ''' with its RETURN statement.
        ''' </summary>
        Public Overrides Function Save(ByVal logException As Model.Log.LogException) As Integer
            Dim oDB As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCmd As New Microsoft.Data.SqlClient.SqlCommand("LogException_Save", oDB)
            With oCmd.Parameters
                ' The ExceptionType enum is sent as its underlying integer, and FillProperties
                ' casts it back the same way when reading.
                .Add("@exceptionType", SqlDbType.Int).Value = CInt(logException.ExceptionType)
                .Add("@exceptionString", SqlDbType.NVarChar, 2970).Value = logException.ExceptionString
                .Add("@clientOS", SqlDbType.NVarChar, 50).Value = logException.ClientOS
                .Add("@clientOSVersion", SqlDbType.NVarChar, 50).Value = logException.ClientOSVersion
                .Add("@gartaNiaVersion", SqlDbType.NVarChar, 50).Value = logException.GartaNiaVersion
                .Add("@officeVersion", SqlDbType.NVarChar, 50).Value = logException.OfficeVersion
                .Add("@isTryCatched", SqlDbType.Bit).Value = logException.IsTryCatched
                ' The user id comes from the provider, not from the report, so a report is saved
                ' under whichever user the provider is set up for.
                .Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
                ' The address is cut to at most 16 characters. Math.Min picks the smaller of 16
                ' and the length, so a 12-character address goes through whole and a 40-character
                ' one keeps its first 16.
                .Add("@ipAddress", SqlDbType.NVarChar).Value = logException.IPAddress.Substring(0, Math.Min(17 - 1, logException.IPAddress.Length))
                ' Trimmed the same way as the address but capped at 255 characters, so a
                ' 300-character host name keeps its first 255.
                .Add("@hostname", SqlDbType.NVarChar).Value = logException.Hostname.Substring(0, Math.Min(256 - 1, logException.Hostname.Length))
                .Add("@requestedUrl", SqlDbType.NVarChar, 3000).Value = logException.RequestedUrl
                ' Declared as ReturnValue, so after execution it holds the procedure's RETURN
                ' value instead of sending anything in.
                .Add("@returnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With
            oCmd.CommandType = CommandType.StoredProcedure
            ' Open happens before the Try, so a failed open throws without reaching Close; once
            ' the connection is open, the Finally closes it whether or not the procedure succeeds.
            oDB.Open()
            Try
                oCmd.ExecuteNonQuery()
            Finally
                oDB.Close()
            End Try

            ' The return value stays readable on the parameter collection after the connection has
            ' been closed.
            Return CInt(oCmd.Parameters("@returnId").Value)
        End Function

        ''' <summary>
        ''' Builds a list of the reports returned by LogException_GetUnsended, one model object per
        ''' row in the order the reader yields them; an empty result gives an empty list.
        ''' </summary>
        Public Overrides Function GetUnsended() As GartaNiaObjectList(Of Model.Log.LogException)
            Dim logExceptions As New GartaNiaObjectList(Of Model.Log.LogException)
            Dim unsendedReader As LogExceptionGetUnsended
            Dim dataReader As Microsoft.Data.SqlClient.SqlDataReader = Nothing
            Try
                dataReader = GetUnsended_DR()
                unsendedReader = New LogExceptionGetUnsended(dataReader)
                While unsendedReader.Read
                    ' Each object is bound to the same database provider that read it, so later
                    ' calls on it use the same connection settings.
                    Dim objectData = New Model.Log.LogException(DatabaseProvider)

                    If objectData IsNot Nothing Then
                        FillProperties(objectData, unsendedReader)
                        logExceptions.Add(objectData)
                    End If
                End While
            Finally
                ' Both the wrapper and the raw reader are closed. Closing the raw reader also
                ' closes its connection, because GetUnsended_DR opened it with
                ' CommandBehavior.CloseConnection.
                If unsendedReader IsNot Nothing Then unsendedReader.Close()
                If dataReader IsNot Nothing Then dataReader.Close()
            End Try
            Return logExceptions
        End Function

        ''' <summary>
        ''' Returns an open reader whose connection closes with it. If ExecuteReader throws, the
        ''' Catch closes the connection and rethrows, so the connection is not left open.
        ''' </summary>
        Private Function GetUnsended_DR() As Microsoft.Data.SqlClient.SqlDataReader
            Dim oDB As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCmd As New Microsoft.Data.SqlClient.SqlCommand("LogException_GetUnsended", oDB)
            oCmd.CommandType = CommandType.StoredProcedure
            oDB.Open()
            Try
                Return oCmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                oDB.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Copies the wrapper's current row into the model object. Two column names differ from the
        ''' property names: Exception goes to ExceptionString and OSVersion goes to ClientOSVersion.
        ''' The stored integer type is cast back to the ExceptionType enum.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.Log.LogException, ByVal dr As LogExceptionGetUnsended)
            objectData.LogExceptionId = dr.LogExceptionId
            objectData.ExceptionType = CType(dr.ExceptionType, Model.Log.ExceptionType)
            objectData.UserId = dr.UserId
            objectData.UserName = dr.UserName
            objectData.UtcDateTime = dr.UtcDateTime
            objectData.ExceptionString = dr.Exception
            objectData.ClientOS = dr.ClientOS
            objectData.GartaNiaVersion = dr.GartaNiaVersion
            objectData.OfficeVersion = dr.OfficeVersion
            objectData.ClientOSVersion = dr.OSVersion
            objectData.IsTryCatched = dr.IsTryCatched
            objectData.IPAddress = dr.IPAddress
            objectData.Hostname = dr.Hostname
            objectData.RequestedUrl = dr.RequestedUrl
        End Sub

        ''' <summary>
        ''' Gives named, typed access to the columns of LogException_GetUnsended by caching each
        ''' column's ordinal and reading the wrapped reader's current row by that index.
        ''' </summary>
        Private Class LogExceptionGetUnsended
            Inherits Provider.StoredProcedureWrapperBase
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.new(dataReader)
            End Sub
            ''' <summary>
            ''' Resolves every column position by name once, so the getters below can index
            ''' directly. SqlDataReader.GetOrdinal throws IndexOutOfRangeException if the procedure
            ''' stops returning any of these columns.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _LogExceptionId = SQLDataReader.GetOrdinal("LogExceptionId")
                _ExceptionType = SQLDataReader.GetOrdinal("ExceptionType")
                _UserId = SQLDataReader.GetOrdinal("UserId")
                _UserName = SQLDataReader.GetOrdinal("UserName")
                _UtcDateTime = SQLDataReader.GetOrdinal("UtcDateTime")
                _Exception = SQLDataReader.GetOrdinal("Exception")
                _ClientOS = SQLDataReader.GetOrdinal("ClientOS")
                _GartaNiaVersion = SQLDataReader.GetOrdinal("GartaNiaVersion")
                _OfficeVersion = SQLDataReader.GetOrdinal("OfficeVersion")
                _OSVersion = SQLDataReader.GetOrdinal("OSVersion")
                _IsTryCatched = SQLDataReader.GetOrdinal("IsTryCatched")
                _IPAddress = SQLDataReader.GetOrdinal("IPAddress")
                _Hostname = SQLDataReader.GetOrdinal("Hostname")
                _IsReported = SQLDataReader.GetOrdinal("IsReported")
                _RequestedUrl = SQLDataReader.GetOrdinal("RequestedUrl")
            End Sub
            Private _LogExceptionId As Integer
            Private _RecordId As Integer
            Private _ExceptionType As Integer
            Private _UserId As Integer
            Private _UserName As Integer
            Private _UtcDateTime As Integer
            Private _Exception As Integer
            Private _ClientOS As Integer
            Private _GartaNiaVersion As Integer
            Private _OfficeVersion As Integer
            Private _OSVersion As Integer
            Private _IsTryCatched As Integer
            Private _IPAddress As Integer
            Private _Hostname As Integer
            Private _IsReported As Integer
            Private _RequestedUrl As Integer

            ''' <summary>
            ''' Each getter reads the current row, so its value is only meaningful after Read has
            ''' returned True.
            ''' </summary>
            Public ReadOnly Property LogExceptionId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LogExceptionId)
                End Get
            End Property
            Public ReadOnly Property ExceptionType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ExceptionType)
                End Get
            End Property
            Public ReadOnly Property UserId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_UserId)
                End Get
            End Property
            Public ReadOnly Property UserName() As String
                Get
                    Return GartaNiaDB.GetString(_UserName)
                End Get
            End Property
            Public ReadOnly Property UtcDateTime() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_UtcDateTime)
                End Get
            End Property
            Public ReadOnly Property Exception() As String
                Get
                    Return GartaNiaDB.GetString(_Exception)
                End Get
            End Property
            Public ReadOnly Property ClientOS() As String
                Get
                    Return GartaNiaDB.GetString(_ClientOS)
                End Get
            End Property
            Public ReadOnly Property GartaNiaVersion() As String
                Get
                    Return GartaNiaDB.GetString(_GartaNiaVersion)
                End Get
            End Property
            Public ReadOnly Property OfficeVersion() As String
                Get
                    Return GartaNiaDB.GetString(_OfficeVersion)
                End Get
            End Property
            Public ReadOnly Property OSVersion() As String
                Get
                    Return GartaNiaDB.GetString(_OSVersion)
                End Get
            End Property
            Public ReadOnly Property IsTryCatched() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsTryCatched)
                End Get
            End Property
            Public ReadOnly Property IPAddress() As String
                Get
                    Return GartaNiaDB.GetString(_IPAddress)
                End Get
            End Property
            Public ReadOnly Property Hostname() As String
                Get
                    Return GartaNiaDB.GetString(_Hostname)
                End Get
            End Property
            Public ReadOnly Property IsReported As String
                Get
                    Return GartaNiaDB.GetString(_IsReported)
                End Get
            End Property
            Public ReadOnly Property RequestedUrl() As String
                Get
                    Return GartaNiaDB.GetString(_RequestedUrl)
                End Get
            End Property

        End Class

#End Region

    End Class
End Namespace
