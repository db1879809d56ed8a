' Reads and writes installation records in SQL Server, taking the connection string from the
' database Provider given to the constructor. Each load method gets an open SqlDataReader from a
' private helper and wraps it in a nested class that finds column positions by name. It then
' either copies rows into new model Instance objects through the FillProperties overload that
' matches the wrapper type, or returns one column as a string. Save builds its parameter list
' itself and reads the resulting id from the procedure's RETURN value, while GetServerName runs a
' text query directly. No state is kept between calls beyond that provider.
Imports System.ComponentModel
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Database
''' <summary>
''' Database implementation of the Instance provider. Each call opens its own SqlConnection from the
''' provider's connection string and runs one stored procedure, except GetServerName, which runs a
''' plain text query.
''' </summary>
Public Class Instance
        Inherits GartaNia.Fundamentals.Model.Providers.Instance

        ''' <summary>
        ''' The provider goes to the base class and is read back through DatabaseProvider on every
        ''' call. It has to be a Database.Provider, or each method fails at the cast before any
        ''' connection is made.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the base Provider to the database provider so its ConnectionString is reachable.
        ''' CType throws InvalidCastException if the object is of another provider type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As GartaNia.Fundamentals.Model.Providers.Database.Provider
            Get
                ' Evaluated afresh on each access; every method reads it once, when it creates its
                ' SqlConnection.
                Return CType(Me.Provider, GartaNia.Fundamentals.Model.Providers.Database.Provider)
            End Get

        End Property

