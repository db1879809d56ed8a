' Loads, saves and checks installation records in SQL Server through stored procedures, as the
' database implementation of the installation provider. Each load method asks a private _DR
' function for an open SqlDataReader and wraps it in a nested StoredProcedureWrapperBase subclass
' that maps column names to ordinals. It then copies each row into a LicenseManager.Installation
' through a FillProperties overload and closes the reader, which also closes the connection.
' License keys are decrypted on load and re-encrypted from GetLicenseKeyXML on save, with the same
' key string in all four places. The remaining methods run one procedure directly and return its
' return value.
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database

    Public Class Installation
        Inherits GartaNia.Fundamentals.Model.Providers.Installation

        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Exposes the base class's Provider as the database provider, so the methods here can
        ''' reach its ConnectionString and its Installation member; every connection in this class
        ''' is built from that connection string.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Database.Provider
            Get
                Return Me.Provider
            End Get
        End Property


#Region " LoadByCustomerId"


        ''' <summary>
        ''' Returns one Installation per row of Installation_LoadByCustomerId for the given
        ''' customer, in the order the procedure yields them; a customer with no rows gives an empty
        ''' list, not Nothing.
        ''' </summary>
        Public Overrides Function LoadByCustomerId(customerId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.LicenseManager.Installation)

            Dim objects As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Installation) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Installation)

            Dim dr As InstallationLoadByCustomerId

            Try

                ' The _DR call opens the connection and returns a live reader, which the wrapper
                ' takes over; rows are then pulled through dr.Read until it returns False.
                dr = New InstallationLoadByCustomerId(InstallationLoadByCustomerId_DR(customerId))

                While dr.Read()

                    ' A fresh object per row; reusing one instance would leave every list entry
                    ' pointing at the values of the last row.
                    Dim ObjectData As GartaNia.Fundamentals.Model.LicenseManager.Installation = New GartaNia.Fundamentals.Model.LicenseManager.Installation(DatabaseProvider)
                    FillProperties(ObjectData, dr)

                    objects.Add(ObjectData)

                End While

            Finally

                ' dr is still Nothing if the _DR call throws, so the null-conditional call avoids
                ' a second exception inside Finally; closing the reader also closes its connection
                ' because the reader was opened with CommandBehavior.CloseConnection.
                dr?.Close()

            End Try

            Return objects

        End Function


        ''' <summary>
        ''' Copies the current reader row into the object; the overload is chosen by the wrapper's
        ''' type, and the three FillProperties overloads in this class assign the same eleven
        ''' fields, so a column added to one result must be mirrored in all three wrappers and
        ''' overloads.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.LicenseManager.Installation, dr As InstallationLoadByCustomerId)

            ObjectData.InstallationId = dr.ID
            ObjectData.CustomerId = dr.CustomerId
            ObjectData.Description = dr.Description
            ObjectData.APIKey = dr.APIKey
            ' The column holds encrypted text; it is decrypted with the same key string that Save
            ' passes to EncryptData, so changing one of these literals without the others breaks
            ' the round trip between saved and loaded keys.
            ObjectData.LicenseKey = GartaNia.Fundamentals.Model.LicenseManager.Installation.DecryptData(dr.LicenseKey, "<license-key-encryption-key>")
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.Created = dr.Created
            ObjectData.DataBaseName = dr.DataBaseName
            ObjectData.DataBaseServerName = dr.DataBaseServerName
            ObjectData.Version = dr.Version
            ObjectData.VersionLastUpdated = dr.VersionLastUpdated

        End Sub

