' Reads and writes contact exclusions through SQL Server stored procedures, using the connection
' string of the Database.Provider given to the constructor. Loading calls a private reader
' function that opens a connection and returns a SqlDataReader. A nested wrapper class reads that
' reader by column name, and a FillProperties overload copies each row into a new
' AddressBook.ContactExclusion bound to the same provider. Save, Delete and CheckName each open
' their own connection for one procedure call and close it in Finally, so no connection is shared
' between calls. Save and CheckName read their result from the procedure's RETURN value.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Database

    Public Class ContactExclusion
        Inherits GartaNia.Fundamentals.Model.Providers.AddressBook.ContactExclusion

        Public Sub New(ByVal provider As Database.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' CType throws InvalidCastException if the inherited Provider is not a Database.Provider,
        ''' so every method that needs ConnectionString depends on this cast holding.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Database.Provider
            Get
                Return CType(Provider, Database.Provider)
            End Get
        End Property  ' DatabaseProvider

        ''' <summary>
        ''' Converts the integer RETURN value of ContactExclusion_CheckName with CBool, so a return
        ''' of 0 gives False and 1 (or any other nonzero value) gives True. The exclusion id is sent
        ''' together with the name.
        ''' </summary>
        Public Overrides Function CheckName(ByVal contactExclusionId As Integer, ByVal name As String) As Boolean
            Dim connection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As SqlCommand = New SqlCommand("ContactExclusion_CheckName", connection)

            command.Parameters.Add("@contactExclusionId", SqlDbType.Int).Value = contactExclusionId
            command.Parameters.Add("@name", SqlDbType.NVarChar, 50).Value = name

            command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            Try
                command.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try

            ' The RETURN value lives on the parameter object once ExecuteNonQuery has completed,
            ' so it can still be read after the connection was closed above.
            Dim returnId As Boolean = CBool(command.Parameters("@ReturnId").Value)

            connection.Dispose()

            Return returnId
        End Function  ' CheckName

        ''' <summary>
        ''' Any SQL error propagates to the caller only after the Finally has closed the connection.
        ''' </summary>
        Public Overrides Sub Delete(ByVal contactExclusionId As Integer)
            Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As SqlCommand = New SqlCommand("ContactExclusion_DeleteById", conn)

            Try
                comm.Parameters.Add(New SqlParameter("@ContactExclusionId", SqlDbType.Int)).Value = contactExclusionId
                comm.CommandType = CommandType.StoredProcedure
                conn.Open()
                comm.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub  ' Delete

        ''' <summary>
        ''' Each row of ContactExclusion_LoadAll becomes one new object; with no rows the list comes
        ''' back empty, not Nothing.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactExclusion)
            Dim contactExclusionList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactExclusion) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactExclusion)()
            Dim dr As Database.ContactExclusion.ContactExclusionLoadAll = Nothing
            Try
                dr = New GartaNia.Fundamentals.Model.Providers.Database.ContactExclusion.ContactExclusionLoadAll(ContactExclusionLoadAll_DR())
                While dr.Read()
                    Dim exclusion As GartaNia.Fundamentals.Model.AddressBook.ContactExclusion = New GartaNia.Fundamentals.Model.AddressBook.ContactExclusion(DatabaseProvider)
                    FillProperties(exclusion, dr)
                    contactExclusionList.Add(exclusion)
                End While
            Finally
                ' dr is still Nothing when ContactExclusionLoadAll_DR or the wrapper constructor
                ' throws, because the assignment never completes; this check keeps the Finally
                ' from raising a NullReferenceException over the original error.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return contactExclusionList
        End Function  ' LoadAll

        ''' <summary>
        ''' Returns Nothing when no row matches the id; if more than one row came back, only the
        ''' first is used.
        ''' </summary>
        Public Overrides Function LoadById(ByVal contactExclusionId As Integer) As GartaNia.Fundamentals.Model.AddressBook.ContactExclusion
            Dim exclusion As GartaNia.Fundamentals.Model.AddressBook.ContactExclusion = Nothing
            Dim dr As Database.ContactExclusion.ContactExclusionLoadById = Nothing
            Try
                dr = New Database.ContactExclusion.ContactExclusionLoadById(ContactExclusionLoadById_DR(contactExclusionId))
                If dr.Read() Then
                    exclusion = New GartaNia.Fundamentals.Model.AddressBook.ContactExclusion(DatabaseProvider)
                    FillProperties(exclusion, dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return exclusion
        End Function  ' LoadById

        ''' <summary>
        ''' Two overloads are needed because the two wrapper classes are separate types; the
        ''' compiler picks one from the declared type of dr.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.AddressBook.ContactExclusion, ByVal dr As Database.ContactExclusion.ContactExclusionLoadById)
            ObjectData.ContactExclusionId = dr.ContactExclusionId
            ObjectData.Name = dr.Name
        End Sub

        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.AddressBook.ContactExclusion, ByVal dr As Database.ContactExclusion.ContactExclusionLoadAll)
            ObjectData.ContactExclusionId = dr.ContactExclusionId
            ObjectData.Name = dr.Name
        End Sub

        ''' <summary>
        ''' Returns the RETURN value of ContactExclusion_Save converted with Convert.ToInt32. If the
        ''' call fails, the exception leaves after the connection closes, so the initial 0 is never
        ''' returned because of a failure.
        ''' </summary>
        Public Overrides Function Save(ByVal contactExclusion As GartaNia.Fundamentals.Model.AddressBook.ContactExclusion) As Integer
            Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As SqlCommand = New SqlCommand("ContactExclusion_Save", conn)

            Dim id As Integer = 0
            Try
                With contactExclusion
                    comm.Parameters.Add(New SqlParameter("@ContactExclusionId", SqlDbType.Int)).Value = .ContactExclusionId
                    comm.Parameters.Add(New SqlParameter("@Name", SqlDbType.NVarChar, 50)).Value = .Name
                    comm.Parameters.Add(New SqlParameter("@ReturnId", SqlDbType.Int)).Direction = ParameterDirection.ReturnValue
                End With
                comm.CommandType = CommandType.StoredProcedure
                conn.Open()

                comm.ExecuteNonQuery()

                id = System.Convert.ToInt32(comm.Parameters("@ReturnId").Value)
            Finally
                conn.Close()
            End Try

            Return id
        End Function  ' Save

#Region "ContactExclusionLoadAll"

        ''' <summary>
        ''' The fields hold column ordinals, not values, which is why _Name is an Integer while the
        ''' Name property returns a String. The getters read the current row at those positions.
        ''' </summary>
        Private Class ContactExclusionLoadAll
            Inherits Database.Provider.StoredProcedureWrapperBase

            Private _ContactExclusionId As Integer
            Private _Name As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Looking up columns by name makes column order in the result set irrelevant, but
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a missing or renamed
            ''' column.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ContactExclusionId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactExclusionId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            End Sub
            Public ReadOnly Property ContactExclusionId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactExclusionId)
                End Get
            End Property
            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
        End Class ' ContactExclusionLoadAll

        ''' <summary>
        ''' Open runs before the Try, so if it fails there is nothing to clean up. If ExecuteReader
        ''' fails, the Catch closes the connection and rethrows. On success the reader stays open
        ''' for the caller, and CommandBehavior.CloseConnection ties the connection to it.
        ''' </summary>
        Private Function ContactExclusionLoadAll_DR() As SqlDataReader
            Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As SqlCommand = New SqlCommand("ContactExclusion_LoadAll", conn)
            comm.CommandType = CommandType.StoredProcedure
            conn.Open()
            Try
                Return comm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function ' ContactExclusionLoadAll_DR

#End Region

#Region "ContactExclusionLoadById"

        ''' <summary>
        ''' Maps the same two columns as ContactExclusionLoadAll, for the ContactExclusion_LoadById
        ''' result.
        ''' </summary>
        Private Class ContactExclusionLoadById
            Inherits Database.Provider.StoredProcedureWrapperBase

            Private _ContactExclusionId As Integer
            Private _Name As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Protected Overrides Sub GetOrdinal()
                _ContactExclusionId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactExclusionId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            End Sub
            Public ReadOnly Property ContactExclusionId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactExclusionId)
                End Get
            End Property
            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
        End Class ' ContactExclusionLoadById

        Private Function ContactExclusionLoadById_DR(ByVal ContactExclusionId As Integer) As SqlDataReader
            Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As SqlCommand = New SqlCommand("ContactExclusion_LoadById", conn)
            comm.Parameters.Add(New SqlParameter("@ContactExclusionId", SqlDbType.Int)).Value = ContactExclusionId
            comm.CommandType = CommandType.StoredProcedure
            conn.Open()
            Try
                Return comm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function ' ContactExclusionLoadById_DR

#End Region

    End Class  ' ContactExclusion

End Namespace  ' GartaNia.Fundamentals.Model.Providers.Database
