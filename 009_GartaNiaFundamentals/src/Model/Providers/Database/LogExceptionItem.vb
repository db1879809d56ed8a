' Stores client exception reports in SQL Server and reads them back. Each of the three Save
' overloads copies the fields of a LicenseManager.LogExceptionItem into stored procedure
' parameters and runs the procedure on its own connection, which is opened just before execution
' and closed in a Finally block. LoadByInstallIdAndPeriod gets a data reader from GetLoad_DR and
' wraps it in the nested LogExceptionItemLoad class, which looks up column positions by name.
' FillProperties then copies each row into a new item. Every connection string comes from the
' provider passed to the constructor, reached through DatabaseProvider.
Imports GartaNia.Fundamentals.Model.Log
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    ''' <summary>
    ''' Database-backed implementation of the exception log provider. It holds no state of its own
    ''' beyond the provider kept by the base class.
    ''' </summary>
    Public Class LogExceptionItem
        Inherits Providers.LogExceptionItem
        Public Sub New(ByVal provider as Provider)
        MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Downcasts the base class's provider to this namespace's Provider type to reach its
        ''' connection strings. DirectCast throws InvalidCastException if the constructor was given
        ''' any other provider type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider as Provider
        Get
            Return DirectCast(Provider, Provider)
        End Get
        End Property

        Public Overrides Sub Save(ByVal exceptionItem As GartaNia.Fundamentals.Model.LicenseManager.LogExceptionItem)
        ' This is the only overload that uses ConnectionStringWithDecupleTimeOut. The other Save
        ' overloads and the loader use ConnectionString.
        Dim cn as New SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim cm as New SqlCommand("LogException_Save", cn)
            With cm.Parameters
                .Add("@ClientLogExceptionId", SqlDbType.Int).Value = exceptionItem.ClientLogExceptionId
                .Add("@exceptionType", SqlDbType.Int).Value = CType(exceptionItem.ExceptionType,Integer)
                .Add("@exceptionString", SqlDbType.NVarChar, 3000).Value = exceptionItem.ExceptionString
                .Add("@clientOS", SqlDbType.NVarChar, 50).Value = exceptionItem.ClientOS
                .Add("@clientOSVersion", SqlDbType.NVarChar, 50).Value = exceptionItem.ClientOSVersion
                .Add("@gartaNiaVersion", SqlDbType.NVarChar, 50).Value = exceptionItem.GartaNiaVersion
                .Add("@officeVersion", SqlDbType.NVarChar, 50).Value = exceptionItem.OfficeVersion
                .Add("@isTryCatched", SqlDbType.Bit).Value = exceptionItem.IsTryCatched
                .Add("@userId", SqlDbType.Int).Value = exceptionItem.UserId
                .Add("@ipAddress", SqlDbType.NVarChar).Value = exceptionItem.IPAddress.Substring(0, Math.Min(16,exceptionItem.IPAddress.Length))
                ' Same clipping as the IP address, with a limit of 255 characters. A Nothing
                ' Hostname throws before the connection is opened.
                .Add("@hostname", SqlDbType.NVarChar).Value = exceptionItem.Hostname.Substring(0, Math.Min(255,exceptionItem.Hostname.Length))
                .Add("@InstallationId",SqlDbType.Int).Value = exceptionItem.InstallationId
                .Add("@UtcDateTime",SqlDbType.DateTime).Value = exceptionItem.UtcDateTime
                .Add("@userName", SqlDbType.NVarChar, 255).Value = exceptionItem.UserName
                .Add("@LicenseKeyHash", SqlDbType.VarBinary, 50).Value = exceptionItem.EncryptedKey
                .Add("@RequestedUrl", SqlDbType.NVarChar, 3000).Value = exceptionItem.RequestedUrl
            End With
            ' Without StoredProcedure, the command text would be run as a plain SQL batch
            ' containing only the procedure name, and the named parameters would not be bound as
            ' procedure arguments.
            cm.CommandType = CommandType.StoredProcedure
            ' Open sits outside the Try, so a failed open leaves nothing to close and the
            ' exception goes straight to the caller.
            cn.Open()
            Try
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Writes through LogException_SaveNew. It identifies the customer by name and
        ''' database-name hash instead of the license key hash. The installation id still comes from
        ''' the item.
        ''' </summary>
        Public Overrides Sub Save(ByVal customerName As String, ByVal databaseNameHash As Byte(), ByVal exceptionItem As GartaNia.Fundamentals.Model.LicenseManager.LogExceptionItem)
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("LogException_SaveNew", cn)
            With cm.Parameters
                .Add("@ClientLogExceptionId", SqlDbType.Int).Value = exceptionItem.ClientLogExceptionId
                .Add("@exceptionType", SqlDbType.Int).Value = CType(exceptionItem.ExceptionType, Integer)
                .Add("@exceptionString", SqlDbType.NVarChar, 3000).Value = exceptionItem.ExceptionString
                .Add("@clientOS", SqlDbType.NVarChar, 50).Value = exceptionItem.ClientOS
                .Add("@clientOSVersion", SqlDbType.NVarChar, 50).Value = exceptionItem.ClientOSVersion
                .Add("@gartaNiaVersion", SqlDbType.NVarChar, 50).Value = exceptionItem.GartaNiaVersion
                .Add("@officeVersion", SqlDbType.NVarChar, 50).Value = exceptionItem.OfficeVersion
                .Add("@isTryCatched", SqlDbType.Bit).Value = exceptionItem.IsTryCatched
                .Add("@userId", SqlDbType.Int).Value = exceptionItem.UserId
                .Add("@ipAddress", SqlDbType.NVarChar).Value = exceptionItem.IPAddress.Substring(0, Math.Min(16, exceptionItem.IPAddress.Length))
                .Add("@hostname", SqlDbType.NVarChar).Value = exceptionItem.Hostname.Substring(0, Math.Min(255, exceptionItem.Hostname.Length))
                .Add("@InstallationId", SqlDbType.Int).Value = exceptionItem.InstallationId
                .Add("@UtcDateTime", SqlDbType.DateTime).Value = exceptionItem.UtcDateTime
                .Add("@userName", SqlDbType.NVarChar, 255).Value = exceptionItem.UserName
                ' At most 200 characters are declared for the customer name. Unlike IP address and
                ' hostname, this value is not clipped in code.
                .Add("@CustomerName", SqlDbType.NVarChar, 200).Value = customerName
                .Add("@DatabaseNameHash", SqlDbType.VarBinary, 50).Value = databaseNameHash
                .Add("@RequestedUrl", SqlDbType.NVarChar, 3000).Value = exceptionItem.RequestedUrl
            End With
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Also calls LogException_SaveNew, but it takes the installation id from the argument
        ''' rather than from the item. It sends an empty customer name and a NULL hash, and it
        ''' returns the value the procedure passes back with RETURN.
        ''' </summary>
        Public Overrides Function Save(ByVal installationId As Integer, ByVal exceptionItem As GartaNia.Fundamentals.Model.LicenseManager.LogExceptionItem) as Integer
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("LogException_SaveNew", cn)
            With cm.Parameters
                .Add("@ClientLogExceptionId", SqlDbType.Int).Value = exceptionItem.ClientLogExceptionId
                .Add("@exceptionType", SqlDbType.Int).Value = CType(exceptionItem.ExceptionType, Integer)
                .Add("@exceptionString", SqlDbType.NVarChar, 3000).Value = exceptionItem.ExceptionString
                .Add("@clientOS", SqlDbType.NVarChar, 50).Value = exceptionItem.ClientOS
                .Add("@clientOSVersion", SqlDbType.NVarChar, 50).Value = exceptionItem.ClientOSVersion
                .Add("@gartaNiaVersion", SqlDbType.NVarChar, 50).Value = exceptionItem.GartaNiaVersion
                .Add("@officeVersion", SqlDbType.NVarChar, 50).Value = exceptionItem.OfficeVersion
                .Add("@isTryCatched", SqlDbType.Bit).Value = exceptionItem.IsTryCatched
                .Add("@userId", SqlDbType.Int).Value = exceptionItem.UserId
                .Add("@ipAddress", SqlDbType.NVarChar).Value = exceptionItem.IPAddress.Substring(0, Math.Min(16, exceptionItem.IPAddress.Length))
                .Add("@hostname", SqlDbType.NVarChar).Value = exceptionItem.Hostname.Substring(0, Math.Min(255, exceptionItem.Hostname.Length))
                ' This overrides exceptionItem.InstallationId, so the caller's argument wins if
                ' the two differ.
                .Add("@InstallationId", SqlDbType.Int).Value = installationId
                .Add("@UtcDateTime", SqlDbType.DateTime).Value = exceptionItem.UtcDateTime
                .Add("@userName", SqlDbType.NVarChar, 255).Value = exceptionItem.UserName
                .Add("@CustomerName", SqlDbType.NVarChar, 200).Value = String.Empty
                ' DBNull.Value sends SQL NULL for the hash, which this overload does not have.
                .Add("@DatabaseNameHash", SqlDbType.VarBinary, 50).Value = DBNull.Value
                .Add("@RequestedUrl", SqlDbType.NVarChar, 3000).Value = exceptionItem.RequestedUrl
                ' ReturnValue direction captures the procedure's integer RETURN status, not a
                ' result set column. Its value can be read only after execution has finished.
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                cm.ExecuteNonQuery()
			' Read inside the Try, so the connection is still closed by the Finally block after
			' the value is returned.
			Dim exceptionId as Integer = CType(cm.Parameters("@ReturnId").Value, Integer)
                return exceptionID
            Finally
                cn.Close()
            End Try
        End Function

        ''' <summary>
        ''' Builds a list of items for one installation within a date range. The list is empty when
        ''' no rows match. Filtering and ordering are left to the stored procedure.
        ''' </summary>
        Public Overrides Function LoadByInstallIdAndPeriod(ByVal installId As Integer, ByVal startDate As DateTime, ByVal endDate As DateTime) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.LogExceptionItem)
            Dim logExceptionItems as New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.LogExceptionItem)
            Dim dr As LogExceptionItemLoad = Nothing
            Try
                ' GetLoad_DR opens the connection itself. If it throws, dr stays Nothing and the
                ' Finally block skips Close.
                dr = New LogExceptionItemLoad(GetLoad_DR(installId, startDate, endDate))
                ' Each Read moves to the next row. The wrapper's properties read from the current
                ' row, so FillProperties must run before the next Read.
                While dr.Read
                    Dim item As GartaNia.Fundamentals.Model.LicenseManager.LogExceptionItem = New GartaNia.Fundamentals.Model.LicenseManager.LogExceptionItem(DatabaseProvider)
                    If Not item Is Nothing Then
                        FillProperties(item, dr)
                        logExceptionItems.Add(item)
                    End If
                End While
            Finally
                If Not dr Is Nothing Then
                    ' The reader was created with CommandBehavior.CloseConnection, so closing it
                    ' here also closes the connection opened in GetLoad_DR.
                    dr.Close()
                End If
            End Try
            Return logExceptionItems
        End Function

        ''' <summary>
        ''' Returns an open reader, and its connection stays open until the reader is closed. The
        ''' caller owns the reader and must close it, as LoadByInstallIdAndPeriod does in its
        ''' Finally block.
        ''' </summary>
        Private Function GetLoad_DR(ByVal installId As Integer, ByVal startDate As DateTime, ByVal endDate As DateTime) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("LogException_LoadByInstallIdAndPeriod", cn)
            cm.Parameters.Add("@InstallationId", SqlDbType.Int).Value = installId
            cm.Parameters.Add("@startDate", SqlDbType.DateTime).Value = startDate
            cm.Parameters.Add("@endDate", SqlDbType.DateTime).Value = endDate
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            ' CloseConnection ties the connection's lifetime to the reader. Without it, the
            ' connection opened above would stay open after the caller closes the reader.
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Copies the current row into an item. Some column names differ from the item properties:
        ''' Exception feeds ExceptionString, and OSVersion feeds ClientOSVersion. LogExceptionId and
        ''' ReportDate are read here even though no Save overload sends them.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.LicenseManager.LogExceptionItem, ByVal dr As LogExceptionItemLoad)
            objectData.LogExceptionId = dr.LogExceptionId
            objectData.ClientLogExceptionId = dr.ClientLogExceptionId
            ' The column holds an integer. CType to an enum does not check that the value is
            ' defined, so an unknown number is stored as is.
            objectData.ExceptionType = CType(dr.ExceptionType, ExceptionType)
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
            objectData.InstallationId = dr.InstallationId
            objectData.ReportDate = dr.ReportDate
            objectData.RequestedUrl = dr.RequestedUrl
        End Sub

        ''' <summary>
        ''' Typed view over the reader. GetOrdinal stores each column's position by name, and each
        ''' property reads the current row at that stored position through GartaNiaDB.
        ''' </summary>
        Private Class LogExceptionItemLoad
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves all 17 columns by name. The stored procedure's result set must contain
            ''' every name listed here, in any order.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _LogExceptionId = GartaNiaDB.SQLDataReader.GetOrdinal("LogExceptionId")
                _ClientLogExceptionId = GartaNiaDB.SQLDataReader.GetOrdinal("ClientLogExceptionId")
                _ExceptionType = GartaNiaDB.SQLDataReader.GetOrdinal("ExceptionType")
                _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
                _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
                _UtcDateTime = GartaNiaDB.SQLDataReader.GetOrdinal("UtcDateTime")
                _Exception = GartaNiaDB.SQLDataReader.GetOrdinal("Exception")
                _ClientOS = GartaNiaDB.SQLDataReader.GetOrdinal("ClientOS")
                _GartaNiaVersion = GartaNiaDB.SQLDataReader.GetOrdinal("GartaNiaVersion")
                _OfficeVersion = GartaNiaDB.SQLDataReader.GetOrdinal("OfficeVersion")
                _OSVersion = GartaNiaDB.SQLDataReader.GetOrdinal("OSVersion")
                _IsTryCatched = GartaNiaDB.SQLDataReader.GetOrdinal("IsTryCatched")
                _IPAddress = GartaNiaDB.SQLDataReader.GetOrdinal("IPAddress")
                _Hostname = GartaNiaDB.SQLDataReader.GetOrdinal("Hostname")
                _InstallationId = GartaNiaDB.SQLDataReader.GetOrdinal("InstallationId")
                _ReportDate = GartaNiaDB.SQLDataReader.GetOrdinal("ReportDate")
                _RequestedUrl = GartaNiaDB.SQLDataReader.GetOrdinal("RequestedUrl")
            End Sub

            ''' <summary>
            ''' Each field of this kind holds a column position, not a value. That is why every
            ''' field is Integer even when its property returns a string, date or Boolean.
            ''' </summary>
            Private _LogExceptionId As Integer
            Public ReadOnly Property LogExceptionId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LogExceptionId)
                End Get
            End Property

            Private _ClientLogExceptionId As Integer
            Public ReadOnly Property ClientLogExceptionId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ClientLogExceptionId)
                End Get
            End Property

            Private _ExceptionType As Integer
            Public ReadOnly Property ExceptionType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ExceptionType)
                End Get
            End Property

            Private _UserId As Integer
            Public ReadOnly Property UserId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_UserId)
                End Get
            End Property

            ''' <summary>
            ''' Integer because it holds the column position. The property converts the value at
            ''' that position to a string.
            ''' </summary>
            Private _UserName As Integer
            Public ReadOnly Property UserName() As String
                Get
                    Return GartaNiaDB.GetString(_UserName)
                End Get
            End Property

            Private _UtcDateTime As Integer
            Public ReadOnly Property UtcDateTime() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_UtcDateTime)
                End Get
            End Property

            Private _Exception As Integer
            Public ReadOnly Property Exception() As String
                Get
                    Return GartaNiaDB.GetString(_Exception)
                End Get
            End Property

            Private _ClientOS As Integer
            Public ReadOnly Property ClientOS() As String
                Get
                    Return GartaNiaDB.GetString(_ClientOS)
                End Get
            End Property

            Private _GartaNiaVersion As Integer
            Public ReadOnly Property GartaNiaVersion() As String
                Get
                    Return GartaNiaDB.GetString(_GartaNiaVersion)
                End Get
            End Property

            Private _OfficeVersion As Integer
            Public ReadOnly Property OfficeVersion() As String
                Get
                    Return GartaNiaDB.GetString(_OfficeVersion)
                End Get
            End Property

            Private _OSVersion As Integer
            Public ReadOnly Property OSVersion() As String
                Get
                    Return GartaNiaDB.GetString(_OSVersion)
                End Get
            End Property

            Private _IsTryCatched As Integer
            ''' <summary>
            ''' Read as a Boolean from the column that Save writes as a SQL bit.
            ''' </summary>
            Public ReadOnly Property IsTryCatched() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsTryCatched)
                End Get
            End Property

            Private _IPAddress As Integer
            Public ReadOnly Property IPAddress() As String
                Get
                    Return GartaNiaDB.GetString(_IPAddress)
                End Get
            End Property

            Private _Hostname As Integer
            Public ReadOnly Property Hostname() As String
                Get
                    Return GartaNiaDB.GetString(_Hostname)
                End Get
            End Property

            Private _InstallationId As Integer
            Public ReadOnly Property InstallationId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_InstallationId)
                End Get
            End Property

            Private _ReportDate As Integer
            ''' <summary>
            ''' ReportDate has no matching Save parameter, so its value is set on the database side.
            ''' </summary>
            Public ReadOnly Property ReportDate() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_ReportDate)
                End Get
            End Property

            Private _RequestedUrl As Integer
            ''' <summary>
            ''' The URL column that Save sends with a 3000-character declared size.
            ''' </summary>
            Public ReadOnly Property RequestedUrl() As String
                Get
                    Return GartaNiaDB.GetString(_RequestedUrl)
                End Get
            End Property
        End Class
    End Class
End Namespace