#Region " Dataaccess"

        ''' <summary>
        ''' Opens a connection and returns a reader over Installation_LoadByCustomerId; ownership of
        ''' the connection passes to the reader through CommandBehavior.CloseConnection, so the
        ''' caller must close the reader to release it.
        ''' </summary>
        Private Function InstallationLoadByCustomerId_DR(customerId As Integer) As SqlClient.SqlDataReader

            Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

            Dim cm As SqlClient.SqlCommand = New SqlClient.SqlCommand("Installation_LoadByCustomerId", cn)

            cm.Parameters.Add("@CustomerId", SqlDbType.Int).Value = customerId

            cm.CommandType = CommandType.StoredProcedure

            cn.Open()

            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' When ExecuteReader fails there is no reader to own the connection, so it is
                ' disposed here before the original exception is rethrown unchanged.
                cn.Dispose()
                Throw
            End Try

        End Function

        ''' <summary>
        ''' Typed view over the procedure's rows: GetOrdinal resolves each column name to an index
        ''' once, and each property reads that column of the current row through GartaNiaDB's typed
        ''' getters.
        ''' </summary>
        Private Class InstallationLoadByCustomerId
            Inherits Database.Provider.StoredProcedureWrapperBase

            Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' These fields hold column ordinals, not values; they stay 0 until GetOrdinal fills
            ''' them, so the properties read the intended columns only after it has run.
            ''' </summary>
            Private _ID As Integer
            Private _CustomerId As Integer
            Private _Description As Integer
            Private _LicenseKey As Integer
            Private _CreatedBy As Integer
            Private _Created As Integer
            Private _DataBaseName As Integer
            Private _DataBaseServerName As Integer
            Private _Version As Integer
            Private _VersionLastUpdated As Integer
            Private _APIKey As Integer


            ''' <summary>
            ''' Looks up every column by name, so the procedure may return its columns in any order,
            ''' but all eleven names must be present in its result.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()

                _ID = GartaNiaDB.SQLDataReader.GetOrdinal("ID")
                _CustomerId = GartaNiaDB.SQLDataReader.GetOrdinal("CustomerId")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _LicenseKey = GartaNiaDB.SQLDataReader.GetOrdinal("LicenseKey")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _DataBaseName = GartaNiaDB.SQLDataReader.GetOrdinal("DataBaseName")
                _DataBaseServerName = GartaNiaDB.SQLDataReader.GetOrdinal("DataBaseServerName")
                _Version = GartaNiaDB.SQLDataReader.GetOrdinal("Version")
                _VersionLastUpdated = GartaNiaDB.SQLDataReader.GetOrdinal("VersionLastUpdated")
                _APIKey = GartaNiaDB.SQLDataReader.GetOrdinal("APIKey")

            End Sub


            Public ReadOnly Property ID As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ID)
                End Get
            End Property

            Public ReadOnly Property CustomerId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CustomerId)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            ''' <summary>
            ''' Returns the stored, still encrypted text; FillProperties decrypts it before it
            ''' reaches the model.
            ''' </summary>
            Public ReadOnly Property LicenseKey As String
                Get
                    Return GartaNiaDB.GetString(_LicenseKey)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property DataBaseName As String
                Get
                    Return GartaNiaDB.GetString(_DataBaseName)
                End Get
            End Property

            Public ReadOnly Property DataBaseServerName As String
                Get
                    Return GartaNiaDB.GetString(_DataBaseServerName)
                End Get
            End Property

            Public ReadOnly Property Version As String
                Get
                    Return GartaNiaDB.GetString(_Version)
                End Get
            End Property

            Public ReadOnly Property VersionLastUpdated As Date
                Get
                    Return GartaNiaDB.GetDateTime(_VersionLastUpdated)
                End Get
            End Property

            Public ReadOnly Property APIKey As Guid
                Get
                    Return GartaNiaDB.GetGuid(_APIKey)
                End Get
            End Property
        End Class

#End Region ' Dataaccess

#End Region ' LoadByCustomerId

#Region " LoadById"

        ''' <summary>
        ''' Returns the installation with the given id, or Nothing when Installation_LoadById yields
        ''' no row, because ObjectData is only assigned inside the If; if several rows come back
        ''' only the first is read.
        ''' </summary>
        Public Overrides Function LoadById(installationId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.Installation

            Dim ObjectData As GartaNia.Fundamentals.Model.LicenseManager.Installation

            Dim dr As InstallationLoadById

            Try

                dr = New InstallationLoadById(InstallationLoadById_DR(installationId))

                If dr.Read() Then

                    ObjectData = New GartaNia.Fundamentals.Model.LicenseManager.Installation(DatabaseProvider)

                    FillProperties(ObjectData, dr)

                End If

            Finally

                dr?.Close()

            End Try


            Return ObjectData

        End Function

        ''' <summary>
        ''' Same mapping as the LoadByCustomerId overload, written with a With block; it is selected
        ''' because its dr parameter is an InstallationLoadById.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.LicenseManager.Installation, dr As InstallationLoadById)

            With ObjectData
                .InstallationId = dr.ID
                .CustomerId = dr.CustomerId
                .Description = dr.Description
                .APIKey = dr.APIKey
                .LicenseKey = GartaNia.Fundamentals.Model.LicenseManager.Installation.DecryptData(dr.LicenseKey, "<license-key-encryption-key>")
                .CreatedBy = dr.CreatedBy
                .Created = dr.Created
                .DataBaseName = dr.DataBaseName
                .DataBaseServerName = dr.DataBaseServerName
                .Version = dr.Version
                .VersionLastUpdated = dr.VersionLastUpdated
            End With

        End Sub


#Region " Dataaccess"

        ''' <summary>
        ''' Same connection hand-off as InstallationLoadByCustomerId_DR: the returned reader owns
        ''' and closes the connection, and a failed ExecuteReader disposes it before rethrowing.
        ''' </summary>
        Private Function InstallationLoadById_DR(installationId As Integer) As SqlClient.SqlDataReader

            Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As SqlClient.SqlCommand = New SqlClient.SqlCommand("Installation_LoadById", cn)

            cm.Parameters.Add("@InstallationId", SqlDbType.Int).Value = installationId

            cm.CommandType = CommandType.StoredProcedure

            cn.Open()

            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Dispose()
                Throw
            End Try

        End Function

        ''' <summary>
        ''' Identical column map to InstallationLoadByCustomerId; being a separate type, it selects
        ''' its own FillProperties overload.
        ''' </summary>
        Private Class InstallationLoadById
            Inherits Database.Provider.StoredProcedureWrapperBase

            Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _ID As Integer
            Private _CustomerId As Integer
            Private _Description As Integer
            Private _LicenseKey As Integer
            Private _CreatedBy As Integer
            Private _Created As Integer
            Private _DataBaseName As Integer
            Private _DataBaseServerName As Integer
            Private _Version As Integer
            Private _VersionLastUpdated As Integer
            Private _APIKey As Integer


            ''' <summary>
            ''' Resolves the same eleven column names as the other installation wrappers, so all
            ''' must appear in the Installation_LoadById result.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()

                _ID = GartaNiaDB.SQLDataReader.GetOrdinal("ID")
                _CustomerId = GartaNiaDB.SQLDataReader.GetOrdinal("CustomerId")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _LicenseKey = GartaNiaDB.SQLDataReader.GetOrdinal("LicenseKey")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _DataBaseName = GartaNiaDB.SQLDataReader.GetOrdinal("DataBaseName")
                _DataBaseServerName = GartaNiaDB.SQLDataReader.GetOrdinal("DataBaseServerName")
                _Version = GartaNiaDB.SQLDataReader.GetOrdinal("Version")
                _VersionLastUpdated = GartaNiaDB.SQLDataReader.GetOrdinal("VersionLastUpdated")
                _APIKey = GartaNiaDB.SQLDataReader.GetOrdinal("APIKey")

            End Sub


            Public ReadOnly Property ID As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ID)
                End Get
            End Property

            Public ReadOnly Property CustomerId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CustomerId)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property LicenseKey As String
                Get
                    Return GartaNiaDB.GetString(_LicenseKey)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property DataBaseName As String
                Get
                    Return GartaNiaDB.GetString(_DataBaseName)
                End Get
            End Property

            Public ReadOnly Property DataBaseServerName As String
                Get
                    Return GartaNiaDB.GetString(_DataBaseServerName)
                End Get
            End Property

            Public ReadOnly Property Version As String
                Get
                    Return GartaNiaDB.GetString(_Version)
                End Get
            End Property

            Public ReadOnly Property VersionLastUpdated As Date
                Get
                    Return GartaNiaDB.GetDateTime(_VersionLastUpdated)
                End Get
            End Property

            Public ReadOnly Property APIKey As Guid
                Get
                    Return GartaNiaDB.GetGuid(_APIKey)
                End Get
            End Property

        End Class

