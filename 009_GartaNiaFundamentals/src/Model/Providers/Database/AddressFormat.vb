' Reads and writes address formats through SQL Server stored procedures, one procedure per
' operation, using the connection string of the owning database provider. CheckName, InUse and
' Save run their procedure with ExecuteNonQuery and turn its integer return value into the result,
' while Delete only runs its procedure. The two loads get a data reader from a private _DR helper,
' wrap it in a nested typed reader class and copy each row into a model object through a
' FillProperties overload. Each reader is opened with CommandBehavior.CloseConnection, so closing
' it also closes its connection, and callers close the wrapper in a Finally block. Only LoadById
' also fills the format's country list.
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNiaDB

Namespace Model.Providers.Database
    ''' <summary>
    ''' Database-backed implementation of the address book address-format provider; every operation
    ''' opens its own short-lived connection, so no connection or reader state is shared between
    ''' calls.
    ''' </summary>
    Public Class AddressFormat
        Inherits Providers.AddressBook.AddressFormat

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Typed view of the base class's Provider, giving access to ConnectionString for every
        ''' command built here.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Me.Provider
            End Get
        End Property

        ''' <summary>
        ''' Asks the AddressFormat_CheckName procedure about a name together with an Id, and returns
        ''' its return value as a Boolean: any nonzero return gives True, zero gives False.
        ''' </summary>
        Public Overrides Function CheckName(Id As Integer, name As String) As Boolean

            Dim sqlCon As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCmd As New Microsoft.Data.SqlClient.SqlCommand("AddressFormat_CheckName", sqlCon)
            sqlCmd.Parameters.Add("@Id", SqlDbType.Int).Value = Id
            sqlCmd.Parameters.Add("@name", SqlDbType.NVarChar, 50).Value = name
            ' A ReturnValue parameter receives the procedure's RETURN code rather than a result
            ' set, which is why ExecuteNonQuery is enough here.
            sqlCmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            sqlCmd.CommandType = CommandType.StoredProcedure
            Try
                sqlCon.Open()
                sqlCmd.ExecuteNonQuery()
            Finally
                sqlCon.Close()
            End Try
            ' The return parameter is read after the connection is closed; its value was already
            ' filled when ExecuteNonQuery returned.
            CheckName = CBool(sqlCmd.Parameters("@ReturnId").Value)
            sqlCon.Dispose()

        End Function

        ''' <summary>
        ''' Runs AddressFormat_DeleteById for one id; the result is not checked, so deleting an id
        ''' that has no row raises nothing here.
        ''' </summary>
        Public Overrides Sub Delete(addressFormatId As Integer)

            Dim sqlCon As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCmd As New Microsoft.Data.SqlClient.SqlCommand("AddressFormat_DeleteById", sqlCon)
            Try
                sqlCmd.Parameters.Add("@AddressFormatId", SqlDbType.Int).Value = addressFormatId
                sqlCmd.CommandType = CommandType.StoredProcedure
                sqlCon.Open()
                sqlCmd.ExecuteNonQuery()
            Finally
                sqlCon.Close()
            End Try
        End Sub


        ''' <summary>
        ''' Same pattern as CheckName: the AddressFormat_InUse return code maps to True when nonzero
        ''' and False when zero.
        ''' </summary>
        Public Overrides Function InUse(addressFormatId As Integer) As Boolean

            Dim sqlCon As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCmd As New Microsoft.Data.SqlClient.SqlCommand("AddressFormat_InUse", sqlCon)
            sqlCmd.Parameters.Add("@addressFormatId", SqlDbType.Int).Value = addressFormatId
            sqlCmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            sqlCmd.CommandType = CommandType.StoredProcedure
            Try
                sqlCon.Open()
                sqlCmd.ExecuteNonQuery()
            Finally
                sqlCon.Close()
            End Try
            InUse = CBool(sqlCmd.Parameters("@ReturnId").Value)
            sqlCon.Dispose()

        End Function

        ''' <summary>
        ''' Returns every format the AddressFormat_LoadAll procedure yields, in reader order; an
        ''' empty result gives an empty list, not Nothing. Country lists are not loaded here, unlike
        ''' LoadById.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.AddressBook.AddressFormat)

            Dim LoadedObjects As New GartaNiaObjectList(Of Model.AddressBook.AddressFormat)

            Dim dr As AddressFormatLoadAll
            Try
                ' If the helper throws, dr stays Nothing, which is why the Finally block tests it
                ' before closing.
                dr = New AddressFormatLoadAll(AddressFormatLoadAll_DR())

                ' One new model object per row; each one is bound to the same database provider.
                While (dr.Read = True)

                    Dim loadedFormat As New Model.AddressBook.AddressFormat(DatabaseProvider)
                    FillProperties(loadedFormat, dr)
                    LoadedObjects.Add(loadedFormat)
                End While
            Finally
                ' Closing the wrapper releases the reader and, through
                ' CommandBehavior.CloseConnection, the connection opened by the helper.
                If Not dr Is Nothing Then dr.Close()
            End Try
            Return LoadedObjects
        End Function

        ''' <summary>
        ''' Loads a single format by id, or returns Nothing when the procedure yields no row, since
        ''' loadedFormat is then never assigned. Only the first row is read if more come back.
        ''' </summary>
        Public Overrides Function LoadById(addressFormatId As Integer) As Model.AddressBook.AddressFormat

            Dim loadedFormat As Model.AddressBook.AddressFormat
            Dim dr As AddressFormatLoadById
            Try
                dr = New AddressFormatLoadById(AddressFormatLoadById_DR(addressFormatId))
                If dr.Read = True Then
                    loadedFormat = New Model.AddressBook.AddressFormat(DatabaseProvider)
                    FillProperties(loadedFormat, dr)
                    ' The country list is loaded while this reader is still open; the database
                    ' country provider's loader opens its own connection, so the two do not
                    ' collide.
                    loadedFormat.AddressFormatCountries = Provider.AddressFormatCountry.LoadByAddressFormat(loadedFormat.AddressFormatId)
                    ' Guarantees callers a non-Nothing country list even if the country provider
                    ' returns Nothing; an empty list means no country overrides.
                    If loadedFormat.AddressFormatCountries Is Nothing Then loadedFormat.AddressFormatCountries = New GartaNiaObjectList(Of Model.AddressBook.AddressFormatCountry)
                End If
            Finally
                If Not dr Is Nothing Then dr.Close()
            End Try
            Return loadedFormat

        End Function

        ''' <summary>
        ''' Two overloads exist because the two reader wrappers are separate nested classes with no
        ''' shared type for these properties; the compiler picks the overload by the reader's
        ''' declared type.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.AddressBook.AddressFormat, dr As AddressFormatLoadById)
            ObjectData.AddressFormatId = dr.AddressFormatId
            ObjectData.Name = dr.Name
            ObjectData.ContactTemplate = dr.ContactTemplate
            ObjectData.CompanyTemplate = dr.CompanyTemplate
            ObjectData.CompanyContactTemplate = dr.CompanyContactTemplate
        End Sub
        Private Sub FillProperties(ByVal ObjectData As Model.AddressBook.AddressFormat, dr As AddressFormatLoadAll)
            ObjectData.AddressFormatId = dr.AddressFormatId
            ObjectData.Name = dr.Name
            ObjectData.ContactTemplate = dr.ContactTemplate
            ObjectData.CompanyTemplate = dr.CompanyTemplate
            ObjectData.CompanyContactTemplate = dr.CompanyContactTemplate
        End Sub

        ''' <summary>
        ''' Passes every field to AddressFormat_Save and returns the id from the procedure's return
        ''' value, so the caller learns the id of a newly stored row.
        ''' </summary>
        Public Overrides Function Save(addressFormat As Model.AddressBook.AddressFormat) As Integer

            Dim addressFormatId As Integer = 0

            Dim sqlCon As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCmd As New Microsoft.Data.SqlClient.SqlCommand("AddressFormat_Save", sqlCon)
            Try
                With addressFormat
                    sqlCmd.Parameters.Add("@AddressFormatId", SqlDbType.Int).Value = .AddressFormatId
                    ' The parameter size is 50 characters; SqlClient cuts longer names to that
                    ' size rather than raising an error.
                    sqlCmd.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = .Name
                    sqlCmd.Parameters.Add("@ContactTemplate", SqlDbType.NVarChar).Value = .ContactTemplate
                    sqlCmd.Parameters.Add("@CompanyTemplate", SqlDbType.NVarChar).Value = .CompanyTemplate
                    sqlCmd.Parameters.Add("@CompanyContactTemplate", SqlDbType.NVarChar).Value = .CompanyContactTemplate
                    sqlCmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                sqlCmd.CommandType = CommandType.StoredProcedure
                sqlCon.Open()
                sqlCmd.ExecuteNonQuery()
                ' Read before Finally closes the connection; if ExecuteNonQuery throws, the
                ' exception propagates and nothing is returned.
                addressFormatId = System.Convert.ToInt32(sqlCmd.Parameters("@ReturnId").Value)
            Finally
                sqlCon.Close()
            End Try

            Return addressFormatId

        End Function

        ''' <summary>
        ''' Opens a connection and hands it to the returned reader; the caller must close that
        ''' reader, or the connection stays open.
        ''' </summary>
        Private Function AddressFormatLoadAll_DR() As Microsoft.Data.SqlClient.SqlDataReader
            Dim sqlCon As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCmd As New Microsoft.Data.SqlClient.SqlCommand("AddressFormat_LoadAll", sqlCon)
            sqlCmd.CommandType = CommandType.StoredProcedure
            sqlCon.Open()
            Try
                ' CommandBehavior.CloseConnection ties the connection's lifetime to the reader, so
                ' this method never closes it on success.
                Return sqlCmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' On failure no reader exists to own the connection, so it is closed here before
                ' the exception is rethrown unchanged.
                sqlCon.Close()
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Same ownership rule as AddressFormatLoadAll_DR, with the id passed to
        ''' AddressFormat_LoadById.
        ''' </summary>
        Private Function AddressFormatLoadById_DR(AddressFormatId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
            Dim sqlCon As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCmd As New Microsoft.Data.SqlClient.SqlCommand("AddressFormat_LoadById", sqlCon)
            sqlCmd.Parameters.Add("@AddressFormatId", SqlDbType.Int).Value = AddressFormatId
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
        ''' Typed wrapper over the AddressFormat_LoadAll reader: GetOrdinal caches each column's
        ''' position by name, and each property reads the current row at that position.
        ''' </summary>
        Private Class AddressFormatLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' These hold column ordinals, not values; until GetOrdinal has filled them each one is
            ''' 0, so every getter would read the first column.
            ''' </summary>
            Private _AddressFormatId As Integer
            Private _Name As Integer
            Private _ContactTemplate As Integer
            Private _CompanyTemplate As Integer
            Private _CompanyContactTemplate As Integer

            ''' <summary>
            ''' Looks each column up by name once, so column order in the procedure's result may
            ''' change but a renamed or missing column makes the lookup fail.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _AddressFormatId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressFormatId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _ContactTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTemplate")
                _CompanyTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("CompanyTemplate")
                _CompanyContactTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("CompanyContactTemplate")
            End Sub

            Public ReadOnly Property AddressFormatId As Integer
                Get
                    AddressFormatId = GartaNiaDB.GetInteger(_AddressFormatId)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Name = GartaNiaDB.GetString(_Name)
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

        End Class

        ''' <summary>
        ''' Identical in shape to AddressFormatLoadAll but bound to the AddressFormat_LoadById
        ''' result set, so each procedure's columns are mapped separately.
        ''' </summary>
        Private Class AddressFormatLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _AddressFormatId As Integer
            Private _Name As Integer
            Private _ContactTemplate As Integer
            Private _CompanyTemplate As Integer
            Private _CompanyContactTemplate As Integer

            Protected Overrides Sub GetOrdinal()
                _AddressFormatId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressFormatId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _ContactTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTemplate")
                _CompanyTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("CompanyTemplate")
                _CompanyContactTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("CompanyContactTemplate")
            End Sub

            Public ReadOnly Property AddressFormatId As Integer
                Get
                    AddressFormatId = GartaNiaDB.GetInteger(_AddressFormatId)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Name = GartaNiaDB.GetString(_Name)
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

        End Class


    End Class
End Namespace
