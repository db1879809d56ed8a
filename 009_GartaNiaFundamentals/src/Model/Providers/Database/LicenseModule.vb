' Implements the database-backed license module operations: loading the modules attached to a
' license, deleting one, saving one or many, and listing the modules allowed for a license. Each
' public method calls a named SQL Server stored procedure on a fresh connection from the shared
' provider's connection string. Reads go through a private _DR helper that returns an open reader;
' a nested wrapper class exposes its columns as typed properties; a FillProperties overload chosen
' by wrapper type copies them onto a model object. Save and Delete then reload the owning license
' and, when it is active, ask the installation module to refresh its license key.
Imports Microsoft.Data

Namespace Model.Providers.Database
    ''' <summary>
    ''' SQL Server implementation of the abstract license module provider; it holds no state of its
    ''' own beyond the provider passed to the base constructor.
    ''' </summary>
    Public Class LicenseModule
        Inherits Providers.LicenseModule
        ''' <summary>
        ''' The provider is handed to the base class and read back through DatabaseProvider, so it
        ''' must be the database Provider type for the cast there to succeed.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the base class's provider to the database Provider so that ConnectionString and
        ''' the sibling License and Installation modules can be reached; CType throws
        ''' InvalidCastException if another provider type was supplied.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property
        ''' <summary>
        ''' Removes one license module by id and then keeps the owning installation's license key in
        ''' step with the new module set.
        ''' </summary>
        Public Overrides Sub Delete(ByVal licenseModuleId As Integer)
            ' Loaded before the stored procedure runs, because its LicenseId is needed afterwards
            ' to find the owning license once the module row has been deleted.
            Dim licenseModule As GartaNia.Fundamentals.Model.LicenseManager.LicenseModule = DatabaseProvider.LicenseModule.LoadById(licenseModuleId)
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            ' The stored procedure takes only the module id; the command type is set below before
            ' execution.
            Dim command As New SqlClient.SqlCommand("LicenseModule_Delete", connection)
            command.Parameters.Add("@LicenseModuleId", System.Data.SqlDbType.Int).Value = licenseModuleId
            command.CommandType = Data.CommandType.StoredProcedure
            ' The connection is closed in Finally even when the delete fails, and the key refresh
            ' below is then skipped because the exception propagates.
            Try
                connection.Open()
                command.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try
            ' Reloads the license after the delete so the Active flag and InstallationId reflect
            ' current database state.
            Dim license = DatabaseProvider.License.LoadById(licenseModule.LicenseId)
            ' Only active licenses have their key regenerated; an inactive license is left
            ' untouched.
            If license.Active Then
                Dim installId As Integer = license.InstallationId
                ' Runs after the delete connection is closed, so the refresh sees the module set
                ' without the deleted row.
                DatabaseProvider.Installation.RefreshLicenseKey(license.InstallationId)
            End If
        End Sub 'Delete

        ''' <summary>
        ''' Returns the module with the given id, or Nothing when the stored procedure yields no
        ''' row.
        ''' </summary>
        Public Overrides Function LoadById(ByVal licenseModuleId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.LicenseModule
            Dim licenseModule As GartaNia.Fundamentals.Model.LicenseManager.LicenseModule = Nothing
            Dim dr As LicenseModuleLoadById = Nothing
            Try
                ' If the _DR helper throws, dr stays Nothing and the Finally block skips Close.
                dr = New LicenseModuleLoadById(LicenseModuleLoadById_DR(licenseModuleId))
                ' Only the first row is read; any further rows from the stored procedure are
                ' ignored.
                If dr.Read Then
                    licenseModule = New GartaNia.Fundamentals.Model.LicenseManager.LicenseModule(DatabaseProvider)
                    FillProperties(licenseModule, dr)
                End If
            Finally
                ' Closing the wrapper is the cleanup path for this read, since the reader was
                ' opened with CommandBehavior.CloseConnection and so owns the connection.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            ' Nothing here tells the caller that no module matched the id.
            Return licenseModule
        End Function 'LoadById
        ''' <summary>
        ''' Copies one row from the LoadById wrapper onto a model object; it is one of three
        ''' identical overloads that differ only by wrapper type, and VB picks the one matching dr.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.LicenseModule, ByVal dr As LicenseModuleLoadById)
            ObjectData.LicenseModuleId = dr.ID
            ObjectData.LicenseId = dr.LicenseId
            ObjectData.ModuleId = dr.ModuleId
            ' The raw Expire value passes through License.CorrectDateToDBDate before it is stored
            ' on the model, so the model does not always hold the column value unchanged.
            ObjectData.Expire = GartaNia.Fundamentals.Model.LicenseManager.License.CorrectDateToDBDate(dr.Expire)
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.Created = dr.Created
            ' Count is adjusted by License.CorrectInteger, which also receives IsCountModule, so
            ' the stored count depends on whether the module is a counting module.
            ObjectData.Count = GartaNia.Fundamentals.Model.LicenseManager.License.CorrectInteger(dr.Count, dr.IsCountModule)
            ObjectData.IsCountModule = dr.IsCountModule
        End Sub
        ''' <summary>
        ''' Opens a connection and returns a live reader over the LicenseModule_LoadById result; the
        ''' caller owns the reader and, through CloseConnection, the connection.
        ''' </summary>
        Private Function LicenseModuleLoadById_DR(ByVal licenseModuleId As Integer) As SqlClient.SqlDataReader
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlClient.SqlCommand("LicenseModule_LoadById", connection)
            command.Parameters.Add("@LicenseModuleId", System.Data.SqlDbType.Int).Value = licenseModuleId
            command.CommandType = Data.CommandType.StoredProcedure
            ' Open sits outside the Try, so a failed open throws directly and leaves nothing open
            ' to close.
            connection.Open()
            Try
                ' On success the connection stays open on purpose; CommandBehavior.CloseConnection
                ' closes it when the reader is closed.
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function 'LicenseModuleLoadById_DR

        ''' <summary>
        ''' Returns every module row attached to the license; an empty list, never Nothing, when
        ''' there are none.
        ''' </summary>
        Public Overrides Function LoadByLicenseId(licenseId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.LicenseModule)
            Dim licmodList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.LicenseModule)
            Dim dr As LicenseModuleLoadByLicenseId = Nothing
            Try
                dr = New LicenseModuleLoadByLicenseId(LicenseModuleLoadByLicenseId_DR(licenseId))
                ' Each row gets its own new LicenseModule bound to the database provider, so the
                ' list items share no state.
                While dr.Read()
                    Dim licenseModule As New GartaNia.Fundamentals.Model.LicenseManager.LicenseModule(DatabaseProvider)
                    FillProperties(licenseModule, dr)
                    licmodList.Add(licenseModule)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            ' Items are in the order the stored procedure returned them; no sorting happens here.
            Return licmodList
        End Function 'LoadByLicenseId
        ''' <summary>
        ''' Same mapping as the LoadById overload, selected for the LoadByLicenseId wrapper; a
        ''' change to the mapping must be made in all three LicenseModule overloads.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.LicenseModule, ByVal dr As LicenseModuleLoadByLicenseId)
            ObjectData.LicenseModuleId = dr.ID
            ObjectData.LicenseId = dr.LicenseId
            ObjectData.ModuleId = dr.ModuleId
            ObjectData.Expire = GartaNia.Fundamentals.Model.LicenseManager.License.CorrectDateToDBDate(dr.Expire)
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.Created = dr.Created
            ObjectData.Count = GartaNia.Fundamentals.Model.LicenseManager.License.CorrectInteger(dr.Count, dr.IsCountModule)
            ObjectData.IsCountModule = dr.IsCountModule
        End Sub
        ''' <summary>
        ''' Same open, execute and close-on-failure pattern as LicenseModuleLoadById_DR, against
        ''' LicenseModule_LoadByLicenseId with the license id.
        ''' </summary>
        Private Function LicenseModuleLoadByLicenseId_DR(licenseId As Integer) As SqlClient.SqlDataReader
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlClient.SqlCommand("LicenseModule_LoadByLicenseId", connection)
            command.Parameters.Add("@LicenseId ", System.Data.SqlDbType.Int).Value = licenseId
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function 'LicenseModuleLoadByLicenseId_DR

        ''' <summary>
        ''' Returns Module objects, not LicenseModule objects, for the modules the stored procedure
        ''' reports as allowed for the license and module ids; an empty list when none are returned.
        ''' </summary>
        Public Overrides Function LoadAllowedModules(licenseId As Integer, moduleId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.[Module])
            Dim modList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.[Module])
            Dim dr As LicenseModuleLoadAllowedModules = Nothing
            Try
                dr = New LicenseModuleLoadAllowedModules(LicenseModuleLoadAllowedModules_DR(licenseId, moduleId))
                While dr.Read()
                    ' Each Module is created with the database provider, as the LicenseModule
                    ' objects in the other load methods are.
                    Dim CurrentModule As New GartaNia.Fundamentals.Model.LicenseManager.[Module](DatabaseProvider)
                    FillProperties(CurrentModule, dr)
                    modList.Add(CurrentModule)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return modList
        End Function 'LoadAllowedModules
        ''' <summary>
        ''' Maps an allowed-module row onto a Module, taking the module id from the row's ID column.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.[Module], ByVal dr As LicenseModuleLoadAllowedModules)
            With ObjectData
                .ModuleId = dr.ID

                ' When the module id is also a defined LicenseType value, name and description
                ' come from the License type helpers instead of the row; for example an id
                ' matching a LicenseType member shows that member's name, while an id with no
                ' member shows the Name column.
                If [Enum].IsDefined(GetType(GartaNia.Fundamentals.Model.License.LicenseType), dr.ID) Then
                    ' The False argument is passed the same way to both helpers so that name and
                    ' description are built consistently.
                    .Name = GartaNia.Fundamentals.Model.License.License.GetLicenseTypeName(CType(dr.ID, GartaNia.Fundamentals.Model.License.LicenseType), False)
                    .Description = GartaNia.Fundamentals.Model.License.License.GetLicenseTypeDescription(CType(dr.ID, GartaNia.Fundamentals.Model.License.LicenseType), False)
                Else
                    ' Fallback for ordinary modules: the text stored in the database is used
                    ' unchanged.
                    .Name = dr.Name
                    .Description = dr.Description
                End If

                ' Audit fields are copied in both branches.
                .CreatedBy = dr.CreatedBy
                .Created = dr.Created
            End With
        End Sub
        ''' <summary>
        ''' Same open, execute and close-on-failure pattern as the other _DR helpers, passing both
        ''' the license id and the module id to LicenseModule_LoadAllowedModules.
        ''' </summary>
        Private Function LicenseModuleLoadAllowedModules_DR(licenseId As Integer, moduleId As Integer) As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim com As New SqlClient.SqlCommand("LicenseModule_LoadAllowedModules", conn)
            com.Parameters.Add("@LicenseId ", SqlDbType.Int).Value = licenseId
            com.Parameters.Add("@ModuleId ", SqlDbType.Int).Value = moduleId
            com.CommandType = CommandType.StoredProcedure
            conn.Open()
            Try
                Return com.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function 'LicenseModuleLoadAllowedModules_DR

        ''' <summary>
        ''' Returns the single module row for the license and module pair, or Nothing when no row
        ''' exists; only the first row is used.
        ''' </summary>
        Public Overrides Function LoadByLicenseIdModuleId(licenseId As Integer, moduleId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.LicenseModule
            Dim licMod As GartaNia.Fundamentals.Model.LicenseManager.LicenseModule = Nothing
            Dim dr As LicenseModuleLoadByLicenseIdModuleId = Nothing
            Try
                dr = New LicenseModuleLoadByLicenseIdModuleId(LicenseModuleLoadByLicenseIdModuleId_DR(licenseId, moduleId))
                ' Read is checked once, so a second matching row would be ignored.
                If dr.Read Then
                    licMod = New GartaNia.Fundamentals.Model.LicenseManager.LicenseModule(DatabaseProvider)
                    FillProperties(licMod, dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return licMod
        End Function 'LoadByLicenseIdModuleId
        ''' <summary>
        ''' Third copy of the LicenseModule mapping, selected for the LoadByLicenseIdModuleId
        ''' wrapper.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.LicenseModule, ByVal dr As LicenseModuleLoadByLicenseIdModuleId)
            ObjectData.LicenseModuleId = dr.ID
            ObjectData.LicenseId = dr.LicenseId
            ObjectData.ModuleId = dr.ModuleId
            ObjectData.Expire = GartaNia.Fundamentals.Model.LicenseManager.License.CorrectDateToDBDate(dr.Expire)
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.Created = dr.Created
            ObjectData.Count = GartaNia.Fundamentals.Model.LicenseManager.License.CorrectInteger(dr.Count, dr.IsCountModule)
            ObjectData.IsCountModule = dr.IsCountModule
        End Sub
        ''' <summary>
        ''' Opens a connection and returns a reader over LicenseModule_LoadByLicenseIdModuleId,
        ''' closing the connection only if execution fails.
        ''' </summary>
        Private Function LicenseModuleLoadByLicenseIdModuleId_DR(licenseId As Integer, moduleId As Integer) As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim com As New SqlClient.SqlCommand("LicenseModule_LoadByLicenseIdModuleId", conn)
            com.Parameters.Add("@LicenseId", SqlDbType.Int).Value = licenseId
            com.Parameters.Add("@ModuleId", SqlDbType.Int).Value = moduleId
            com.CommandType = CommandType.StoredProcedure
            conn.Open()
            Try
                Return com.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function 'LicenseModuleLoadByLicenseIdModuleId_DR

        ''' <summary>
        ''' Writes one license module through LicenseModule_Save and then refreshes the owning
        ''' installation's license key if its license is active.
        ''' </summary>
        Public Overrides Sub Save(licenseModule As GartaNia.Fundamentals.Model.LicenseManager.LicenseModule)
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim com As New SqlClient.SqlCommand("LicenseModule_Save", conn)
            Try
                With licenseModule
                    ' The module id is always sent as @ID; the shown code does not decide whether
                    ' the stored procedure inserts or updates.
                    com.Parameters.Add("@ID", SqlDbType.Int).Value = .LicenseModuleId
                    com.Parameters.Add("@LicenseId", SqlDbType.Int).Value = .LicenseId
                    com.Parameters.Add("@ModuleId", SqlDbType.Int).Value = .ModuleId

                    'Expire
                    If GartaNia.Fundamentals.Model.LicenseManager.License.IsCorrectDBDate(.Expire, True) Then
                        ' The Expire date is sent only when License.IsCorrectDBDate accepts it;
                        ' otherwise @Expire is DBNull, so an invalid or unset date is stored as
                        ' NULL.
                        com.Parameters.Add("@Expire", SqlDbType.DateTime).Value = .Expire
                    Else
                        com.Parameters.Add("@Expire", SqlDbType.DateTime).Value = DBNull.Value
                    End If

                    com.Parameters.Add("@CreatedBy", SqlDbType.NVarChar, 50).Value = .CreatedBy
                    'Count
                    If GartaNia.Fundamentals.Model.LicenseManager.LicenseModule.IsCorrectInteger(.Count, .ModuleId, GartaNia.Fundamentals.Model.LicenseManager.LicenseModule.TypeEditableProperty.Count) Then
                        ' The count is validated for this module id by
                        ' LicenseModule.IsCorrectInteger with the Count property selector; a
                        ' rejected value is sent as DBNull instead.
                        com.Parameters.Add("@Count", SqlDbType.Int).Value = .Count
                    Else
                        com.Parameters.Add("@Count", SqlDbType.Int).Value = DBNull.Value
                    End If
                    ' CountWithExpire and CountExpire are always sent as NULL, whatever the model
                    ' holds.
                    com.Parameters.Add("@CountWithExpire", SqlDbType.Int).Value = DBNull.Value
                    com.Parameters.Add("@CountExpire", SqlDbType.DateTime).Value = DBNull.Value

                End With
                com.CommandType = CommandType.StoredProcedure
                ' The connection is opened only after all parameters are built, so a failure while
                ' building them never opens it.
                conn.Open()
                com.ExecuteNonQuery()
                ' The license is reloaded after the save so Active and InstallationId are current
                ' before the key is refreshed.
                Dim updatedLicense = DatabaseProvider.License.LoadById(licenseModule.LicenseId)
                ' Runs inside the Try, so a save failure skips the refresh, and the save
                ' connection is still open while the refresh runs.
                If updatedLicense.Active Then
                    DatabaseProvider.Installation.RefreshLicenseKey(updatedLicense.InstallationId)
                End If
            Finally
                ' Closing in Finally releases the connection whether the save or the refresh
                ' fails.
                conn.Close()
            End Try
        End Sub 'Save

        ''' <summary>
        ''' Saves each module in turn through Save, so each item gets its own connection, stored
        ''' procedure call and possible license key refresh.
        ''' </summary>
        Public Overrides Sub SaveList(licenseModuleList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.LicenseModule))
            ' A Nothing or empty list returns at once without opening any connection.
            If licenseModuleList Is Nothing OrElse licenseModuleList.Count = 0 Then Return
            ' No transaction spans the loop; an exception from one Save ends the loop, and items
            ' already processed stay sent to the database.
            For Each licenseModule As GartaNia.Fundamentals.Model.LicenseManager.LicenseModule In licenseModuleList
                Save(licenseModule)
            Next
        End Sub 'SaveList