#End Region ' Dataaccess

#End Region ' LoadById

#Region " LoadListOfAllIds"

        ''' <summary>
        ''' Returns the ID column of every row from Installation_LoadAllIds in result order; an
        ''' empty result gives an empty list.
        ''' </summary>
        Public Overrides Function LoadListOfAllIds() As List(Of Integer)

            Dim objects As List(Of Integer) = New List(Of Integer)

            Dim dr As LoadAllIdsDR

            Try

                dr = New LoadAllIdsDR(LoadAllIds_DR())

                While dr.Read()

                    objects.Add(dr.ID)

                End While

            Finally

                dr?.Close()

            End Try

            Return objects

        End Function

#Region " Dataaccess"

        ''' <summary>
        ''' Takes no parameters; like the other _DR functions, the returned reader owns the
        ''' connection and closes it when the reader is closed.
        ''' </summary>
        Private Function LoadAllIds_DR() As SqlClient.SqlDataReader

            Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

            Dim cm As SqlClient.SqlCommand = New SqlClient.SqlCommand("Installation_LoadAllIds", cn)

            cm.CommandType = CommandType.StoredProcedure

            cn.Open()

            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Dispose()
                Throw
            End Try


        End Function

        ''' <summary>
        ''' Maps only the ID column, so the procedure may return further columns without affecting
        ''' this reader.
        ''' </summary>
        Private Class LoadAllIdsDR
            Inherits Database.Provider.StoredProcedureWrapperBase

            Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _ID As Integer

            Protected Overrides Sub GetOrdinal()

                _ID = GartaNiaDB.SQLDataReader.GetOrdinal("ID")

            End Sub


            Public ReadOnly Property ID As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ID)
                End Get
            End Property
        End Class


