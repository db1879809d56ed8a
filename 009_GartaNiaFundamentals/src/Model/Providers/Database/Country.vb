' Maps country records to SQL Server stored procedures for the address-book model, overriding the
' base country provider. Each public operation opens its own SqlConnection from the provider's
' connection string, runs one stored procedure and releases the connection before returning.
' Integer and boolean results come back through the procedure's return value parameter. Load
' operations instead hand a SqlDataReader to a nested wrapper class that resolves column ordinals
' and builds Country objects row by row. Save stores the country before its aliases so that added
' aliases can take the country's id.
Imports GartaNia.Fundamentals.Model.AddressBook
Imports Microsoft.Data.SqlClient
Imports System.ComponentModel

Namespace Model.Providers.Database
    Public Class Country
        Inherits GartaNia.Fundamentals.Model.Providers.AddressBook.Country

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the inherited Provider to the database provider type, which supplies the
        ''' ConnectionString used by every query and the CountryAlias provider used by LoadAll.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As GartaNia.Fundamentals.Model.Providers.Database.Provider
            Get
                Return Provider
            End Get
        End Property

#Region "InUse"

        ''' <summary>
        ''' The stored procedure's integer return value becomes the result: CBool turns any nonzero
        ''' value into True and zero into False.
        ''' </summary>
        Public Overrides Function InUse(ByVal countryId As Integer) As Boolean
            Dim result As Boolean
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Country_InUse", cn)

            Try
                cm.Parameters.Add("@CountryId", SqlDbType.Int).Value = countryId
                cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                cm.CommandType = CommandType.StoredProcedure

                cn.Open()
                cm.ExecuteNonQuery()
                result = CBool(cm.Parameters("@ReturnId").Value)
            Finally
                ' The Finally block closes and disposes the connection even when Open or
                ' ExecuteNonQuery throws, so no connection is left open.
                cn.Close()
                cn.Dispose()
            End Try

            Return result
        End Function

#End Region

#Region "Save Country"

        ''' <summary>
        ''' The country row is saved first and its returned id written back, so a new country has a
        ''' real id before the alias loops run. Deleted aliases are processed before added ones, and
        ''' each added alias is stamped with that id before its own Save. A failure in any alias
        ''' call propagates after the country row has already been stored.
        ''' </summary>
        Public Overrides Function Save(ByVal country As GartaNia.Fundamentals.Model.AddressBook.Country) As Integer
            country.CountryId = SaveCountry(country)

            For Each countryAlias As GartaNia.Fundamentals.Model.AddressBook.CountryAlias In country.DeletedAliases
                countryAlias.Delete()
            Next

            For Each countryAlias As GartaNia.Fundamentals.Model.AddressBook.CountryAlias In country.AddedAliases
                countryAlias.CountryId = country.CountryId
                countryAlias.Save()
            Next

            Return country.CountryId
        End Function

        ''' <summary>
        ''' Sends the current CountryId and Name, with Name limited to 50 characters, and returns
        ''' the stored procedure's return value converted with Convert.ToInt32. Save treats this
        ''' value as the country's id.
        ''' </summary>
        Private Function SaveCountry(ByVal country As GartaNia.Fundamentals.Model.AddressBook.Country) As Integer
            Dim result As Integer = 0
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Country_Save", cn)

            Try
                With country
                    cm.Parameters.Add("@CountryId", SqlDbType.Int).Value = .CountryId
                    cm.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = .Name
                    cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                cm.CommandType = CommandType.StoredProcedure

                cn.Open()
                cm.ExecuteNonQuery()
                result = System.Convert.ToInt32(cm.Parameters("@ReturnId").Value)
            Finally
                cn.Close()
                cn.Dispose()
            End Try

            Return result
        End Function

#End Region

#Region "Delete Country"

        ''' <summary>
        ''' Unlike the other commands, no value is read back. The Finally block still closes the
        ''' connection if execution fails.
        ''' </summary>
        Public Overrides Sub Delete(ByVal countryId As Integer)
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Country_Delete", cn)

            Try
                cm.Parameters.Add("@CountryId", SqlDbType.Int).Value = countryId
                cm.CommandType = CommandType.StoredProcedure

                cn.Open()
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try
        End Sub

#End Region