#Region "Class 'LicenseModuleLoadById'"
        ''' <summary>
        ''' Typed view over the LicenseModule_LoadById reader; the base wrapper holds the reader and
        ''' the getters read the current row by cached column position.
        ''' </summary>
        Private Class LicenseModuleLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Fields in this block hold column ordinals, not values, so every field is Integer
            ''' whatever the column's data type.
            ''' </summary>
            Private _ID As Integer
            Private _LicenseId As Integer
            Private _ModuleId As Integer
            ''' <summary>
            ''' Holds the position of the Expire column; the Expire property turns the value at that
            ''' position into a Date.
            ''' </summary>
            Private _Expire As Integer
            Private _CreatedBy As Integer
            Private _Created As Integer
            Private _Count As Integer
            Private _CountWithExpire As Integer
            Private _CountExpire As Integer
            Private _IsCountModule As Integer
            ''' <summary>
            ''' Resolves each column's ordinal by name once, so the getters read by index; the names
            ''' must match the columns the stored procedure returns.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ID = GartaNiaDB.SQLDataReader.GetOrdinal("ID")
                _LicenseId = GartaNiaDB.SQLDataReader.GetOrdinal("LicenseId")
                _ModuleId = GartaNiaDB.SQLDataReader.GetOrdinal("ModuleId")
                _Expire = GartaNiaDB.SQLDataReader.GetOrdinal("Expire")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _Count = GartaNiaDB.SQLDataReader.GetOrdinal("Count")
                _CountWithExpire = GartaNiaDB.SQLDataReader.GetOrdinal("CountWithExpire")
                _CountExpire = GartaNiaDB.SQLDataReader.GetOrdinal("CountExpire")
                _IsCountModule = GartaNiaDB.SQLDataReader.GetOrdinal("IsCountModule")
            End Sub

            ''' <summary>
            ''' Each getter reads the value at its cached ordinal from whichever row the reader is
            ''' on, so it is valid only after a successful Read.
            ''' </summary>
            ReadOnly Property ID() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ID)
                End Get
            End Property

            ReadOnly Property LicenseId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LicenseId)
                End Get
            End Property

            ReadOnly Property ModuleId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ModuleId)
                End Get
            End Property

            ''' <summary>
            ''' Converted to a Date here; FillProperties then passes it through
            ''' License.CorrectDateToDBDate.
            ''' </summary>
            ReadOnly Property Expire() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Expire)
                End Get
            End Property

            ReadOnly Property CreatedBy() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy)
                End Get
            End Property

            ReadOnly Property Created() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            ReadOnly Property Count() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Count)
                End Get
            End Property

            ReadOnly Property CountWithExpire() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CountWithExpire)
                End Get
            End Property

            ReadOnly Property CountExpire() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_CountExpire)
                End Get
            End Property

            ''' <summary>
            ''' Tells FillProperties whether Count applies to this module.
            ''' </summary>
            ReadOnly Property IsCountModule() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsCountModule)
                End Get
            End Property

        End Class 'LicenseModuleLoadById