#End Region ' Dataaccess

#End Region ' LoadListOfAllIds

#Region " Save"


        ''' <summary>
        ''' Sends the editable fields to Installation_Save and returns the procedure's return value
        ''' as an Integer; the connection is closed in Finally whether the call succeeds or throws.
        ''' </summary>
        Public Overrides Function Save(Installation As GartaNia.Fundamentals.Model.LicenseManager.Installation) As Integer

            ' Connection and command are created before the Try, so the Finally can close the
            ' connection even when adding parameters or opening fails; closing a connection that
            ' never opened does not throw.
            Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As SqlClient.SqlCommand = New SqlClient.SqlCommand("Installation_Save", cn)

            Try

                With Installation

                    cm.Parameters.Add("@ID", SqlDbType.Int).Value = .InstallationId
                    cm.Parameters.Add("@CustomerId", SqlDbType.Int).Value = .CustomerId
                    cm.Parameters.Add("@Description", SqlDbType.NVarChar).Value = .Description

                    ' The stored license key is rebuilt from GetLicenseKeyXML on every save and
                    ' encrypted with the key string the FillProperties overloads use for
                    ' DecryptData; the LicenseKey property itself is not sent.
                    Dim encryptedLicenseKey = GartaNia.Fundamentals.Model.LicenseManager.Installation.EncryptData(.GetLicenseKeyXML(), "<license-key-encryption-key>")

                    cm.Parameters.Add("@LicenseKey", SqlDbType.NVarChar).Value = encryptedLicenseKey
                    cm.Parameters.Add("@CreatedBy", SqlDbType.NVarChar, 50).Value = .CreatedBy
                    cm.Parameters.Add("@DataBaseName", SqlDbType.NVarChar, 50).Value = .DataBaseName
                    cm.Parameters.Add("@DataBaseServerName", SqlDbType.NVarChar, 50).Value = .DataBaseServerName
                    ' A Nothing version is replaced with an empty string, so @Version always
                    ' carries a value; APIKey, Created and VersionLastUpdated are read on load but
                    ' are not sent here.
                    Dim versionToStore As String = .Version
                    If versionToStore Is Nothing Then
                        versionToStore = String.Empty
                    End If

                    cm.Parameters.Add("@Version", SqlDbType.NVarChar, 50).Value = versionToStore

                End With

                ' A ReturnValue parameter receives the integer the procedure returns; it is filled
                ' only once ExecuteNonQuery has finished, which is why it is read afterwards.
                cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                cm.CommandType = CommandType.StoredProcedure

                cn.Open()

                cm.ExecuteNonQuery()

                Return CInt(cm.Parameters("@ReturnId").Value)

            Finally

                cn.Close()

            End Try

        End Function

