' Implements SQL Server storage of license-manager modules, calling one stored procedure per
' operation through Microsoft.Data.SqlClient. Each load method gets an open SqlDataReader from a
' private _DR helper, wraps it in a matching private reader class, and passes each row to the
' FillProperties overload for that reader type. That overload copies the columns onto a new
' LicenseManager Module built with the same provider. Delete asks InUse first and refuses modules
' that are still referenced, while InUse, Save and CheckName read the procedure's RETURN value.
' Every call opens its own connection from the provider's connection string.
Imports GartaNia.Commons.Model
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Model.LicenseManager
Imports GartaNiaDB

Namespace Model.Providers.Database
    ''' <summary>
    ''' Concrete database module provider reached through the base Providers.Module overrides; it
    ''' keeps no fields of its own, so all data comes from the stored procedures it calls.
    ''' </summary>
    Public Class [Module]
        Inherits Providers.Module


        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Exposes the base Provider as this namespace's Provider so that ConnectionString is
        ''' reachable; DirectCast throws InvalidCastException if the stored provider is any other
        ''' type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return DirectCast(Provider, Provider)
            End Get
        End Property


        ''' <summary>
        ''' Removes a module through Module_Delete, but first calls InUse, which runs its own query
        ''' on a separate connection. If that reports True, ObjectIsUsed is thrown before this
        ''' connection is ever opened, so nothing needs closing.
        ''' </summary>
        Public Overrides Sub Delete(ByVal moduleId As Integer)
            Dim conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlStmd As New Microsoft.Data.SqlClient.SqlCommand("Module_Delete", conn)
            If (InUse(moduleId)) Then
                Throw New ObjectIsUsed()
            End If
            ' The module id is the only input and nothing is read back, so whether a row was
            ' actually removed is not reported to the caller.
            sqlStmd.Parameters.Add("@ModuleId", SqlDbType.Int).Value = moduleId
            sqlStmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Try
                sqlStmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub


        ''' <summary>
        ''' Asks Module_InUse whether a module is still referenced. The answer is the procedure's
        ''' RETURN value, converted to Boolean after the connection has closed: a return of 0 gives
        ''' False, and any nonzero value, such as 1, gives True.
        ''' </summary>
        Public Overrides Function InUse(ByVal moduleId As Integer) As Boolean

            ' declare database connection
            Dim conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

            ' create sql strored procedure command object
            Dim sqlStmd As New Microsoft.Data.SqlClient.SqlCommand("Module_InUse", conn)

            Try
                ' create sql consstraint parameters for storing output id
                sqlStmd.Parameters.Add("@ModuleId", SqlDbType.Int).Value = moduleId

                ' With the ReturnValue direction, this parameter receives the procedure's RETURN
                ' value rather than a declared argument, so its name only serves to look it up
                ' after execution.
                sqlStmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                ' set command type 
                sqlStmd.CommandType = CommandType.StoredProcedure

                ' open database connection
                conn.Open()

                ' execute command
                sqlStmd.ExecuteNonQuery()
            Finally

                ' close database connection
                conn.Close()
            End Try

            ' return output id
            Return CType(sqlStmd.Parameters("@ReturnResult").Value, Boolean)

        End Function

        ''' <summary>
        ''' Lists every module row from Module_LoadAll except those whose id matches the
        ''' MOBILE_DEVICE, COMPANY or DEPARTMENT_USER license types. When the procedure returns no
        ''' rows, the result is an empty list, not Nothing.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.[Module])
            'Prepare Accumulation list
            Dim list As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.[Module])
            Dim dr As ModuleLoadAll = Nothing
            Try
                ' The helper returns an already executed reader; wrapping it gives typed column
                ' access and selects the ModuleLoadAll overload of FillProperties.
                dr = New [Module].ModuleLoadAll(ModuleLoadAll_DR())
                Dim objectData As GartaNia.Fundamentals.Model.LicenseManager.[Module]
                While dr.Read()
                    ' A fresh object is built for each row, and each one is tied to the same
                    ' database provider.
                    objectData = New GartaNia.Fundamentals.Model.LicenseManager.[Module](DatabaseProvider)
                    FillProperties(objectData, dr)
                    'List only modules, except license types which are label only in the code
                    If [Enum].IsDefined(GetType(GartaNia.Fundamentals.Model.License.LicenseType), objectData.ModuleId) Then
                        Dim licenseType = CType(objectData.ModuleId, GartaNia.Fundamentals.Model.License.LicenseType)
                        If licenseType = Fundamentals.Model.License.LicenseType.MOBILE_DEVICE _
                        OrElse licenseType = Fundamentals.Model.License.LicenseType.COMPANY _
                        OrElse licenseType = Fundamentals.Model.License.LicenseType.DEPARTMENT_USER Then
                            ' Moves on to the next row without adding this one; FillProperties has
                            ' already run for the skipped row.
                            Continue While
                        End If
                    End If
                    list.Add(objectData)
                End While
            Finally
                ' dr stays Nothing when the helper throws, so the check avoids a
                ' NullReferenceException. Otherwise the reader was opened with
                ' CommandBehavior.CloseConnection, so closing it is what releases the connection.
                If (Not dr Is Nothing) Then
                    dr.Close()
                End If
            End Try

            'Return filled list
            Return list
        End Function
        ''' <summary>
        ''' Copies one ModuleLoadAll row onto a module. Ids that are defined LicenseType values take
        ''' their name and description from the License helpers, called with False as the second
        ''' argument, so the row's Name and Description columns are ignored for them. The other
        ''' fields always come from the row.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.LicenseManager.[Module], dr As ModuleLoadAll)

            With ObjectData
                .ModuleId = dr.ID()

                If [Enum].IsDefined(GetType(GartaNia.Fundamentals.Model.License.LicenseType), dr.ID()) Then
                    .Name = GartaNia.Fundamentals.Model.License.License.GetLicenseTypeName(dr.ID(), False)
                    .Description = GartaNia.Fundamentals.Model.License.License.GetLicenseTypeDescription(dr.ID(), False)
                Else
                    .Name = dr.Name()
                    .Description = dr.Description()
                End If

                .CreatedBy = dr.CreatedBy()
                .Created = dr.Created()
                .IsCountModule = dr.IsCountModule()

            End With
        End Sub
        ''' <summary>
        ''' Opens a connection, runs Module_LoadAll and returns the live reader, which the caller
        ''' must close. CommandBehavior.CloseConnection ties the connection's lifetime to that
        ''' reader. The Catch closes the connection only when ExecuteReader throws, because then no
        ''' reader exists to do it, and it rethrows the original exception.
        ''' </summary>
        Private Function ModuleLoadAll_DR() As Microsoft.Data.SqlClient.SqlDataReader
            ' declare database connection
            Dim conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

            ' create sql strored procedure command object
            Dim sqlStmd As New Microsoft.Data.SqlClient.SqlCommand("Module_LoadAll", conn)

            ' set command type 
            sqlStmd.CommandType = CommandType.StoredProcedure

            ' open database connection
            conn.Open()

            'Execute command
            Try
                Return sqlStmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Loads one module by id, reading only the first row of Module_LoadById. It returns
        ''' Nothing when no row comes back, so callers must check for Nothing before use.
        ''' </summary>
        Public Overrides Function LoadById(moduleId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.[Module]
            Dim result As GartaNia.Fundamentals.Model.LicenseManager.[Module] = Nothing
            'Load object data
            Dim dr As ModuleLoadById = Nothing
            Try
                dr = New [Module].ModuleLoadById(ModuleLoadById_DR(moduleId))
                If dr.Read Then
                    result = New GartaNia.Fundamentals.Model.LicenseManager.[Module](DatabaseProvider)
                    FillProperties(result, dr)
                End If
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            'Return
            Return result
        End Function
        ''' <summary>
        ''' Same mapping as the ModuleLoadAll overload, for the by-id reader type. A change to the
        ''' column mapping has to be repeated in all three overloads.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.[Module], ByVal dr As ModuleLoadById)
            With ObjectData
                .ModuleId = dr.ID()
                If [Enum].IsDefined(GetType(GartaNia.Fundamentals.Model.License.LicenseType), dr.ID()) Then
                    .Name = GartaNia.Fundamentals.Model.License.License.GetLicenseTypeName(dr.ID(), False)
                    .Description = GartaNia.Fundamentals.Model.License.License.GetLicenseTypeDescription(dr.ID(), False)
                Else
                    .Name = dr.Name()
                    .Description = dr.Description()
                End If
                .CreatedBy = dr.CreatedBy()
                .Created = dr.Created()
                .IsCountModule = dr.IsCountModule()

            End With
        End Sub

        Private Function ModuleLoadById_DR(ByVal moduleId As Integer) As Microsoft.Data.SqlClient.SqlDataReader

            Dim conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlStmd As New Microsoft.Data.SqlClient.SqlCommand("Module_LoadById", conn)

            'True parameters
            sqlStmd.Parameters.Add("@ModuleId", SqlDbType.Int).Value = moduleId
            sqlStmd.CommandType = CommandType.StoredProcedure

            'Execute command
            conn.Open()
            Try
                Return sqlStmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Lists the modules that Module_LoadByLicenseId returns for one license. Unlike LoadAll,
        ''' it filters out no license-type rows, so ids matching MOBILE_DEVICE, COMPANY or
        ''' DEPARTMENT_USER are included. No rows yields an empty list.
        ''' </summary>
        Public Overrides Function LoadByLicenseId(licenseId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.[Module])
            'Prepare Accumulation list
            Dim list As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.[Module])
            Dim dr As ModuleLoadByLicenseId = Nothing
            Try
                dr = New [Module].ModuleLoadByLicenseId(ModuleLoadByLicenseId_DR(licenseId))
                Dim objectData As GartaNia.Fundamentals.Model.LicenseManager.[Module]
                While dr.Read()
                    objectData = New GartaNia.Fundamentals.Model.LicenseManager.[Module](DatabaseProvider)
                    FillProperties(objectData, dr)

                    list.Add(objectData)
                End While
            Finally
                If (Not dr Is Nothing) Then
                    dr.Close()
                End If
            End Try

            'Return filled list
            Return list
        End Function
        ''' <summary>
        ''' Third copy of the row mapping, chosen by overload resolution because dr is typed as
        ''' ModuleLoadByLicenseId.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.LicenseManager.[Module], dr As ModuleLoadByLicenseId)

            With ObjectData
                .ModuleId = dr.ID()
                If [Enum].IsDefined(GetType(GartaNia.Fundamentals.Model.License.LicenseType), dr.ID()) Then
                    .Name = GartaNia.Fundamentals.Model.License.License.GetLicenseTypeName(dr.ID(), False)
                    .Description = GartaNia.Fundamentals.Model.License.License.GetLicenseTypeDescription(dr.ID(), False)
                Else
                    .Name = dr.Name()
                    .Description = dr.Description()
                End If
                .CreatedBy = dr.CreatedBy()
                .Created = dr.Created()
                .IsCountModule = dr.IsCountModule()

            End With
        End Sub
        Private Function ModuleLoadByLicenseId_DR(licenseId As Integer) As Microsoft.Data.SqlClient.SqlDataReader


            ' declare database connection
            Dim conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

            ' create sql strored procedure command object
            Dim sqlStmd As New Microsoft.Data.SqlClient.SqlCommand("Module_LoadByLicenseId", conn)

            sqlStmd.Parameters.Add("@LicenseId", SqlDbType.Int).Value = licenseId

            ' set command type 
            sqlStmd.CommandType = CommandType.StoredProcedure

            ' open database connection
            conn.Open()

            'Execute command
            Try
                Return sqlStmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Sends the module's id, name, description, creator and count flag to Module_Save and
        ''' returns the procedure's RETURN value as an Integer. Created is not sent. The value is
        ''' read after ExecuteNonQuery and before the Finally closes the connection.
        ''' </summary>
        Public Overrides Function Save([module] As GartaNia.Fundamentals.Model.LicenseManager.[Module]) As Integer

            ' declare database connection
            Dim conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

            ' create sql strored procedure command object
            Dim sqlStmd As New Microsoft.Data.SqlClient.SqlCommand("Module_Save", conn)

            Try
                ' create sql consstraint parameters for storing output id
                With [module]

                    ' @ID carries the module's current ModuleId. The id returned below goes only
                    ' to the caller and is not written back onto the passed module.
                    sqlStmd.Parameters.Add("@ID", SqlDbType.Int).Value = .ModuleId

                    ' Name is sized 200, the same size CheckName uses, and CreatedBy is sized 50;
                    ' Description is given no size.
                    sqlStmd.Parameters.Add("@Name", SqlDbType.NVarChar, 200).Value = .Name
                    sqlStmd.Parameters.Add("@Description", SqlDbType.NVarChar).Value = .Description
                    sqlStmd.Parameters.Add("@CreatedBy", SqlDbType.NVarChar, 50).Value = .CreatedBy
                    sqlStmd.Parameters.Add("@IsCountModule", SqlDbType.Bit).Value = .IsCountModule

                End With

                sqlStmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                ' set command type 
                sqlStmd.CommandType = CommandType.StoredProcedure

                ' open database connection
                conn.Open()

                ' execute command
                sqlStmd.ExecuteNonQuery()

                ' return output id
                Return CType(sqlStmd.Parameters("@ReturnId").Value, Integer)
            Finally

                ' close database connection
                conn.Close()
            End Try

        End Function

        ''' <summary>
        ''' Runs Module_CheckName with a module id and a name and turns its RETURN value into a
        ''' Boolean, where 0 becomes False and any nonzero value becomes True. The result is
        ''' assigned to the function name rather than returned, so Dispose runs after the Finally
        ''' has already closed the connection.
        ''' </summary>
        Public Overrides Function CheckName(ByVal moduleId As Integer, ByVal name As String) As Boolean
            Dim conn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlStmd As New Microsoft.Data.SqlClient.SqlCommand("Module_CheckName", conn)
            sqlStmd.Parameters.Add("@ID", SqlDbType.Int).Value = moduleId
            sqlStmd.Parameters.Add("@Name", SqlDbType.NVarChar, 200).Value = name
            sqlStmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            sqlStmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Try
                sqlStmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
            CheckName = CType(sqlStmd.Parameters("@ReturnId").Value, Boolean)
            conn.Dispose()
        End Function


        ''' <summary>
        ''' Typed view over the Module_LoadAll reader. The Integer fields hold column ordinals, not
        ''' data: GetOrdinal looks each one up by column name, and each property reads the current
        ''' row at that ordinal through the base class getters.
        ''' </summary>
        Private Class ModuleLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Private _ID As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _CreatedBy As Integer
            Private _Created As Integer
            Private _IsCountModule As Integer

            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Looking the names up once lets the per-row getters index by number. The names must
            ''' match the columns the procedure selects, or SqlDataReader.GetOrdinal throws
            ''' IndexOutOfRangeException.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ID = SQLDataReader.GetOrdinal("ID")
                _Name = SQLDataReader.GetOrdinal("Name")
                _Description = SQLDataReader.GetOrdinal("Description")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _Created = SQLDataReader.GetOrdinal("Created")
                _IsCountModule = SQLDataReader.GetOrdinal("IsCountModule")


            End Sub


            Public ReadOnly Property ID() As Integer
                Get
                    Return GetInteger(_ID)
                End Get
            End Property
            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property
            Public ReadOnly Property CreatedBy() As String
                Get
                    Return GetString(_CreatedBy)
                End Get
            End Property
            Public ReadOnly Property Created() As Date
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property
            Public ReadOnly Property IsCountModule() As Boolean
                Get
                    Return GetBoolean(_IsCountModule)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Same columns and getters as ModuleLoadAll, but a separate type, so that LoadById binds
        ''' to its own FillProperties overload.
        ''' </summary>
        Private Class ModuleLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Private _ID As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _CreatedBy As Integer
            Private _Created As Integer
            Private _IsCountModule As Integer

            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves the same six column names as the other two wrappers, so all three
            ''' procedures must return columns with these names.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ID = SQLDataReader.GetOrdinal("ID")
                _Name = SQLDataReader.GetOrdinal("Name")
                _Description = SQLDataReader.GetOrdinal("Description")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _Created = SQLDataReader.GetOrdinal("Created")
                _IsCountModule = SQLDataReader.GetOrdinal("IsCountModule")

            End Sub


            Public ReadOnly Property ID() As Integer
                Get
                    Return GetInteger(_ID)
                End Get
            End Property
            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property
            Public ReadOnly Property CreatedBy() As String
                Get
                    Return GetString(_CreatedBy)
                End Get
            End Property
            Public ReadOnly Property Created() As Date
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property
            Public ReadOnly Property IsCountModule() As Boolean
                Get
                    Return GetBoolean(_IsCountModule)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Same layout again for the by-license reader; it exists as its own type only so that
        ''' overload resolution picks the matching FillProperties.
        ''' </summary>
        Private Class ModuleLoadByLicenseId
            Inherits Provider.StoredProcedureWrapperBase

            Private _ID As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _CreatedBy As Integer
            Private _Created As Integer
            Private _IsCountModule As Integer

            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _ID = SQLDataReader.GetOrdinal("ID")
                _Name = SQLDataReader.GetOrdinal("Name")
                _Description = SQLDataReader.GetOrdinal("Description")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _Created = SQLDataReader.GetOrdinal("Created")
                _IsCountModule = SQLDataReader.GetOrdinal("IsCountModule")


            End Sub


            Public ReadOnly Property ID() As Integer
                Get
                    Return GetInteger(_ID)
                End Get
            End Property
            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property
            Public ReadOnly Property CreatedBy() As String
                Get
                    Return GetString(_CreatedBy)
                End Get
            End Property
            Public ReadOnly Property Created() As Date
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property
            Public ReadOnly Property IsCountModule() As Boolean
                Get
                    Return GetBoolean(_IsCountModule)
                End Get
            End Property
        End Class

    End Class
End Namespace