#End Region

#Region "Class 'LicenseModuleLoadByLicenseId'"
        ''' <summary>
        ''' Same column layout and getters as LicenseModuleLoadById, bound to the
        ''' LicenseModule_LoadByLicenseId result; a column change must be mirrored in both.
        ''' </summary>
        Private Class LicenseModuleLoadByLicenseId
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _ID As Integer
            Private _LicenseId As Integer
            Private _ModuleId As Integer
            Private _Expire As Integer
            Private _CreatedBy As Integer
            Private _Created As Integer
            Private _Count As Integer
            Private _CountWithExpire As Integer
            Private _CountExpire As Integer
            Private _IsCountModule As Integer
            ''' <summary>
            ''' Caches ordinals for the same ten columns; the wrapper is read row by row in a loop,
            ''' so each lookup happens once per result set.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ID = GartaNiaDB.SQLDataReader.GetOrdinal("ID")
                _LicenseId = GartaNiaDB.SQLDataReader.GetOrdinal("LicenseId")
                _ModuleId = GartaNiaDB.SQLDataReader.GetOrdinal("ModuleId")
                _Expire = GartaNiaDB.SQLDataReader.GetOrdinal("Expire")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _Count = GartaNiaDB.SQLDataReader.GetOrdinal("Count")
                _CountWithExpire = GartaNiaDB.SQLDataReader.GetOrdinal("CountWithExpire")
                _CountExpire = GartaNiaDB.SQLDataReader.GetOrdinal("CountExpire")
                _IsCountModule = GartaNiaDB.SQLDataReader.GetOrdinal("IsCountModule")
            End Sub

            ReadOnly Property ID() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ID)
                End Get
            End Property

            ReadOnly Property LicenseId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LicenseId)
                End Get
            End Property

            ReadOnly Property ModuleId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ModuleId)
                End Get
            End Property

            ReadOnly Property Expire() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Expire)
                End Get
            End Property

            ReadOnly Property CreatedBy() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy)
                End Get
            End Property

            ReadOnly Property Created() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            ReadOnly Property Count() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Count)
                End Get
            End Property

            ReadOnly Property CountWithExpire() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CountWithExpire)
                End Get
            End Property

            ReadOnly Property CountExpire() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_CountExpire)
                End Get
            End Property

            ReadOnly Property IsCountModule() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsCountModule)
                End Get
            End Property

        End Class 'LicenseModuleLoadByLicenseId
#End Region

#Region "Class 'LicenseModuleLoadAllowedModules'"
        ''' <summary>
        ''' Typed view over LicenseModule_LoadAllowedModules; unlike the other wrappers it exposes
        ''' module columns (name, description) rather than license module columns.
        ''' </summary>
        Private Class LicenseModuleLoadAllowedModules
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Column ordinals only; Name and Description are positions of string columns, not the
            ''' strings themselves.
            ''' </summary>
            Private _ID As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _CreatedBy As Integer
            Private _Created As Integer
            ''' <summary>
            ''' Only these five columns are looked up, so the allowed-modules result needs no
            ''' license, expire or count columns.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ID = GartaNiaDB.SQLDataReader.GetOrdinal("ID")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            End Sub

            ReadOnly Property ID() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ID)
                End Get
            End Property

            ''' <summary>
            ''' Used only when the module id is not a defined LicenseType value.
            ''' </summary>
            ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            ReadOnly Property CreatedBy() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy)
                End Get
            End Property

            ReadOnly Property Created() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

        End Class 'LicenseModuleLoadAllowedModules
#End Region

#Region "Class 'LicenseModuleLoadByLicenseIdModuleId'"
        ''' <summary>
        ''' Same column layout and getters as LicenseModuleLoadById, bound to the
        ''' LicenseModule_LoadByLicenseIdModuleId result.
        ''' </summary>
        Private Class LicenseModuleLoadByLicenseIdModuleId
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _ID As Integer
            Private _LicenseId As Integer
            Private _ModuleId As Integer
            Private _Expire As Integer
            Private _CreatedBy As Integer
            Private _Created As Integer
            Private _Count As Integer
            Private _CountWithExpire As Integer
            Private _CountExpire As Integer
            Private _IsCountModule As Integer
            ''' <summary>
            ''' Looks up the same ten column names as the other license module wrappers; a renamed
            ''' column in this stored procedure must be changed here too.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ID = GartaNiaDB.SQLDataReader.GetOrdinal("ID")
                _LicenseId = GartaNiaDB.SQLDataReader.GetOrdinal("LicenseId")
                _ModuleId = GartaNiaDB.SQLDataReader.GetOrdinal("ModuleId")
                _Expire = GartaNiaDB.SQLDataReader.GetOrdinal("Expire")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _Count = GartaNiaDB.SQLDataReader.GetOrdinal("Count")
                _CountWithExpire = GartaNiaDB.SQLDataReader.GetOrdinal("CountWithExpire")
                _CountExpire = GartaNiaDB.SQLDataReader.GetOrdinal("CountExpire")
                _IsCountModule = GartaNiaDB.SQLDataReader.GetOrdinal("IsCountModule")
            End Sub

            ReadOnly Property ID() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ID)
                End Get
            End Property

            ReadOnly Property LicenseId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LicenseId)
                End Get
            End Property

            ReadOnly Property ModuleId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ModuleId)
                End Get
            End Property

            ReadOnly Property Expire() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Expire)
                End Get
            End Property

            ReadOnly Property CreatedBy() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy)
                End Get
            End Property

            ReadOnly Property Created() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            ReadOnly Property Count() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Count)
                End Get
            End Property

            ReadOnly Property CountWithExpire() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CountWithExpire)
                End Get
            End Property

            ReadOnly Property CountExpire() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_CountExpire)
                End Get
            End Property

            ReadOnly Property IsCountModule() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsCountModule)
                End Get
            End Property

        End Class 'LicenseModuleLoadByLicenseIdModuleId
#End Region

    End Class
End Namespace