#End Region ' Save

#Region " RefreshLicenseKey"

        ''' <summary>
        ''' Loads the installation, sets LicenseKey from a fresh GetLicenseKeyXML and saves it
        ''' through the provider's Installation member; the id must exist, since LoadById returns
        ''' Nothing for an unknown id and the next line dereferences the result.
        ''' </summary>
        Public Overrides Sub RefreshLicenseKey(installationId As Integer)

            Dim Installation As GartaNia.Fundamentals.Model.LicenseManager.Installation = DatabaseProvider.Installation.LoadById(installationId)

            Installation.LicenseKey = Installation.GetLicenseKeyXML()

            ' Save encrypts GetLicenseKeyXML again on its own, and the integer it returns is not
            ' used here.
            DatabaseProvider.Installation.Save(Installation)

        End Sub

#End Region ' RefreshLicenseKey

#Region " CheckName"

        ''' <summary>
        ''' Runs Installation_CheckName with the id, customer and database name and turns the
        ''' procedure's integer return value into a Boolean: 0 gives False and any other value True,
        ''' so a return of 1 gives True.
        ''' </summary>
        Public Overrides Function CheckName(id As Integer, customerId As Integer, dataBaseName As String) As Boolean

            Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

            Dim cm As SqlClient.SqlCommand = New SqlClient.SqlCommand("Installation_CheckName", cn)

            cm.Parameters.Add("@ID", SqlDbType.Int).Value = id
            cm.Parameters.Add("@CustomerID", SqlDbType.Int).Value = customerId
            cm.Parameters.Add("@DataBaseName", SqlDbType.NVarChar, 50).Value = dataBaseName
            cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            cm.CommandType = CommandType.StoredProcedure

            ' A failure to open or execute disposes the connection and rethrows; on success it is
            ' closed below before the return value is read, then disposed.
            Try
                cn.Open()

                cm.ExecuteNonQuery()
            Catch
                cn.Dispose()
                Throw
            End Try

            cn.Close()

            ' The return-value parameter stays readable after the connection closes, because its
            ' value was set when ExecuteNonQuery finished.
            Dim returnValue As Boolean = CBool(cm.Parameters("@ReturnId").Value)

            cn.Dispose()

            Return returnValue

        End Function

#End Region ' CheckName