#Region "CRUD"
        ''' <summary>
        ''' Sends every field of the instance to the save procedure in one call and returns the id
        ''' the procedure hands back. The connection is opened just for this call and closed in the
        ''' Finally, so a failing procedure still releases it before the exception reaches the
        ''' caller. The instance passed in is changed: afterwards its InstanceId holds the returned
        ''' id.
        ''' </summary>
        Public Overrides Function Save(ByVal instance As GartaNia.Fundamentals.Model.Instance, ByVal addGartaniaMasterPrefix As Boolean) As Integer

            ' A new connection is made on each call; ADO.NET connection pooling reuses the
            ' physical connection for the same connection string.
            Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            ' Example: with addGartaniaMasterPrefix True the command text becomes
            ' gartaniamaster.Installation_Save, and with False it stays Installation_Save.
            Dim procedureName As String = "Installation_Save"
            ' When the flag is set, the procedure is called through the gartaniamaster schema.
            ' Otherwise SQL Server resolves the bare name through the caller's default schema.
            ' Only Save and LoadAll offer this choice; the other lookups always use the bare name.
            If (addGartaniaMasterPrefix) Then procedureName = "gartaniamaster." + procedureName

            ' The command text is only the procedure name. The CommandType that makes SqlClient
            ' treat it as a procedure is set further down, which works as long as it happens
            ' before ExecuteNonQuery.
            Dim cm As New SqlCommand(procedureName, cn)

            ' Parameters bind by name, not by position. The order here does not matter, but each
            ' name must match the procedure's declaration exactly. A property that is Nothing
            ' leaves the value unset, which SqlClient sends as not supplied rather than as NULL,
            ' so that parameter needs a default in the procedure.
            With cm.Parameters
                ' Int needs no size and takes InstanceId unchanged, whatever value the object
                ' holds before this call.
                .Add("@Id", SqlDbType.Int).Value = instance.InstanceId
                ' The given size caps how many characters are sent for each value. A longer value
                ' is cut to that length before it reaches the server.
                .Add("@DatabaseName", SqlDbType.NVarChar, 50).Value = instance.DatabaseName
                ' Description allows 200 characters, the widest limit apart from the 255 used for
                ' the URL, directory service and connection string values.
                .Add("@Description", SqlDbType.NVarChar, 200).Value = instance.Description
                ' Example of the size cap: a 300-character WebServerURL reaches the procedure as
                ' its first 255 characters.
                .Add("@WebServerURL", SqlDbType.NVarChar, 255).Value = instance.WebServerURL
                .Add("@IndexServiceServerName", SqlDbType.NVarChar, 50).Value = instance.IndexServiceServerName
                .Add("@NotificationServiceServerName", SqlDbType.NVarChar, 50).Value = instance.NotificationServiceServerName
                .Add("@ActiveDirectoryService", SqlDbType.NVarChar, 255).Value = instance.ActiveDirectoryService
                ' The parameter and the reader column both use the short name DtSearchIndexing,
                ' while the property is DtSearchIndexingServiceServerName. A rename has to touch
                ' the procedure, this line, the wrappers and all three FillProperties overloads.
                .Add("@DtSearchIndexing", SqlDbType.NVarChar, 50).Value = instance.DtSearchIndexingServiceServerName
                .Add("@WorkflowServerName", SqlDbType.NVarChar, 50).Value = instance.WorkflowServerName
                .Add("@DocumentImportServiceServerName", SqlDbType.NVarChar, 50).Value = instance.DocumentImportServiceServerName
                .Add("@ReplyServerName", SqlDbType.NVarChar, 50).Value = instance.ReplyServerName
                .Add("@ImageIndexingServerName", SqlDbType.NVarChar, 50).Value = instance.ImageIndexingServerName
                ' Sent as TIFFCreationServiceName but read back from the column
                ' TIFFCreationServerName. The two names are not interchangeable.
                .Add("@TIFFCreationServiceName", SqlDbType.NVarChar, 50).Value = instance.TIFFCreationServerName
                .Add("@PropertyMonitorServerName", SqlDbType.NVarChar, 50).Value = instance.PropertyMonitorServerName
                .Add("@AutomaticDiscardingServiceServerName", SqlDbType.NVarChar, 50).Value = instance.AutomaticDiscardingServiceServerName
                ' This is the connection string stored on the installation record itself, not the
                ' provider's connection string that opens cn; this method never connects with it.
                .Add("@ConnectionString", SqlDbType.NVarChar, 255).Value = instance.ConnectionString
                .Add("@VideoConversionServer", SqlDbType.NVarChar, 50).Value = instance.VideoConversionServer
                .Add("@CVRImporterServerName", SqlDbType.NVarChar, 50).Value = instance.CVRImporterServerName
                .Add("@MailRoomImportServerName", SqlDbType.NVarChar, 50).Value = instance.MailRoomImportServerName
                .Add("@DNWENotificationServiceServerName", SqlDbType.NVarChar, 50).Value = instance.DNWENotificationServiceServerName
                .Add("@MobileAlertsService", SqlDbType.NVarChar, 50).Value = instance.MobileAlertsService
                ' This is the last input parameter. A new property on the model is saved only once
                ' a matching line is added here and the procedure declares that parameter.
                .Add("@SigningService", SqlDbType.NVarChar, 50).Value = instance.SigningService
                ' A ReturnValue parameter takes no input and must be Int, because a SQL Server
                ' RETURN value is always an integer. Its direction binds it to the RETURN value,
                ' and its name is only used to read it back.
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With

            ' Must be set before execution so that SqlClient calls the name as a procedure and
            ' binds the named parameters, including the ReturnValue one, to its arguments and
            ' RETURN value.
            cm.CommandType = CommandType.StoredProcedure
            Try
                ' Opening inside the Try means a failed Open still runs the Close in Finally;
                ' closing a connection that never opened does nothing.
                cn.Open()
                ' The affected-row count that ExecuteNonQuery returns is not used. The only result
                ' taken from the call is the RETURN value.
                cm.ExecuteNonQuery()
            Finally
                ' Close hands the physical connection back to the pool. It runs on success and on
                ' failure, but the lines after End Try run only when no exception was thrown.
                cn.Close()
            End Try

            ' The id comes back as the procedure's RETURN value. SqlClient fills that in once
            ' ExecuteNonQuery completes, so it can still be read after the connection is closed.
            ' It is written back onto the instance, so the next Save sends it as @Id.
            instance.InstanceId = CType(cm.Parameters("@ReturnId").Value, Integer)

            ' Reached only after a successful execution. After Close, this just releases the
            ' connection object.
            cn.Dispose()

            ' Example: if the procedure ends with RETURN 42, InstanceId becomes 42 and 42 is
            ' returned. A procedure that finishes without a RETURN statement gives 0, which then
            ' overwrites the id on the instance.
            Return instance.InstanceId

        End Function

        ''' <summary>
        ''' Loads every installation row into a new list, and an empty result gives an empty list.
        ''' Each instance is bound to this database provider.
        ''' </summary>
        Public Overrides Function LoadAll(ByVal addGartaniaMasterPrefix As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Instance)
            ' The list is created before the query runs, so a result with no rows still returns
            ' this empty list rather than Nothing.
            Dim instanceList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Instance)
            ' Declared outside the Try so the Finally can see it.
            Dim dr As Instance_LoadAll

            Try
                ' The helper opens the connection and starts the query. The wrapper takes over the
                ' reader, so from here on closing dr is what ends the query and frees the
                ' connection.
                dr = New Instance_LoadAll(Instance_LoadAll_DR(addGartaniaMasterPrefix))
                ' Read moves to the next row and returns False once the rows run out. With no rows
                ' the loop body never runs.
                While (dr.Read)
                    ' A new object is made for each row and bound to the same provider, so values
                    ' from one row never carry into the next.
                    Dim instance As New GartaNia.Fundamentals.Model.Instance(Me.DatabaseProvider)
                    ' Resolves to the Instance_LoadAll overload, the only one that also copies the
                    ' ID column.
                    FillProperties(instance, dr)
                    ' The list keeps the order in which the procedure returns its rows.
                    instanceList.Add(instance)
                End While
            Catch ex As Exception
                Throw ex
            Finally
                ' dr is Nothing only when creating the reader or its wrapper failed, and then
                ' there is nothing to close. Closing the reader also closes its connection.
                If (Not dr Is Nothing) Then dr.Close()
            End Try

            ' The instances hold copied values only, so they stay usable after the reader has been
            ' closed.
            Return instanceList
        End Function

        ''' <summary>
        ''' Opens a connection and starts the select-all procedure, returning the reader positioned
        ''' before the first row. The prefix works as in Save: True gives
        ''' gartaniamaster.Installation_SelectAll.
        ''' </summary>
        Private Function Instance_LoadAll_DR(ByVal addGartaniaMasterPrefix As Boolean) As SqlDataReader

            Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim procedureName As String = "Installation_SelectAll"
            If (addGartaniaMasterPrefix) Then procedureName = "gartaniamaster." + procedureName

            Dim cm As New SqlCommand(procedureName, cn)
            cm.CommandType = CommandType.StoredProcedure
            ' ExecuteReader needs an open connection, so Open has to come first.
            cn.Open()
            ' CommandBehavior.CloseConnection hands the connection to the reader. The connection
            ' is still open when this returns and is closed only when the reader is closed, so
            ' every caller must close the reader in a Finally.
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Copies every column of the current LoadAll row into the instance, overwriting whatever
        ''' it held. Call it only after Read has returned True, because each property reads the row
        ''' the reader is on. Overload resolution picks this version from the compile-time type of
        ''' dr.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Instance, ByVal dr As Instance_LoadAll)
            ' ID is read through GetInteger, the only non-string column in this wrapper; all other
            ' properties go through GetString.
            ObjectData.InstanceId = dr.ID
            ObjectData.DatabaseName = dr.DatabaseName
            ObjectData.Description = dr.Description
            ObjectData.WebServerURL = dr.WebServerURL
            ObjectData.IndexServiceServerName = dr.IndexServiceServerName
            ObjectData.NotificationServiceServerName = dr.NotificationServiceServerName
            ObjectData.ActiveDirectoryService = dr.ActiveDirectoryService
            ObjectData.DtSearchIndexingServiceServerName = dr.DtSearchIndexing
            ObjectData.WorkflowServerName = dr.WorkflowServerName
            ObjectData.DocumentImportServiceServerName = dr.DocumentImportServiceServerName
            ObjectData.ReplyServerName = dr.ReplyServerName
            ObjectData.ImageIndexingServerName = dr.ImageIndexingServerName
            ObjectData.TIFFCreationServerName = dr.TIFFCreationServerName
            ObjectData.PropertyMonitorServerName = dr.PropertyMonitorServerName
            ObjectData.AutomaticDiscardingServiceServerName = dr.AutomaticDiscardingServiceServerName
            ' The record's own connection string, copied as text. Nothing in this class opens a
            ' connection with it.
            ObjectData.ConnectionString = dr.ConnectionString
            ObjectData.VideoConversionServer = dr.VideoConversionServer
            ObjectData.CVRImporterServerName = dr.CVRImporterServerName
            ObjectData.MailRoomImportServerName = dr.MailRoomImportServerName
            ObjectData.DNWENotificationServiceServerName = dr.DNWENotificationServiceServerName
            ObjectData.MobileAlertsService = dr.MobileAlertsService
            ' Properties on the model that are not listed here keep whatever value the new
            ' Instance starts with.
            ObjectData.SigningService = dr.SigningService
        End Sub

        ''' <summary>
        ''' Returns every installation the procedure finds for the computer name. The list is empty,
        ''' never Nothing, when there is no match.
        ''' </summary>
        Public Overrides Function LoadByComputerName(ByVal computerName As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Instance)
            ' Despite its name, this list holds Instance objects, one for each row returned.
            Dim ParameterList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Instance)

            Dim dr As Instance_LoadByComputerName

            Try
                ' Same pattern as LoadAll: the helper opens the reader and the wrapper wraps it,
                ' so closing dr in the Finally also closes the connection. An exception from the
                ' loop reaches the caller once the Finally has run.
                dr = New Instance_LoadByComputerName(Instance_LoadByComputerName_DR(computerName))
                While (dr.Read)
                    ' Each row becomes a new Instance bound to this provider.
                    Dim Parameter As New GartaNia.Fundamentals.Model.Instance(Me.DatabaseProvider)
                    ' Resolves to the Instance_LoadByComputerName overload. That overload leaves
                    ' InstanceId as the new Instance sets it, so a later Save of such an object
                    ' sends that value as @Id.
                    FillProperties(Parameter, dr)
                    ' Every matching row is kept, in the order the procedure returns them.
                    ParameterList.Add(Parameter)
                End While
            Finally
                If (Not dr Is Nothing) Then dr.Close()
            End Try

            Return ParameterList
        End Function

        ''' <summary>
        ''' Opens a connection and starts the computer-name procedure with its single argument. It
        ''' returns the open reader with CloseConnection, so the caller's Close on the wrapper also
        ''' closes this connection. Unlike Save and LoadAll, it has no schema prefix option.
        ''' </summary>
        Private Function Instance_LoadByComputerName_DR(ByVal computerName As String) As SqlDataReader
            Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Installation_SelectByComputerName", cn)
            ' Sproc Parameter Definitions
            cm.Parameters.Add("@computerName", SqlDbType.VarChar, 50).Value = computerName
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            ' The connection stays open after this returns and is released only when the caller
            ' closes the reader.
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Same mapping as the LoadAll overload except InstanceId. That is not assigned, because
        ''' this result set exposes no ID column.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Instance, ByVal dr As Instance.Instance_LoadByComputerName)
            ' If the procedure starts returning ID, that column has to be added to
            ' Instance_LoadByComputerName and assigned here before instances from this path carry
            ' their id.
            ObjectData.DatabaseName = dr.DatabaseName
            ObjectData.Description = dr.Description
            ObjectData.WebServerURL = dr.WebServerURL
            ObjectData.IndexServiceServerName = dr.IndexServiceServerName
            ObjectData.NotificationServiceServerName = dr.NotificationServiceServerName
            ObjectData.ActiveDirectoryService = dr.ActiveDirectoryService
            ObjectData.DtSearchIndexingServiceServerName = dr.DtSearchIndexing
            ObjectData.WorkflowServerName = dr.WorkflowServerName
            ObjectData.DocumentImportServiceServerName = dr.DocumentImportServiceServerName
            ObjectData.ReplyServerName = dr.ReplyServerName
            ObjectData.ImageIndexingServerName = dr.ImageIndexingServerName
            ObjectData.TIFFCreationServerName = dr.TIFFCreationServerName
            ObjectData.PropertyMonitorServerName = dr.PropertyMonitorServerName
            ObjectData.AutomaticDiscardingServiceServerName = dr.AutomaticDiscardingServiceServerName
            ObjectData.ConnectionString = dr.ConnectionString
            ObjectData.VideoConversionServer = dr.VideoConversionServer
            ObjectData.CVRImporterServerName = dr.CVRImporterServerName
            ObjectData.MailRoomImportServerName = dr.MailRoomImportServerName
            ObjectData.DNWENotificationServiceServerName = dr.DNWENotificationServiceServerName
            ObjectData.MobileAlertsService = dr.MobileAlertsService
            ObjectData.SigningService = dr.SigningService
        End Sub

        ''' <summary>
        ''' Returns the first matching installation, or Nothing when no row matches. Only the first
        ''' row is read, even if the procedure returns more.
        ''' </summary>
        Public Overrides Function LoadByDatabaseName(ByVal databaseName As String) As GartaNia.Fundamentals.Model.Instance
            ' Declared outside the Try so the Finally can close it.
            Dim dr As Instance_LoadByDatabaseName
            ' Assigned only when a row is read. It is therefore Nothing when the procedure returns
            ' no rows, and that is what the method returns.
            Dim objectData As GartaNia.Fundamentals.Model.Instance

            Try
                ' The helper starts the database-name procedure, and from here the wrapper owns
                ' the reader.
                dr = New Instance_LoadByDatabaseName(Instance_LoadByDatabaseName_DR(databaseName))
                ' This is an If rather than a While, so a second or later row is never read and is
                ' dropped when the reader closes.
                If (dr.Read) Then
                    objectData = New GartaNia.Fundamentals.Model.Instance(Me.DatabaseProvider)
                    ' Picks the Instance_LoadByDatabaseName overload, so InstanceId stays as the
                    ' new Instance sets it.
                    FillProperties(objectData, dr)
                End If
            Finally
                If (Not dr Is Nothing) Then dr.Close()
            End Try
            ' Returned after the Finally has closed the reader. The object holds copied values
            ' only.
            Return objectData
        End Function

        ''' <summary>
        ''' Opens a connection and starts the database-name procedure, returning the open reader
        ''' that the caller must close. As with the computer-name lookup, there is no schema prefix
        ''' option.
        ''' </summary>
        Private Function Instance_LoadByDatabaseName_DR(ByVal databaseName As String) As SqlDataReader
            Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Installation_SelectByDatabaseName", cn)
            ' Sproc Parameter Definitions
            cm.Parameters.Add("@databaseName", SqlDbType.VarChar, 50).Value = databaseName
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Same mapping as the LoadByComputerName overload. InstanceId is not assigned here either,
        ''' since this wrapper reads no ID column.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Instance, ByVal dr As Instance.Instance_LoadByDatabaseName)
            ' These assignments match the computer-name overload one for one, so a column change
            ' shared by both procedures needs the same edit in each.
            ObjectData.DatabaseName = dr.DatabaseName
            ObjectData.Description = dr.Description
            ObjectData.WebServerURL = dr.WebServerURL
            ObjectData.IndexServiceServerName = dr.IndexServiceServerName
            ObjectData.NotificationServiceServerName = dr.NotificationServiceServerName
            ObjectData.ActiveDirectoryService = dr.ActiveDirectoryService
            ObjectData.DtSearchIndexingServiceServerName = dr.DtSearchIndexing
            ObjectData.WorkflowServerName = dr.WorkflowServerName
            ObjectData.DocumentImportServiceServerName = dr.DocumentImportServiceServerName
            ObjectData.ReplyServerName = dr.ReplyServerName
            ObjectData.ImageIndexingServerName = dr.ImageIndexingServerName
            ObjectData.TIFFCreationServerName = dr.TIFFCreationServerName
            ObjectData.PropertyMonitorServerName = dr.PropertyMonitorServerName
            ObjectData.AutomaticDiscardingServiceServerName = dr.AutomaticDiscardingServiceServerName
            ObjectData.ConnectionString = dr.ConnectionString
            ObjectData.VideoConversionServer = dr.VideoConversionServer
            ObjectData.CVRImporterServerName = dr.CVRImporterServerName
            ObjectData.MailRoomImportServerName = dr.MailRoomImportServerName
            ObjectData.DNWENotificationServiceServerName = dr.DNWENotificationServiceServerName
            ObjectData.MobileAlertsService = dr.MobileAlertsService
            ObjectData.SigningService = dr.SigningService
        End Sub

        ''' <summary>
        ''' Returns the LoginPassword column of the first row, or String.Empty when the procedure
        ''' returns no row.
        ''' </summary>
        Public Overrides Function LoadMasterPassword() As String
            ' Declared outside the Try so the Finally can close it.
            Dim dr As Instance_LoadMasterPassword
            ' Starts as String.Empty, which is what the caller gets when the procedure returns no
            ' row.
            Dim password As String = String.Empty

            Try
                ' The helper opens the reader, and the wrapper locates the LoginPassword column on
                ' it.
                dr = New Instance_LoadMasterPassword(Instance_LoadMasterPassword_DR())
                ' Only the first row is used; any further rows are dropped when the reader closes.
                If (dr.Read) Then
                    ' Whatever GetString yields for the column is returned as it is, with no
                    ' trimming or checking.
                    password = dr.LoginPassword
                End If
            Finally
                If (Not dr Is Nothing) Then dr.Close()
            End Try
            Return password
        End Function

        ''' <summary>
        ''' Opens a connection and starts the master password procedure, which takes no arguments.
        ''' It returns the reader with CloseConnection, so closing it in LoadMasterPassword also
        ''' releases the connection.
        ''' </summary>
        Private Function Instance_LoadMasterPassword_DR() As SqlDataReader
            Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Installation_SelectMasterPassword", cn)
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Returns the Port column of the first row as text, or String.Empty when there is no row.
        ''' Any numeric conversion is left to the caller.
        ''' </summary>
        Public Overrides Function LoadServerPort() As String
            Dim dr As Instance_LoadServerPort
            ' Starts as String.Empty, so having no row yields an empty string rather than Nothing
            ' or a number.
            Dim port As String = String.Empty

            Try
                ' The wrapper locates the Port column on the reader the helper opened.
                dr = New Instance_LoadServerPort(Instance_LoadServerPort_DR())
                ' Only the first row is read.
                If (dr.Read) Then
                    port = dr.Port
                End If
            Finally
                If (Not dr Is Nothing) Then dr.Close()
            End Try
            Return port
        End Function

        ''' <summary>
        ''' Opens a connection and starts the port procedure with no arguments. Its name begins with
        ''' Installation_Load, unlike the Installation_Select names of the other lookups, so it has
        ''' to be matched exactly.
        ''' </summary>
        Private Function Instance_LoadServerPort_DR() As SqlDataReader
            Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Installation_LoadServerPort", cn)
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Asks the server for its own name through a text query. It returns the first column of
        ''' the first row as a string, or String.Empty when no row comes back. Unlike the other
        ''' lookups, it handles the reader directly, with no wrapper class.
        ''' </summary>
        Public Overrides Function GetServerName() As String
            Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            ' @@servername is a built-in SQL Server value, so no procedure and no parameters are
            ' needed.
            Dim cm As New SqlCommand("select @@servername", cn)
            cm.CommandType = CommandType.Text
            Dim dr As SqlDataReader
            ' Returned unchanged when Read finds no row.
            Dim serverName As String = String.Empty

            Try
                ' Opened inside the Try so the Finally runs even if Open fails; dr is still
                ' Nothing then.
                cn.Open()
                ' The reader owns the connection through CloseConnection, so closing the reader
                ' also closes the connection.
                dr = cm.ExecuteReader(CommandBehavior.CloseConnection)
                ' The query yields one row with one column, so the first row and column index 0
                ' are all that is read.
                If dr.Read() Then
                    ' @@SERVERNAME can be NULL. DBNull.ToString gives an empty string, so the
                    ' method then returns String.Empty.
                    serverName = dr(0).ToString()
                End If
            Finally
                ' The state check skips Close when the connection never opened.
                If cn IsNot Nothing AndAlso cn.State = ConnectionState.Open Then cn.Close()
                ' Runs after the connection has been closed directly. When the reader exists,
                ' closing it releases its resources.
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return serverName
        End Function

