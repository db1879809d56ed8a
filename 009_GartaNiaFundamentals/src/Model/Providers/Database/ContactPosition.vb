' Reads and writes contact positions through SQL Server stored procedures, using the connection
' string of the Database.Provider given to the constructor. Loading runs a private reader function
' and wraps the returned SqlDataReader in a nested class that maps columns by name. A
' FillProperties overload then copies each row into a new AddressBook.ContactPosition bound to the
' same provider. Save, Delete, CheckName and InUse each open their own connection for a single
' procedure call and close it in Finally; Save, CheckName and InUse take their answer from the
' procedure's RETURN value. Besides id and text, each position carries two flags, UseAsPosition
' and UseAsRelation, stored as SQL bit values.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Database

    Public Class ContactPosition
        Inherits GartaNia.Fundamentals.Model.Providers.AddressBook.ContactPosition

        Public Sub New(ByVal provider As Database.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' CType throws InvalidCastException if the inherited Provider is not a Database.Provider;
        ''' every database call below reads ConnectionString through this property.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Database.Provider
            Get
                Return CType(Provider, Database.Provider)
            End Get
        End Property  ' DatabaseProvider

        ''' <summary>
        ''' Each row of ContactPosition_LoadAll becomes one new object bound to the same provider;
        ''' with no rows an empty list is returned, not Nothing.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactPosition)
            Dim contactPositionList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactPosition) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactPosition)()
            Dim dr As Database.ContactPosition.ContactPositionLoadAll = Nothing
            Try
                dr = New GartaNia.Fundamentals.Model.Providers.Database.ContactPosition.ContactPositionLoadAll(ContactPositionLoadAll_DR())
                While dr.Read()
                    Dim position As GartaNia.Fundamentals.Model.AddressBook.ContactPosition = New GartaNia.Fundamentals.Model.AddressBook.ContactPosition(DatabaseProvider)
                    FillProperties(position, dr)
                    contactPositionList.Add(position)
                End While
            Finally
                ' dr stays Nothing if the reader function or the wrapper constructor throws, so
                ' this check keeps the Finally from hiding the original exception behind a
                ' NullReferenceException.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return contactPositionList
        End Function  ' LoadAll

        ''' <summary>
        ''' The caller owns the returned reader. Because of CommandBehavior.CloseConnection, closing
        ''' that reader is what closes the connection once the reader has been returned.
        ''' </summary>
        Private Function ContactPositionLoadAll_DR() As SqlDataReader
            Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As SqlCommand = New SqlCommand("ContactPosition_LoadAll", conn)
            comm.CommandType = CommandType.StoredProcedure
            conn.Open()
            Try
                Return comm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' When ExecuteReader throws there is no reader to close the connection, so it is
                ' closed here before the exception is rethrown.
                conn.Close()
                Throw
            End Try
        End Function  ' ContactPositionLoadAll_DR

        ''' <summary>
        ''' The flags are copied by name, so the order of the two Boolean assignments has no effect.
        ''' UseAsRelation and UseAsPosition must not be swapped, because both are Boolean and the
        ''' compiler would not catch it.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.AddressBook.ContactPosition, ByVal dr As Database.ContactPosition.ContactPositionLoadAll)
            ObjectData.ContactPositionId = dr.ContactPositionId
            ObjectData.Position = dr.Position
            ObjectData.UseAsRelation = dr.UseAsRelation
            ObjectData.UseAsPosition = dr.UseAsPosition
        End Sub  ' FillProperties

        ''' <summary>
        ''' Each field holds the ordinal of its column rather than a value; the getters read the
        ''' current row at that position through GartaNiaDB, as Integer, String or Boolean.
        ''' </summary>
        Private Class ContactPositionLoadAll
            Inherits Database.Provider.StoredProcedureWrapperBase

            Private _ContactPositionId As Integer
            Private _Position As Integer
            Private _UseAsPosition As Integer
            Private _UseAsRelation As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Resolves the four column names to positions, so column order in the result does not
            ''' matter, but SqlDataReader.GetOrdinal throws IndexOutOfRangeException if a column is
            ''' missing or renamed.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ContactPositionId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactPositionId")
                _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
                _UseAsPosition = GartaNiaDB.SQLDataReader.GetOrdinal("UseAsPosition")
                _UseAsRelation = GartaNiaDB.SQLDataReader.GetOrdinal("UseAsRelation")
            End Sub
            Public ReadOnly Property ContactPositionId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactPositionId)
                End Get
            End Property
            Public ReadOnly Property Position As String
                Get
                    Return GartaNiaDB.GetString(_Position)
                End Get
            End Property
            Public ReadOnly Property UseAsPosition As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseAsPosition)
                End Get
            End Property
            Public ReadOnly Property UseAsRelation As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseAsRelation)
                End Get
            End Property
        End Class ' ContactPositionLoadAll

        ''' <summary>
        ''' Returns Nothing when no row matches the id; if several rows come back, only the first is
        ''' read.
        ''' </summary>
        Public Overrides Function LoadById(ByVal contactPositionId As Integer) As GartaNia.Fundamentals.Model.AddressBook.ContactPosition
            Dim position As GartaNia.Fundamentals.Model.AddressBook.ContactPosition = Nothing
            Dim dr As Database.ContactPosition.ContactPositionLoadById = Nothing
            Try
                dr = New Database.ContactPosition.ContactPositionLoadById(ContactPositionLoadById_DR(contactPositionId))
                If dr.Read() Then
                    position = New GartaNia.Fundamentals.Model.AddressBook.ContactPosition(DatabaseProvider)
                    FillProperties(position, dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return position
        End Function  ' LoadById

        ''' <summary>
        ''' Follows the same pattern as ContactPositionLoadAll_DR: open before the Try, close and
        ''' rethrow if ExecuteReader fails, and otherwise leave the connection to the returned
        ''' reader through CommandBehavior.CloseConnection.
        ''' </summary>
        Private Function ContactPositionLoadById_DR(ByVal contactPositionId As Integer) As SqlDataReader
            Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As SqlCommand = New SqlCommand("ContactPosition_LoadById", conn)
            comm.Parameters.Add(New SqlParameter("@ContactPositionId", SqlDbType.Int)).Value = contactPositionId
            comm.CommandType = CommandType.StoredProcedure
            conn.Open()
            Try
                Return comm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function  ' ContactPositionLoadById_DR

        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.AddressBook.ContactPosition, ByVal dr As Database.ContactPosition.ContactPositionLoadById)
            ObjectData.ContactPositionId = dr.ContactPositionId
            ObjectData.Position = dr.Position
            ObjectData.UseAsRelation = dr.UseAsRelation
            ObjectData.UseAsPosition = dr.UseAsPosition
        End Sub  ' FillProperties

        ''' <summary>
        ''' Maps the same four columns as ContactPositionLoadAll, kept as its own type for the
        ''' ContactPosition_LoadById result.
        ''' </summary>
        Private Class ContactPositionLoadById
            Inherits Database.Provider.StoredProcedureWrapperBase

            Private _ContactPositionId As Integer
            Private _Position As Integer
            Private _UseAsPosition As Integer
            Private _UseAsRelation As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Protected Overrides Sub GetOrdinal()
                _ContactPositionId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactPositionId")
                _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
                _UseAsPosition = GartaNiaDB.SQLDataReader.GetOrdinal("UseAsPosition")
                _UseAsRelation = GartaNiaDB.SQLDataReader.GetOrdinal("UseAsRelation")
            End Sub
            Public ReadOnly Property ContactPositionId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactPositionId)
                End Get
            End Property
            Public ReadOnly Property Position As String
                Get
                    Return GartaNiaDB.GetString(_Position)
                End Get
            End Property
            Public ReadOnly Property UseAsPosition As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseAsPosition)
                End Get
            End Property
            Public ReadOnly Property UseAsRelation As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseAsRelation)
                End Get
            End Property
        End Class ' ContactPositionLoadById

        ''' <summary>
        ''' Sends all four fields to ContactPosition_Save and returns its RETURN value converted
        ''' with Convert.ToInt32. The Boolean flags go as SqlDbType.Bit, so True is sent as 1 and
        ''' False as 0. Errors propagate after the Finally closes the connection.
        ''' </summary>
        Public Overrides Function Save(ByVal contactPosition As GartaNia.Fundamentals.Model.AddressBook.ContactPosition) As Integer
            Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As SqlCommand = New SqlCommand("ContactPosition_Save", conn)

            Dim id As Integer = 0
            Try
                With contactPosition
                    comm.Parameters.Add(New SqlParameter("@ContactPositionId", SqlDbType.Int)).Value = .ContactPositionId
                    comm.Parameters.Add(New SqlParameter("@Position", SqlDbType.NVarChar)).Value = .Position
                    comm.Parameters.Add(New SqlParameter("@UseAsPosition", SqlDbType.Bit)).Value = .UseAsPosition
                    comm.Parameters.Add(New SqlParameter("@UseAsRelation", SqlDbType.Bit)).Value = .UseAsRelation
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
        End Function ' Save

        ''' <summary>
        ''' The command is built before the Try, so only Open and ExecuteNonQuery fall under the
        ''' Finally that closes the connection.
        ''' </summary>
        Public Overrides Sub Delete(ByVal contactPositionId As Integer)
            Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As SqlCommand = New SqlCommand("ContactPosition_Delete", conn)
            comm.Parameters.Add(New SqlParameter("ContactPositionId", SqlDbType.Int)).Value = contactPositionId
            comm.CommandType = CommandType.StoredProcedure
            Try
                conn.Open()
                comm.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Returns CBool of the RETURN value of ContactPosition_CheckName: 0 gives False, and 1 or
        ''' any other nonzero value gives True. Because the Return sits inside the Try, the value is
        ''' read first and the Finally then closes the connection before the caller gets the result.
        ''' </summary>
        Public Overrides Function CheckName(ByVal contactPositionId As Integer, ByVal position As String) As Boolean
            Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As SqlCommand = New SqlCommand("ContactPosition_CheckName", conn)
            Try
                comm.Parameters.Add(New SqlParameter("@ContactPositionId", SqlDbType.Int)).Value = contactPositionId
                comm.Parameters.Add(New SqlParameter("@Position", SqlDbType.NVarChar, 100)).Value = position
                comm.Parameters.Add(New SqlParameter("@ReturnResult", SqlDbType.Bit)).Direction = ParameterDirection.ReturnValue

                comm.CommandType = CommandType.StoredProcedure
                conn.Open()
                comm.ExecuteNonQuery()

                Return CBool(comm.Parameters("@ReturnResult").Value)
            Finally
                conn.Close()
            End Try
        End Function ' CheckName

        ''' <summary>
        ''' Works like CheckName but calls ContactPosition_IsUsed with only the id, again mapping a
        ''' RETURN value of 0 to False and nonzero to True, and closing the connection in Finally.
        ''' </summary>
        Public Overrides Function InUse(ByVal contactPositionId As Integer) As Boolean
            Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As SqlCommand = New SqlCommand("ContactPosition_IsUsed", conn)
            Try
                comm.Parameters.Add(New SqlParameter("@ContactPositionId", SqlDbType.Int)).Value = contactPositionId
                comm.Parameters.Add(New SqlParameter("@ReturnResult", SqlDbType.Bit)).Direction = ParameterDirection.ReturnValue

                comm.CommandType = CommandType.StoredProcedure
                conn.Open()
                comm.ExecuteNonQuery()

                Return CBool(comm.Parameters("@ReturnResult").Value)
            Finally
                conn.Close()
            End Try
        End Function ' InUse

    End Class ' ContactPosition

End Namespace  ' GartaNia.Fundamentals.Model.Providers.Database