#Region " StoreGartaNiaVersion"

        ''' <summary>
        ''' Opens a data connection to the GartaNia Installations database and calls the Installation_StoreGartaNiaVersion stored procedure
        ''' </summary>
        Public Overrides Function StoreGartaNiaVersion(encryptedLicenseKeyHash As Byte(), version As String) As Integer

            Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

            Dim cm As SqlClient.SqlCommand = New SqlClient.SqlCommand("Installation_StoreGartaNiaVersion", cn)

            ' The caller supplies the hash already computed; this method only sends it as
            ' VarBinary with a declared size of 50.
            cm.Parameters.Add("@LicenseKeyHash", SqlDbType.VarBinary, 50).Value = encryptedLicenseKeyHash
            cm.Parameters.Add("@Version", SqlDbType.NVarChar, 50).Value = version
            ' Despite its name, @RowCount is a ReturnValue parameter, so it holds the procedure's
            ' RETURN value; the row count returned by ExecuteNonQuery is discarded.
            cm.Parameters.Add("@RowCount", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            cm.CommandType = CommandType.StoredProcedure

            Try
                cn.Open()

                cm.ExecuteNonQuery()
            Catch
                cn.Dispose()
                Throw
            End Try

            cn.Close()

            ' DirectCast needs the boxed value to be an Integer exactly, which holds for a
            ' ReturnValue parameter declared as SqlDbType.Int.
            Dim returnValue As Integer = DirectCast(cm.Parameters("@RowCount").Value, Integer)

            cn.Dispose()

            Return returnValue

        End Function

#End Region ' StoreGartaNiaVersion

#Region " StoreGartaNiaVersionNew"

        ''' <summary>
        ''' Opens a data connection to the GartaNia Installations database and calls the Installation_StoreGartaNiaVersionNew stored procedure
        ''' </summary>
        Public Overrides Function StoreGartaNiaVersionNew(customerName As String, encryptedDatabaseName As Byte(), version As String) As Integer

            Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

            Dim cm As SqlClient.SqlCommand = New SqlClient.SqlCommand("Installation_StoreGartaNiaVersionNew", cn)

            ' Same flow as StoreGartaNiaVersion, but the row is identified by the customer name
            ' (NVarChar 200) plus a database-name hash instead of a license-key hash.
            cm.Parameters.Add("@CustomerName", SqlDbType.NVarChar, 200).Value = customerName
            cm.Parameters.Add("@DatabaseNameHash", SqlDbType.VarBinary, 50).Value = encryptedDatabaseName
            cm.Parameters.Add("@Version", SqlDbType.NVarChar, 50).Value = version
            cm.Parameters.Add("@RowCount", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            cm.CommandType = CommandType.StoredProcedure

            Try
                cn.Open()

                cm.ExecuteNonQuery()
            Catch
                cn.Dispose()
                Throw
            End Try

            cn.Close()

            Dim returnValue As Integer = DirectCast(cm.Parameters("@RowCount").Value, Integer)

            cn.Dispose()

            Return returnValue

        End Function
#End Region ' StoreGartaNiaVersionNew
#Region " LoadByCustomer"

        ''' <summary>
        ''' Finds the installation for a customer name and database-name hash through
        ''' Installation_LoadByCustomer; unlike LoadById, no row gives a new Installation with
        ''' default property values rather than Nothing, because ObjectData is created before the
        ''' query.
        ''' </summary>
        Public Overrides Function LoadByCustomer(customerName As String, encryptedDatabaseNameHash As Byte()) As GartaNia.Fundamentals.Model.LicenseManager.Installation

            Dim ObjectData As GartaNia.Fundamentals.Model.LicenseManager.Installation = New GartaNia.Fundamentals.Model.LicenseManager.Installation(DatabaseProvider)

            Dim dr As InstallationLoadByCustomer

            Try

                dr = New InstallationLoadByCustomer(InstallationLoadByCustomer_DR(customerName, encryptedDatabaseNameHash))

                If dr.Read() Then

                    ObjectData = New GartaNia.Fundamentals.Model.LicenseManager.Installation(DatabaseProvider)

                    FillProperties(ObjectData, dr)

                End If

            Finally

                dr?.Close()

            End Try

            Return ObjectData

        End Function

#Region " Dataaccess"

        ''' <summary>
        ''' Both lookup values go in as parameters, the hash as VarBinary(50); as with the other _DR
        ''' functions, the returned reader owns the connection.
        ''' </summary>
        Private Function InstallationLoadByCustomer_DR(customerName As String, encryptedDatabaseNameHash As Byte()) As SqlClient.SqlDataReader

            Dim cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

            Dim cm = New SqlClient.SqlCommand("Installation_LoadByCustomer", cn)

            With cm.Parameters
                .Add("@CustomerName", SqlDbType.NVarChar, 200).Value = customerName
                .Add("@DatabaseNameHash", SqlDbType.VarBinary, 50).Value = encryptedDatabaseNameHash
            End With

            cm.CommandType = CommandType.StoredProcedure

            cn.Open()

            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Dispose()
                Throw
            End Try

        End Function


        ''' <summary>
        ''' Third copy of the row mapping, selected when the reader is wrapped in
        ''' InstallationLoadByCustomer.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.LicenseManager.Installation, dr As InstallationLoadByCustomer)

            ObjectData.InstallationId = dr.ID
            ObjectData.CustomerId = dr.CustomerId
            ObjectData.Description = dr.Description
            ObjectData.APIKey = dr.APIKey
            ObjectData.LicenseKey = GartaNia.Fundamentals.Model.LicenseManager.Installation.DecryptData(dr.LicenseKey, "<license-key-encryption-key>")
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.Created = dr.Created
            ObjectData.DataBaseName = dr.DataBaseName
            ObjectData.DataBaseServerName = dr.DataBaseServerName
            ObjectData.Version = dr.Version
            ObjectData.VersionLastUpdated = dr.VersionLastUpdated

        End Sub

        ''' <summary>
        ''' Same eleven-column map as the other installation wrappers, applied to the
        ''' Installation_LoadByCustomer result.
        ''' </summary>
        Private Class InstallationLoadByCustomer
            Inherits Database.Provider.StoredProcedureWrapperBase

            Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _ID As Integer
            Private _CustomerId As Integer
            Private _Description As Integer
            Private _LicenseKey As Integer
            Private _CreatedBy As Integer
            Private _Created As Integer
            Private _DataBaseName As Integer
            Private _DataBaseServerName As Integer
            Private _Version As Integer
            Private _VersionLastUpdated As Integer
            Private _APIKey As Integer


            Protected Overrides Sub GetOrdinal()

                _ID = GartaNiaDB.SQLDataReader.GetOrdinal("ID")
                _CustomerId = GartaNiaDB.SQLDataReader.GetOrdinal("CustomerId")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _LicenseKey = GartaNiaDB.SQLDataReader.GetOrdinal("LicenseKey")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _DataBaseName = GartaNiaDB.SQLDataReader.GetOrdinal("DataBaseName")
                _DataBaseServerName = GartaNiaDB.SQLDataReader.GetOrdinal("DataBaseServerName")
                _Version = GartaNiaDB.SQLDataReader.GetOrdinal("Version")
                _VersionLastUpdated = GartaNiaDB.SQLDataReader.GetOrdinal("VersionLastUpdated")
                _APIKey = GartaNiaDB.SQLDataReader.GetOrdinal("APIKey")

            End Sub


            Public ReadOnly Property ID As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ID)
                End Get
            End Property

            Public ReadOnly Property CustomerId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CustomerId)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property LicenseKey As String
                Get
                    Return GartaNiaDB.GetString(_LicenseKey)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property DataBaseName As String
                Get
                    Return GartaNiaDB.GetString(_DataBaseName)
                End Get
            End Property

            Public ReadOnly Property DataBaseServerName As String
                Get
                    Return GartaNiaDB.GetString(_DataBaseServerName)
                End Get
            End Property

            Public ReadOnly Property Version As String
                Get
                    Return GartaNiaDB.GetString(_Version)
                End Get
            End Property

            Public ReadOnly Property VersionLastUpdated As Date
                Get
                    Return GartaNiaDB.GetDateTime(_VersionLastUpdated)
                End Get
            End Property

            Public ReadOnly Property APIKey As Guid
                Get
                    Return GartaNiaDB.GetGuid(_APIKey)
                End Get
            End Property
        End Class

#End Region ' Dataaccess
#End Region ' LoadByCustomer
    End Class

End Namespace