#Region "Load Country by id"

        ''' <summary>
        ''' Returns Nothing when the procedure yields no row, and reads at most one row. The Finally
        ''' block closes the wrapper whether or not filling the object throws.
        ''' </summary>
        Public Overrides Function LoadById(ByVal countryId As Integer) As GartaNia.Fundamentals.Model.AddressBook.Country
            Dim result As GartaNia.Fundamentals.Model.AddressBook.Country = Nothing
            Dim dr As CountryLoadById = Nothing
            Try
                ' The reader is opened with CommandBehavior.CloseConnection, so closing the reader
                ' also closes its connection.
                dr = New CountryLoadById(CountryLoadById_DR(countryId))
                If dr.Read Then
                    result = New GartaNia.Fundamentals.Model.AddressBook.Country(DatabaseProvider)
                    FillProperties(result, dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Copies the current row's values into the model object. This overload takes the LoadById
        ''' wrapper and has a twin for the LoadAll wrapper.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.AddressBook.Country, ByVal dr As CountryLoadById)
            With objectData
                .CountryId = dr.CountryId
                .Name = dr.Name
            End With
        End Sub

        ''' <summary>
        ''' The connection is opened before the Try, so an Open failure simply propagates. If
        ''' ExecuteReader fails, the Catch closes and disposes the connection and rethrows. On
        ''' success, the returned reader owns the connection through CloseConnection, and the caller
        ''' must close the reader to release it.
        ''' </summary>
        Private Function CountryLoadById_DR(ByVal countryId As Integer) As SqlDataReader
            Dim dr As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Country_LoadById", cn)

            cm.Parameters.Add("@CountryId", SqlDbType.Int).Value = countryId
            cm.CommandType = CommandType.StoredProcedure

            cn.Open()
            Try
                dr = cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                cn.Dispose()
                Throw
            End Try

            Return dr
        End Function

        ''' <summary>
        ''' Typed view over the Country_LoadById result set. The fields hold column ordinals rather
        ''' than values, which is why the name field is an Integer.
        ''' </summary>
        Private Class CountryLoadById
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            Private _CountryId As Integer
            Private _Name As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Looks up each column's position by name, so the properties do not depend on the
            ''' column order the procedure returns.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _CountryId = GartaNiaDB.SQLDataReader.GetOrdinal("CountryId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            End Sub

            Public ReadOnly Property CountryId() As Integer
                Get
                    ' Reads the current row's value at the stored ordinal, so this is only
                    ' meaningful after a successful Read.
                    Return GartaNiaDB.GetInteger(Me._CountryId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(Me._Name)
                End Get
            End Property

        End Class

#End Region

#Region "Load All"

        ''' <summary>
        ''' Builds one Country for each row. When loadAliases is True, it issues a separate alias
        ''' query for each country while the main reader and its connection are still open.
        ''' </summary>
        Public Overrides Function LoadAll(ByVal loadAliases As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Country)
            Dim result As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Country)
            Dim dr As CountryLoadAll = Nothing
            Try
                dr = New CountryLoadAll(CountryLoadAll_DR())
                While dr.Read
                    Dim country As New GartaNia.Fundamentals.Model.AddressBook.Country(DatabaseProvider)
                    FillProperties(country, dr)

                    If loadAliases Then
                        country.Aliases(False) = DatabaseProvider.CountryAlias.LoadByCountryId(country.CountryId)

                        ' Replaces a Nothing alias result with an empty list, so a country loaded
                        ' with aliases never has Nothing there.
                        If country.Aliases(False) Is Nothing Then
                            country.Aliases(False) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.CountryAlias)
                        End If
                    End If

                    ' When no rows are returned, the method gives back an empty list rather than
                    ' Nothing.
                    result.Add(country)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return result
        End Function

        Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.AddressBook.Country, ByVal dr As CountryLoadAll)
            With objectData
                .CountryId = dr.CountryId
                .Name = dr.Name
            End With
        End Sub

        ''' <summary>
        ''' Follows the same connection ownership pattern as CountryLoadById_DR but sends no
        ''' parameters.
        ''' </summary>
        Private Function CountryLoadAll_DR() As SqlDataReader
            Dim dr As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Country_LoadAll", cn)

            cm.CommandType = CommandType.StoredProcedure

            cn.Open()
            Try
                dr = cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                cn.Dispose()
                Throw
            End Try

            Return dr
        End Function

        ''' <summary>
        ''' Typed view over the Country_LoadAll result set. Its fields hold column ordinals,
        ''' resolved by name in GetOrdinal.
        ''' </summary>
        Private Class CountryLoadAll
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            Private _CountryId As Integer
            Private _Name As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _CountryId = GartaNiaDB.SQLDataReader.GetOrdinal("CountryId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            End Sub

            Public ReadOnly Property CountryId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(Me._CountryId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(Me._Name)
                End Get
            End Property

        End Class

#End Region

#Region "Check Country name"

        ''' <summary>
        ''' Sends the country id together with the candidate name, limited to 50 characters. A
        ''' nonzero return value from the procedure gives True and zero gives False.
        ''' </summary>
        Public Overrides Function CheckName(ByVal countryId As Integer, ByVal name As String) As Boolean
            Dim result As Boolean
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Country_CheckName", cn)

            Try
                cm.Parameters.Add("@CountryId", SqlDbType.Int).Value = countryId
                cm.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = name
                cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                cm.CommandType = CommandType.StoredProcedure

                cn.Open()
                cm.ExecuteNonQuery()
                result = CBool(cm.Parameters("@ReturnId").Value)
            Finally
                ' The connection is closed and disposed in the Finally block, so it is released on
                ' both success and failure.
                cn.Close()
                cn.Dispose()
            End Try

            Return result
        End Function

#End Region

    End Class

End Namespace
