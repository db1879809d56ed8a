' Reads and writes the per-country overrides of an address format through SQL Server stored
' procedures, using the owning database provider's connection string. Save and Delete run a
' procedure with ExecuteNonQuery, and Save returns the id from the procedure's return value. The
' two loads, by row id and by parent format id, get a data reader from a private _DR helper opened
' with CommandBehavior.CloseConnection, wrap it in a nested typed reader and copy rows into model
' objects through FillProperties overloads. LoadByAddressFormat is what the address format loader
' uses to fill a format's country list.
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNiaDB

Namespace Model.Providers.Database
    ''' <summary>
    ''' Database implementation of the address-format-country provider; no connection or reader
    ''' outlives a single call.
    ''' </summary>
    Public Class AddressFormatCountry
        Inherits Providers.AddressBook.AddressFormatCountry

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Typed view of the base class's Provider, used only for its ConnectionString.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Me.Provider
            End Get
        End Property


        ''' <summary>
        ''' Sends every field, including the parent format id and country id, to
        ''' AddressFormatCountry_Save and returns the procedure's return value as the row id.
        ''' </summary>
        Public Overrides Function Save(addressFormatCountry As Model.AddressBook.AddressFormatCountry) As Integer

            Dim AddressFormatCountryId As Integer = 0

            Dim sqlCon As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCmd As New Microsoft.Data.SqlClient.SqlCommand("AddressFormatCountry_Save", sqlCon)
            Try
                With addressFormatCountry
                    sqlCmd.Parameters.Add("@AddressFormatCountryId", SqlDbType.Int).Value = .AddressFormatCountryId
                    sqlCmd.Parameters.Add("@AddressFormatId", SqlDbType.Int).Value = .AddressFormatId
                    sqlCmd.Parameters.Add("@CountryId", SqlDbType.Int).Value = .CountryId
                    sqlCmd.Parameters.Add("@ContactTemplate", SqlDbType.NVarChar).Value = .ContactTemplate
                    sqlCmd.Parameters.Add("@CompanyTemplate", SqlDbType.NVarChar).Value = .CompanyTemplate
                    sqlCmd.Parameters.Add("@CompanyContactTemplate", SqlDbType.NVarChar).Value = .CompanyContactTemplate
                    ' Active goes out as a SQL bit, so True is stored as 1 and False as 0.
                    sqlCmd.Parameters.Add("@Active", SqlDbType.Bit).Value = .Active
                    sqlCmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                sqlCmd.CommandType = CommandType.StoredProcedure
                sqlCon.Open()
                sqlCmd.ExecuteNonQuery()
                ' Convert.ToInt32 turns the boxed return value into the id; this runs before
                ' Finally closes the connection.
                AddressFormatCountryId = System.Convert.ToInt32(sqlCmd.Parameters("@ReturnId").Value)
            Finally
                sqlCon.Close()
                ' Here the connection is disposed as well as closed, inside Finally, so it is
                ' released even when the procedure fails.
                sqlCon.Dispose()
            End Try

            Return AddressFormatCountryId

        End Function


        ''' <summary>
        ''' Runs AddressFormatCountry_Delete for one row id and does not check whether a row was
        ''' removed.
        ''' </summary>
        Public Overrides Sub Delete(addressFormatCountryId As Integer)

            Dim sqlCon As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCmd As New Microsoft.Data.SqlClient.SqlCommand("AddressFormatCountry_Delete", sqlCon)
            Try
                sqlCmd.Parameters.Add("@AddressFormatCountryId", SqlDbType.Int).Value = addressFormatCountryId
                sqlCmd.CommandType = CommandType.StoredProcedure
                sqlCon.Open()
                sqlCmd.ExecuteNonQuery()
            Finally
                sqlCon.Close()
            End Try
        End Sub


        ''' <summary>
        ''' Returns the override row with this id, or Nothing when the procedure yields no row,
        ''' because loadedCountry is then never assigned.
        ''' </summary>
        Public Overrides Function LoadById(addressFormatCountryId As Integer) As Model.AddressBook.AddressFormatCountry

            Dim loadedCountry As Model.AddressBook.AddressFormatCountry
            Dim dr As AddressFormatCountryLoadById
            Try
                dr = New AddressFormatCountryLoadById(AddressFormatCountryLoadById_DR(addressFormatCountryId))
                ' Only the first row is used; any further rows are ignored.
                If dr.Read = True Then
                    loadedCountry = New Model.AddressBook.AddressFormatCountry(DatabaseProvider)
                    FillProperties(loadedCountry, dr)
                End If
            Finally
                ' dr is Nothing if the helper threw, so the check avoids a second exception hiding
                ' the first.
                If Not dr Is Nothing Then dr.Close()
            End Try
            Return loadedCountry

        End Function

        ''' <summary>
        ''' Copies every mapped column into the model object, with Active and the ids read through
        ''' the wrapper's typed getters.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.AddressBook.AddressFormatCountry, dr As AddressFormatCountryLoadById)
            objectData.AddressFormatCountryId = dr.AddressFormatCountryId
            objectData.AddressFormatId = dr.AddressFormatId
            objectData.CountryId = dr.CountryId
            objectData.ContactTemplate = dr.ContactTemplate
            objectData.CompanyTemplate = dr.CompanyTemplate
            objectData.CompanyContactTemplate = dr.CompanyContactTemplate
            objectData.Active = dr.Active
        End Sub

        ''' <summary>
        ''' Opens a connection and hands it to the returned reader; the caller owns it and must
        ''' close the reader to release the connection.
        ''' </summary>
        Private Function AddressFormatCountryLoadById_DR(addressFormatCountryId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
            Dim sqlCon As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCmd As New Microsoft.Data.SqlClient.SqlCommand("AddressFormatCountry_LoadById", sqlCon)
            sqlCmd.Parameters.Add("@AddressFormatCountryId", SqlDbType.Int).Value = addressFormatCountryId
            sqlCmd.CommandType = CommandType.StoredProcedure
            sqlCon.Open()
            Try
                ' CommandBehavior.CloseConnection ties the connection to the reader, so this
                ' method does not close it when ExecuteReader succeeds.
                Return sqlCmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' On failure no reader owns the connection, so it is closed here before the
                ' original exception is rethrown.
                sqlCon.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Typed wrapper over the AddressFormatCountry_LoadById reader: GetOrdinal caches each
        ''' column's position by name, and each property reads the current row at that position.
        ''' </summary>
        Private Class AddressFormatCountryLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' These fields are column positions, not data; each starts at 0 until GetOrdinal sets
            ''' it.
            ''' </summary>
            Private _AddressFormatCountryId As Integer
            Private _AddressFormatId As Integer
            Private _CountryId As Integer
            Private _ContactTemplate As Integer
            Private _CompanyTemplate As Integer
            Private _CompanyContactTemplate As Integer
            Private _Active As Integer

            ''' <summary>
            ''' Looks up all seven columns by name, so the result's column order can change, but a
            ''' column that is missing or renamed makes this lookup fail.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _AddressFormatCountryId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressFormatCountryId")
                _AddressFormatId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressFormatId")
                _CountryId = GartaNiaDB.SQLDataReader.GetOrdinal("CountryId")
                _ContactTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTemplate")
                _CompanyTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("CompanyTemplate")
                _CompanyContactTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("CompanyContactTemplate")
                _Active = GartaNiaDB.SQLDataReader.GetOrdinal("Active")
            End Sub

            Public ReadOnly Property AddressFormatCountryId As Integer
                Get
                    AddressFormatCountryId = GartaNiaDB.GetInteger(_AddressFormatCountryId)
                End Get
            End Property

            Public ReadOnly Property AddressFormatId As Integer
                Get
                    AddressFormatId = GartaNiaDB.GetInteger(_AddressFormatId)
                End Get
            End Property

            Public ReadOnly Property CountryId As Integer
                Get
                    CountryId = GartaNiaDB.GetInteger(_CountryId)
                End Get
            End Property

            Public ReadOnly Property ContactTemplate As String
                Get
                    ContactTemplate = GartaNiaDB.GetString(_ContactTemplate)
                End Get
            End Property

            Public ReadOnly Property CompanyTemplate As String
                Get
                    CompanyTemplate = GartaNiaDB.GetString(_CompanyTemplate)
                End Get
            End Property

            Public ReadOnly Property CompanyContactTemplate As String
                Get
                    CompanyContactTemplate = GartaNiaDB.GetString(_CompanyContactTemplate)
                End Get
            End Property

            ''' <summary>
            ''' Read through GartaNiaDB.GetBoolean, the value saved from the bit parameter in Save.
            ''' </summary>
            Public ReadOnly Property Active As Boolean
                Get
                    Active = GartaNiaDB.GetBoolean(_Active)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Loads every override row whose parent is this address format, in reader order, as a list
        ''' that is empty rather than Nothing when there are none.
        ''' </summary>
        Public Overrides Function LoadByAddressFormat(addressFormatId As Integer) As GartaNiaObjectList(Of Model.AddressBook.AddressFormatCountry)

            Dim LoadedObjects As New GartaNiaObjectList(Of Model.AddressBook.AddressFormatCountry)

            Dim dr As AddressFormatCountry_LoadByAddressFormat
            Try
                ' The helper filters by format id on the server; this method does no filtering of
                ' its own.
                dr = New AddressFormatCountry_LoadByAddressFormat(AddressFormatCountry_LoadByAddressFormat_DR(addressFormatId))

                ' Each row becomes its own model object bound to the same database provider.
                While (dr.Read = True)

                    Dim loadedCountry As New Model.AddressBook.AddressFormatCountry(DatabaseProvider)
                    FillProperties(loadedCountry, dr)
                    LoadedObjects.Add(loadedCountry)
                End While
            Finally
                ' Closing the wrapper also closes the connection opened by the helper, through
                ' CommandBehavior.CloseConnection.
                If Not dr Is Nothing Then dr.Close()
            End Try
            Return LoadedObjects
        End Function

        ''' <summary>
        ''' Overload for the by-format reader; it maps the same seven fields as the by-id overload
        ''' because the two wrapper classes share no common type.
        ''' </summary>
        Private Sub FillProperties(objectData As Model.AddressBook.AddressFormatCountry, dr As AddressFormatCountry_LoadByAddressFormat)
            objectData.AddressFormatCountryId = dr.AddressFormatCountryId
            objectData.AddressFormatId = dr.AddressFormatId
            objectData.CountryId = dr.CountryId
            objectData.ContactTemplate = dr.ContactTemplate
            objectData.CompanyTemplate = dr.CompanyTemplate
            objectData.CompanyContactTemplate = dr.CompanyContactTemplate
            objectData.Active = dr.Active
        End Sub

        ''' <summary>
        ''' Same ownership rule as the by-id helper: the returned reader owns the connection, which
        ''' is closed here only if ExecuteReader fails.
        ''' </summary>
        Private Function AddressFormatCountry_LoadByAddressFormat_DR(addressFormatId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
            Dim sqlCon As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCmd As New Microsoft.Data.SqlClient.SqlCommand("AddressFormatCountry_LoadByAddressFormat", sqlCon)
            sqlCmd.Parameters.Add("@AddressFormatId", SqlDbType.Int).Value = addressFormatId
            sqlCmd.CommandType = CommandType.StoredProcedure
            sqlCon.Open()
            Try
                Return sqlCmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                sqlCon.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Typed wrapper over the AddressFormatCountry_LoadByAddressFormat result set; it maps the
        ''' same columns as the by-id wrapper, but separately.
        ''' </summary>
        Private Class AddressFormatCountry_LoadByAddressFormat
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Column positions cached by GetOrdinal; the getters below read wrong columns if it
            ''' has not yet run.
            ''' </summary>
            Private _AddressFormatCountryId As Integer
            Private _AddressFormatId As Integer
            Private _CountryId As Integer
            Private _ContactTemplate As Integer
            Private _CompanyTemplate As Integer
            Private _CompanyContactTemplate As Integer
            Private _Active As Integer

            ''' <summary>
            ''' Name-based lookup keeps this wrapper correct if the procedure reorders its columns.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _AddressFormatCountryId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressFormatCountryId")
                _AddressFormatId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressFormatId")
                _CountryId = GartaNiaDB.SQLDataReader.GetOrdinal("CountryId")
                _ContactTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTemplate")
                _CompanyTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("CompanyTemplate")
                _CompanyContactTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("CompanyContactTemplate")
                _Active = GartaNiaDB.SQLDataReader.GetOrdinal("Active")
            End Sub

            Public ReadOnly Property AddressFormatCountryId As Integer
                Get
                    AddressFormatCountryId = GartaNiaDB.GetInteger(_AddressFormatCountryId)
                End Get
            End Property

            Public ReadOnly Property AddressFormatId As Integer
                Get
                    AddressFormatId = GartaNiaDB.GetInteger(_AddressFormatId)
                End Get
            End Property

            Public ReadOnly Property CountryId As Integer
                Get
                    CountryId = GartaNiaDB.GetInteger(_CountryId)
                End Get
            End Property

            Public ReadOnly Property ContactTemplate As String
                Get
                    ContactTemplate = GartaNiaDB.GetString(_ContactTemplate)
                End Get
            End Property

            Public ReadOnly Property CompanyTemplate As String
                Get
                    CompanyTemplate = GartaNiaDB.GetString(_CompanyTemplate)
                End Get
            End Property

            Public ReadOnly Property CompanyContactTemplate As String
                Get
                    CompanyContactTemplate = GartaNiaDB.GetString(_CompanyContactTemplate)
                End Get
            End Property

            Public ReadOnly Property Active As Boolean
                Get
                    Active = GartaNiaDB.GetBoolean(_Active)
                End Get
            End Property

        End Class
    End Class
End Namespace
