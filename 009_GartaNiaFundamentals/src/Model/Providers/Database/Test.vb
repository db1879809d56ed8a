' Loads, saves and deletes Test objects in SQL Server through stored procedures named
' AddressType_*, mapping the Test's TestId and Name onto those procedures' id and name. LoadAll
' and LoadById each run a procedure through a helper that returns a reader opened with
' CloseConnection, wrap it in a class that resolves the TypeId and Name columns by ordinal, and
' copy each row into a new Test through the FillProperties overload that matches that wrapper.
' Save returns the id reported by the procedure's RETURN value, and Delete removes by id; both
' open and close their own connection.
Imports System
Imports Microsoft.Data
Imports GartaNia.Fundamentals.Model.Providers
Imports System.Data
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Database

    Public Class Test
        Inherits GartaNia.Fundamentals.Model.Providers.Test
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
#Region "Delete methods"

        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property


        Public Overrides Sub Delete(ByVal testId As Integer)
            ' Create sql connection using the connection string of the provider
            Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

            ' Create command
            Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("AddressType_DeleteById", sqlConnection)

            Try

                sqlCommand.Parameters.Add("@AddressTypeId", System.Data.SqlDbType.Int).Value = testId
                sqlCommand.CommandType = System.Data.CommandType.StoredProcedure

                sqlConnection.Open()
                sqlCommand.ExecuteNonQuery()
            Finally
                sqlConnection.Close()
            End Try
        End Sub

#End Region

#Region "Save methods"

        ''' <summary>
        ''' Sends TestId and Name to AddressType_Save and returns the procedure's RETURN value as
        ''' the id.
        ''' </summary>
        Public Overrides Function Save(ByVal test As GartaNia.Fundamentals.Model.Test) As Integer
            If test Is Nothing Then
                ' Return Nothing in a function typed Integer yields 0, so a Nothing test returns 0
                ' without touching the database.
                Return Nothing
            End If


            ' Declared before the Try so the Finally can reach it; the instance assigned inside
            ' the Try is the one disposed.
            Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection()
            Try
                sqlConnection = New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

                ' Create command
                Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("AddressType_Save", sqlConnection)

                With sqlCommand.Parameters
                    .Add("@AddressTypeId", SqlDbType.Int).Value = test.TestId
                    .Add("@Name", SqlDbType.NVarChar, 255).Value = test.Name
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                sqlCommand.CommandType = CommandType.StoredProcedure

                sqlConnection.Open()
                sqlCommand.ExecuteNonQuery()
                ' Return-value parameters are filled once ExecuteNonQuery completes, so reading
                ' @ReturnId after Close still works; the Finally then disposes the closed
                ' connection.
                sqlConnection.Close()

                Return CType(sqlCommand.Parameters("@ReturnId").Value, Integer)
            Finally
                sqlConnection.Dispose()
            End Try
        End Function

#End Region

#Region "Load methods"

        ''' <summary>
        ''' Returns an empty list when the procedure yields no rows; each row becomes a new Test
        ''' constructed with this provider.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Test)

            Dim objectCollection As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Test)

            ' get the data from the database
            Using dataReader As TestLoadAll = New TestLoadAll(TestLoadAll_DR)
                While dataReader.Read
                    ' go trought all returned rows from the database
                    ' create a test object for each row
                    Dim ObjectData As New GartaNia.Fundamentals.Model.Test(DatabaseProvider)
                    ' fill the properties of the ObjectData object
                    FillProperties(ObjectData, dataReader)
                    ' add the test object to the collection
                    objectCollection.Add(ObjectData)
                End While
            End Using

            Return objectCollection

        End Function
        ''' <summary>
        ''' Overload chosen by the wrapper type: LoadAll passes a TestLoadAll, so this one copies
        ''' TypeId into TestId and Name unchanged.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Test, dr As TestLoadAll)
            ' set the properties of the test object from the data row
            With ObjectData
                .TestId = dr.TypeId
                .Name = dr.Name
            End With
        End Sub
        ''' <summary>
        ''' Wraps the AddressType_SelectAll reader: GetOrdinal resolves TypeId and Name by name, and
        ''' the properties read those columns from the current row through GartaNiaDB.
        ''' </summary>
        Private Class TestLoadAll
            Inherits Provider.StoredProcedureWrapperBase
            ''' <summary>
            ''' Both fields hold column ordinals, so _Name is Integer even though the Name property
            ''' returns a string.
            ''' </summary>
            Private _TypeId, _Name As Integer

            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Protected Overrides Sub GetOrdinal()

                _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")

            End Sub

            Public ReadOnly Property TypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeId)
                End Get
            End Property
            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Once the reader is returned, the connection closes only when the reader is closed,
        ''' through CloseConnection.
        ''' </summary>
        Private Function TestLoadAll_DR() As Microsoft.Data.SqlClient.SqlDataReader
            Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("AddressType_SelectAll", sqlConnection)
            sqlCommand.CommandType = CommandType.StoredProcedure
            sqlConnection.Open()
            Try
                Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                sqlConnection.Close()
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Unlike LoadAll, the connection is created here and handed to TestLoadById_DR, which
        ''' opens it; the outer Using disposes it whatever happens inside, including a failure while
        ''' reading.
        ''' </summary>
        Public Overrides Function LoadById(ByVal testId As Integer) As GartaNia.Fundamentals.Model.Test

            Dim ObjectData As GartaNia.Fundamentals.Model.Test = Nothing
            ' new sql connection object using the connection string of the provider
            Using sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

                ' use the sql data reader to read the test from the data store
                Using dataReader As TestLoadById = New TestLoadById(TestLoadById_DR(testId, sqlConnection))
                    ' Only the first row is used; with no row the method returns Nothing.
                    If dataReader.Read Then
                        ' if the reader finds a row then create a test object 
                        ObjectData = New GartaNia.Fundamentals.Model.Test(DatabaseProvider)
                        ' fill the properties with the data from the data store
                        FillProperties(ObjectData, dataReader)
                    End If
                End Using

            End Using

            Return ObjectData
        End Function
        ''' <summary>
        ''' Same mapping as the TestLoadAll overload, reached from LoadById because it takes a
        ''' TestLoadById.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Test, dr As TestLoadById)
            ' set the properties of the test object from the data row
            With ObjectData
                .TestId = dr.TypeId
                .Name = dr.Name
            End With
        End Sub

        ''' <summary>
        ''' Same column layout as TestLoadAll, read from the AddressType_SelectById result.
        ''' </summary>
        Private Class TestLoadById
            Inherits Provider.StoredProcedureWrapperBase
            Private _TypeId, _Name As Integer

            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Protected Overrides Sub GetOrdinal()
                _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            End Sub

            Public ReadOnly Property TypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeId)
                End Get
            End Property
            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Opens the connection it is given, so that connection must not already be open or Open
        ''' throws; the caller keeps ownership and disposes it.
        ''' </summary>
        Private Function TestLoadById_DR(ByVal testId As Integer, ByVal gartaNiaConnection As Microsoft.Data.SqlClient.SqlConnection) As Microsoft.Data.SqlClient.SqlDataReader
            Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("AddressType_SelectById", gartaNiaConnection)
            sqlCommand.Parameters.Add("@AddressTypeId", System.Data.SqlDbType.Int).Value = testId
            sqlCommand.CommandType = System.Data.CommandType.StoredProcedure
            gartaNiaConnection.Open()
            Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region

    End Class

End Namespace