#End Region

#Region "Integrity Functions"

#Region "Instance_LoadAll et al"

        ''' <summary>
        ''' Wrapper over the LoadAll result set. GetOrdinal stores the position of each column by
        ''' name, and the properties read the current row at those positions. Column order in the
        ''' result set does not matter, but every name must be present.
        ''' </summary>
        Private Class Instance_LoadAll
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' The reader is handed to the shared base class, whose SQLDataReader, GetString and
            ''' GetInteger members are used below.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Each field holds a column position found by GetOrdinal, not a value. Until
            ''' GetOrdinal runs they are all 0, so every property would read the first column.
            ''' </summary>
            Private _ID As Integer
            Private _DatabaseName As Integer
            Private _Description As Integer
            Private _WebServerURL As Integer
            Private _IndexServiceServerName As Integer
            Private _NotificationServiceServerName As Integer
            Private _ActiveDirectoryService As Integer
            Private _DtSearchIndexing As Integer
            Private _WorkflowServerName As Integer
            Private _DocumentImportServiceServerName As Integer
            Private _ReplyServerName As Integer
            Private _ImageIndexingServerName As Integer
            Private _TIFFCreationServerName As Integer
            Private _PropertyMonitorServerName As Integer
            Private _AutomaticDiscardingServiceServerName As Integer
            Private _ConnectionString As Integer
            Private _VideoConversionServer As Integer
            Private _CVRImporterServerName As Integer
            Private _MailRoomImportServerName As Integer
            Private _DNWENotificationServiceServerName As Integer
            Private _MobileAlertsService As Integer
            Private _SigningService As Integer
            ''' <summary>
            ''' Looks up all 22 column positions by name, so the properties below read by position
            ''' rather than by name.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' SqlDataReader.GetOrdinal throws IndexOutOfRangeException when a column is
                ' missing, so the procedure must return each of these names. A case-sensitive
                ' match is tried first, then a case-insensitive one.
                _ID = SQLDataReader.GetOrdinal("ID")
                _DatabaseName = SQLDataReader.GetOrdinal("DatabaseName")
                _Description = SQLDataReader.GetOrdinal("Description")
                _WebServerURL = SQLDataReader.GetOrdinal("WebServerURL")
                _IndexServiceServerName = SQLDataReader.GetOrdinal("IndexServiceServerName")
                _NotificationServiceServerName = SQLDataReader.GetOrdinal("NotificationServiceServerName")
                _ActiveDirectoryService = SQLDataReader.GetOrdinal("ActiveDirectoryService")
                _DtSearchIndexing = SQLDataReader.GetOrdinal("DtSearchIndexing")
                _WorkflowServerName = SQLDataReader.GetOrdinal("WorkflowServerName")
                _DocumentImportServiceServerName = SQLDataReader.GetOrdinal("DocumentImportServiceServerName")
                _ReplyServerName = SQLDataReader.GetOrdinal("ReplyServerName")
                _ImageIndexingServerName = SQLDataReader.GetOrdinal("ImageIndexingServerName")
                _TIFFCreationServerName = SQLDataReader.GetOrdinal("TIFFCreationServerName")
                _PropertyMonitorServerName = SQLDataReader.GetOrdinal("PropertyMonitorServerName")
                _AutomaticDiscardingServiceServerName = SQLDataReader.GetOrdinal("AutomaticDiscardingServiceServerName")
                ' The stored connection string column of the record. FillProperties copies it into
                ' Instance.ConnectionString.
                _ConnectionString = SQLDataReader.GetOrdinal("ConnectionString")
                _VideoConversionServer = SQLDataReader.GetOrdinal("VideoConversionServer")
                _CVRImporterServerName = SQLDataReader.GetOrdinal("CVRImporterServerName")
                _MailRoomImportServerName = SQLDataReader.GetOrdinal("MailRoomImportServerName")
                _DNWENotificationServiceServerName = SQLDataReader.GetOrdinal("DNWENotificationServiceServerName")
                _MobileAlertsService = SQLDataReader.GetOrdinal("MobileAlertsService")
                _SigningService = SQLDataReader.GetOrdinal("SigningService")
            End Sub
            ''' <summary>
            ''' The only Integer property of the wrapper. It reads through GetInteger, while every
            ''' other property uses GetString.
            ''' </summary>
            Public ReadOnly Property ID() As Integer
                Get
                    Return GetInteger(_ID)
                End Get
            End Property
            Public ReadOnly Property DatabaseName() As String
                Get
                    Return GetString(_DatabaseName)
                End Get
            End Property
            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property
            Public ReadOnly Property WebServerURL() As String
                Get
                    Return GetString(_WebServerURL)
                End Get
            End Property
            Public ReadOnly Property IndexServiceServerName() As String
                Get
                    Return GetString(_IndexServiceServerName)
                End Get
            End Property
            Public ReadOnly Property NotificationServiceServerName() As String
                Get
                    Return GetString(_NotificationServiceServerName)
                End Get
            End Property
            Public ReadOnly Property ActiveDirectoryService() As String
                Get
                    Return GetString(_ActiveDirectoryService)
                End Get
            End Property
            ''' <summary>
            ''' Keeps the short column name, and FillProperties maps it onto
            ''' DtSearchIndexingServiceServerName.
            ''' </summary>
            Public ReadOnly Property DtSearchIndexing() As String
                Get
                    Return GetString(_DtSearchIndexing)
                End Get
            End Property
            Public ReadOnly Property WorkflowServerName() As String
                Get
                    Return GetString(_WorkflowServerName)
                End Get
            End Property
            Public ReadOnly Property DocumentImportServiceServerName() As String
                Get
                    Return GetString(_DocumentImportServiceServerName)
                End Get
            End Property
            Public ReadOnly Property ReplyServerName() As String
                Get
                    Return GetString(_ReplyServerName)
                End Get
            End Property
            Public ReadOnly Property ImageIndexingServerName() As String
                Get
                    Return GetString(_ImageIndexingServerName)
                End Get
            End Property
            Public ReadOnly Property TIFFCreationServerName() As String
                Get
                    Return GetString(_TIFFCreationServerName)
                End Get
            End Property
            Public ReadOnly Property PropertyMonitorServerName() As String
                Get
                    Return GetString(_PropertyMonitorServerName)
                End Get
            End Property

            Public ReadOnly Property AutomaticDiscardingServiceServerName() As String
                Get
                    Return GetString(_AutomaticDiscardingServiceServerName)
                End Get
            End Property

            ''' <summary>
            ''' Reads the record's stored connection string as text, like the other string columns.
            ''' </summary>
            Public ReadOnly Property ConnectionString() As String
                Get
                    Return GetString(_ConnectionString)
                End Get
            End Property

            Public ReadOnly Property VideoConversionServer() As String
                Get
                    Return GetString(_VideoConversionServer)
                End Get
            End Property
            Public ReadOnly Property CVRImporterServerName() As String
                Get
                    Return GetString(_CVRImporterServerName)
                End Get
            End Property
            Public ReadOnly Property MailRoomImportServerName() As String
                Get
                    Return GetString(_MailRoomImportServerName)
                End Get
            End Property
            Public ReadOnly Property DNWENotificationServiceServerName() As String
                Get
                    Return GetString(_DNWENotificationServiceServerName)
                End Get
            End Property
            Public ReadOnly Property MobileAlertsService() As String
                Get
                    Return GetString(_MobileAlertsService)
                End Get
            End Property
            Public ReadOnly Property SigningService() As String
                Get
                    Return GetString(_SigningService)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Same columns as Instance_LoadAll minus ID. A column added to the procedure has to be
        ''' added here, in GetOrdinal and in the matching FillProperties.
        ''' </summary>
        Private Class Instance_LoadByComputerName
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Same constructor as Instance_LoadAll. The reader comes from
            ''' Instance_LoadByComputerName_DR.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' There are 21 position fields here: the LoadAll set without _ID.
            ''' </summary>
            Private _DatabaseName As Integer
            Private _Description As Integer
            Private _WebServerURL As Integer
            Private _IndexServiceServerName As Integer
            Private _NotificationServiceServerName As Integer
            Private _ActiveDirectoryService As Integer
            Private _DtSearchIndexing As Integer
            Private _WorkflowServerName As Integer
            Private _DocumentImportServiceServerName As Integer
            Private _ReplyServerName As Integer
            Private _ImageIndexingServerName As Integer
            Private _TIFFCreationServerName As Integer
            Private _PropertyMonitorServerName As Integer
            Private _AutomaticDiscardingServiceServerName As Integer
            Private _ConnectionString As Integer
            Private _VideoConversionServer As Integer
            Private _CVRImporterServerName As Integer
            Private _MailRoomImportServerName As Integer
            Private _DNWENotificationServiceServerName As Integer
            Private _MobileAlertsService As Integer
            Private _SigningService As Integer
            ''' <summary>
            ''' Same lookups as Instance_LoadAll minus ID, so this procedure's result set can leave
            ''' out an ID column without failing here.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DatabaseName = SQLDataReader.GetOrdinal("DatabaseName")
                _Description = SQLDataReader.GetOrdinal("Description")
                _WebServerURL = SQLDataReader.GetOrdinal("WebServerURL")
                _IndexServiceServerName = SQLDataReader.GetOrdinal("IndexServiceServerName")
                _NotificationServiceServerName = SQLDataReader.GetOrdinal("NotificationServiceServerName")
                _ActiveDirectoryService = SQLDataReader.GetOrdinal("ActiveDirectoryService")
                _DtSearchIndexing = SQLDataReader.GetOrdinal("DtSearchIndexing")
                _WorkflowServerName = SQLDataReader.GetOrdinal("WorkflowServerName")
                _DocumentImportServiceServerName = SQLDataReader.GetOrdinal("DocumentImportServiceServerName")
                _ReplyServerName = SQLDataReader.GetOrdinal("ReplyServerName")
                _ImageIndexingServerName = SQLDataReader.GetOrdinal("ImageIndexingServerName")
                _TIFFCreationServerName = SQLDataReader.GetOrdinal("TIFFCreationServerName")
                _PropertyMonitorServerName = SQLDataReader.GetOrdinal("PropertyMonitorServerName")
                _AutomaticDiscardingServiceServerName = SQLDataReader.GetOrdinal("AutomaticDiscardingServiceServerName")
                _ConnectionString = SQLDataReader.GetOrdinal("ConnectionString")
                _VideoConversionServer = SQLDataReader.GetOrdinal("VideoConversionServer")
                _CVRImporterServerName = SQLDataReader.GetOrdinal("CVRImporterServerName")
                _MailRoomImportServerName = SQLDataReader.GetOrdinal("MailRoomImportServerName")
                _DNWENotificationServiceServerName = SQLDataReader.GetOrdinal("DNWENotificationServiceServerName")
                _MobileAlertsService = SQLDataReader.GetOrdinal("MobileAlertsService")
                _SigningService = SQLDataReader.GetOrdinal("SigningService")
            End Sub
            ''' <summary>
            ''' Each property reads its stored position on the row the reader is on, through
            ''' GetString.
            ''' </summary>
            Public ReadOnly Property DatabaseName() As String
                Get
                    Return GetString(_DatabaseName)
                End Get
            End Property
            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property
            Public ReadOnly Property WebServerURL() As String
                Get
                    Return GetString(_WebServerURL)
                End Get
            End Property
            Public ReadOnly Property IndexServiceServerName() As String
                Get
                    Return GetString(_IndexServiceServerName)
                End Get
            End Property
            Public ReadOnly Property NotificationServiceServerName() As String
                Get
                    Return GetString(_NotificationServiceServerName)
                End Get
            End Property
            Public ReadOnly Property ActiveDirectoryService() As String
                Get
                    Return GetString(_ActiveDirectoryService)
                End Get
            End Property
            Public ReadOnly Property DtSearchIndexing() As String
                Get
                    Return GetString(_DtSearchIndexing)
                End Get
            End Property
            Public ReadOnly Property WorkflowServerName() As String
                Get
                    Return GetString(_WorkflowServerName)
                End Get
            End Property
            Public ReadOnly Property DocumentImportServiceServerName() As String
                Get
                    Return GetString(_DocumentImportServiceServerName)
                End Get
            End Property
            Public ReadOnly Property ReplyServerName() As String
                Get
                    Return GetString(_ReplyServerName)
                End Get
            End Property
            Public ReadOnly Property ImageIndexingServerName() As String
                Get
                    Return GetString(_ImageIndexingServerName)
                End Get
            End Property
            Public ReadOnly Property TIFFCreationServerName() As String
                Get
                    Return GetString(_TIFFCreationServerName)
                End Get
            End Property
            Public ReadOnly Property PropertyMonitorServerName() As String
                Get
                    Return GetString(_PropertyMonitorServerName)
                End Get
            End Property

            Public ReadOnly Property AutomaticDiscardingServiceServerName() As String
                Get
                    Return GetString(_AutomaticDiscardingServiceServerName)
                End Get
            End Property

            Public ReadOnly Property ConnectionString() As String
                Get
                    Return GetString(_ConnectionString)
                End Get
            End Property

            Public ReadOnly Property VideoConversionServer() As String
                Get
                    Return GetString(_VideoConversionServer)
                End Get
            End Property
            Public ReadOnly Property CVRImporterServerName() As String
                Get
                    Return GetString(_CVRImporterServerName)
                End Get
            End Property
            Public ReadOnly Property MailRoomImportServerName() As String
                Get
                    Return GetString(_MailRoomImportServerName)
                End Get
            End Property
            Public ReadOnly Property DNWENotificationServiceServerName() As String
                Get
                    Return GetString(_DNWENotificationServiceServerName)
                End Get
            End Property
            Public ReadOnly Property MobileAlertsService() As String
                Get
                    Return GetString(_MobileAlertsService)
                End Get
            End Property
            Public ReadOnly Property SigningService() As String
                Get
                    Return GetString(_SigningService)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Same shape as Instance_LoadByComputerName. Each procedure has its own wrapper, so a
        ''' column change in one procedure only touches its wrapper and its FillProperties overload.
        ''' </summary>
        Private Class Instance_LoadByDatabaseName
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' The reader comes from Instance_LoadByDatabaseName_DR.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Same 21 position fields as the computer-name wrapper.
            ''' </summary>
            Private _DatabaseName As Integer
            Private _Description As Integer
            Private _WebServerURL As Integer
            Private _IndexServiceServerName As Integer
            Private _NotificationServiceServerName As Integer
            Private _ActiveDirectoryService As Integer
            Private _DtSearchIndexing As Integer
            Private _WorkflowServerName As Integer
            Private _DocumentImportServiceServerName As Integer
            Private _ReplyServerName As Integer
            Private _ImageIndexingServerName As Integer
            Private _TIFFCreationServerName As Integer
            Private _PropertyMonitorServerName As Integer
            Private _AutomaticDiscardingServiceServerName As Integer
            Private _ConnectionString As Integer
            Private _VideoConversionServer As Integer
            Private _CVRImporterServerName As Integer
            Private _MailRoomImportServerName As Integer
            Private _DNWENotificationServiceServerName As Integer
            Private _MobileAlertsService As Integer
            Private _SigningService As Integer
            ''' <summary>
            ''' Needs the same 21 column names as the computer-name lookup. A name missing from this
            ''' procedure's result makes GetOrdinal throw IndexOutOfRangeException.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DatabaseName = SQLDataReader.GetOrdinal("DatabaseName")
                _Description = SQLDataReader.GetOrdinal("Description")
                _WebServerURL = SQLDataReader.GetOrdinal("WebServerURL")
                _IndexServiceServerName = SQLDataReader.GetOrdinal("IndexServiceServerName")
                _NotificationServiceServerName = SQLDataReader.GetOrdinal("NotificationServiceServerName")
                _ActiveDirectoryService = SQLDataReader.GetOrdinal("ActiveDirectoryService")
                _DtSearchIndexing = SQLDataReader.GetOrdinal("DtSearchIndexing")
                _WorkflowServerName = SQLDataReader.GetOrdinal("WorkflowServerName")
                _DocumentImportServiceServerName = SQLDataReader.GetOrdinal("DocumentImportServiceServerName")
                _ReplyServerName = SQLDataReader.GetOrdinal("ReplyServerName")
                _ImageIndexingServerName = SQLDataReader.GetOrdinal("ImageIndexingServerName")
                _TIFFCreationServerName = SQLDataReader.GetOrdinal("TIFFCreationServerName")
                _PropertyMonitorServerName = SQLDataReader.GetOrdinal("PropertyMonitorServerName")
                _AutomaticDiscardingServiceServerName = SQLDataReader.GetOrdinal("AutomaticDiscardingServiceServerName")
                _ConnectionString = SQLDataReader.GetOrdinal("ConnectionString")
                _VideoConversionServer = SQLDataReader.GetOrdinal("VideoConversionServer")
                _CVRImporterServerName = SQLDataReader.GetOrdinal("CVRImporterServerName")
                _MailRoomImportServerName = SQLDataReader.GetOrdinal("MailRoomImportServerName")
                _DNWENotificationServiceServerName = SQLDataReader.GetOrdinal("DNWENotificationServiceServerName")
                _MobileAlertsService = SQLDataReader.GetOrdinal("MobileAlertsService")
                _SigningService = SQLDataReader.GetOrdinal("SigningService")
            End Sub
            ''' <summary>
            ''' Read through GetString, like every property of this wrapper.
            ''' </summary>
            Public ReadOnly Property DatabaseName() As String
                Get
                    Return GetString(_DatabaseName)
                End Get
            End Property
            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property
            Public ReadOnly Property WebServerURL() As String
                Get
                    Return GetString(_WebServerURL)
                End Get
            End Property
            Public ReadOnly Property IndexServiceServerName() As String
                Get
                    Return GetString(_IndexServiceServerName)
                End Get
            End Property
            Public ReadOnly Property NotificationServiceServerName() As String
                Get
                    Return GetString(_NotificationServiceServerName)
                End Get
            End Property
            Public ReadOnly Property ActiveDirectoryService() As String
                Get
                    Return GetString(_ActiveDirectoryService)
                End Get
            End Property
            Public ReadOnly Property DtSearchIndexing() As String
                Get
                    Return GetString(_DtSearchIndexing)
                End Get
            End Property
            Public ReadOnly Property WorkflowServerName() As String
                Get
                    Return GetString(_WorkflowServerName)
                End Get
            End Property
            Public ReadOnly Property DocumentImportServiceServerName() As String
                Get
                    Return GetString(_DocumentImportServiceServerName)
                End Get
            End Property
            Public ReadOnly Property ReplyServerName() As String
                Get
                    Return GetString(_ReplyServerName)
                End Get
            End Property
            Public ReadOnly Property ImageIndexingServerName() As String
                Get
                    Return GetString(_ImageIndexingServerName)
                End Get
            End Property
            Public ReadOnly Property TIFFCreationServerName() As String
                Get
                    Return GetString(_TIFFCreationServerName)
                End Get
            End Property
            Public ReadOnly Property PropertyMonitorServerName() As String
                Get
                    Return GetString(_PropertyMonitorServerName)
                End Get
            End Property

            Public ReadOnly Property AutomaticDiscardingServiceServerName() As String
                Get
                    Return GetString(_AutomaticDiscardingServiceServerName)
                End Get
            End Property

            Public ReadOnly Property ConnectionString() As String
                Get
                    Return GetString(_ConnectionString)
                End Get
            End Property

            Public ReadOnly Property VideoConversionServer() As String
                Get
                    Return GetString(_VideoConversionServer)
                End Get
            End Property
            Public ReadOnly Property CVRImporterServerName() As String
                Get
                    Return GetString(_CVRImporterServerName)
                End Get
            End Property
            Public ReadOnly Property MailRoomImportServerName() As String
                Get
                    Return GetString(_MailRoomImportServerName)
                End Get
            End Property
            Public ReadOnly Property DNWENotificationServiceServerName() As String
                Get
                    Return GetString(_DNWENotificationServiceServerName)
                End Get
            End Property
            Public ReadOnly Property MobileAlertsService() As String
                Get
                    Return GetString(_MobileAlertsService)
                End Get
            End Property
            Public ReadOnly Property SigningService() As String
                Get
                    Return GetString(_SigningService)
                End Get
            End Property

        End Class


        ''' <summary>
        ''' Reads the single LoginPassword column of the master password procedure.
        ''' </summary>
        Private Class Instance_LoadMasterPassword
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' The reader comes from Instance_LoadMasterPassword_DR.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Position of the LoginPassword column in the result.
            ''' </summary>
            Private _LoginPassword As Integer
            Protected Overrides Sub GetOrdinal()
                ' The procedure must return a column named LoginPassword; any other columns it
                ' returns are ignored.
                _LoginPassword = SQLDataReader.GetOrdinal("LoginPassword")
            End Sub

            ''' <summary>
            ''' The value is read as text through GetString, and LoadMasterPassword returns it
            ''' unchanged.
            ''' </summary>
            Public ReadOnly Property LoginPassword() As String
                Get
                    Return GetString(_LoginPassword)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Reads the single Port column, exposed as a String.
        ''' </summary>
        Private Class Instance_LoadServerPort
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' The reader comes from Instance_LoadServerPort_DR.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Position of the Port column in the result.
            ''' </summary>
            Private _Port As Integer
            Protected Overrides Sub GetOrdinal()
                ' Port is looked up by name; any other columns the procedure returns are ignored.
                _Port = SQLDataReader.GetOrdinal("Port")
            End Sub

            ''' <summary>
            ''' Exposed as String through GetString, so LoadServerPort never converts it to a
            ''' number.
            ''' </summary>
            Public ReadOnly Property Port() As String
                Get
                    Return GetString(_Port)
                End Get
            End Property
        End Class


#End Region

#End Region

    End Class
End Namespace
