' Reads and writes agenda functions in SQL Server through stored procedures, as the
' database-backed implementation of the agenda function provider. Both loads follow the same path:
' a private _DR function opens a connection and returns a reader that closes it when the reader
' closes. A nested wrapper then maps the Id, Name and IsLocalFunction columns to ordinals, and a
' FillProperties overload copies them onto new model objects. Save, Delete, InUse and CheckName
' each open and close their own connection and take their results from the procedure's return
' value. Delete calls InUse first and refuses to run when it reports True.
Imports SqlClient = Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Agenda
Imports GartaNia.Fundamentals.Model.Providers.Database

Namespace Model.Providers.Database.Agenda
Public Class AgendaFunction
    Inherits Fundamentals.Model.Providers.Agenda.AgendaFunction

    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the base Provider to the database Provider for its connection string; this throws
    ''' InvalidCastException if a provider of another type was passed to the constructor.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
        Get
            Return CType(Me.Provider, Provider)
        End Get
    End Property

#Region " LoadAll "

    ''' <summary>
    ''' Returns every row AgendaFunction_LoadAll yields, in the procedure's order; no rows give an
    ''' empty list rather than Nothing.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaFunction)
        Dim ObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaFunction)
        Dim dr As AgendaFunction_LoadAll
        Try
            dr = New AgendaFunction_LoadAll(Me.AgendaFunction_LoadAll_DR())
            While dr.Read()
                Dim Obj As New GartaNia.Fundamentals.Model.Agenda.AgendaFunction(Me.DatabaseProvider)
                Me.FillProperties(Obj, dr)
                ObjectList.Add(Obj)
            End While
        Finally
            ' dr is still Nothing when the _DR call or the wrapper constructor throws, and the
            ' check keeps the original exception from being replaced by a NullReferenceException.
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try

        Return ObjectList
    End Function

    ''' <summary>
    ''' The fields are column ordinals resolved by name in GetOrdinal; the properties read the
    ''' current row at those positions, so they give row data only after Read returns True.
    ''' </summary>
    Private Class AgendaFunction_LoadAll
        Inherits Provider.StoredProcedureWrapperBase

        Private _Id As Integer
        Private _Name As Integer
        Private _IsLocalFunction As Integer

        Public Sub New(dataReader As SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Protected Overrides Sub GetOrdinal()
            _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _IsLocalFunction = GartaNiaDB.SQLDataReader.GetOrdinal("IsLocalFunction")
        End Sub

        Public ReadOnly Property Id() As Integer
            Get
                Return GartaNiaDB.GetInteger(_Id)
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property

        Public ReadOnly Property IsLocalFunction() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsLocalFunction)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Both FillProperties overloads copy the same three columns; the wrapper type passed in
    ''' decides which overload runs.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Agenda.AgendaFunction, dr As AgendaFunction_LoadAll)
        ObjectData.Id = dr.Id
        ObjectData.Name = dr.Name
        ObjectData.IsLocalFunction = dr.IsLocalFunction
    End Sub

    ''' <summary>
    ''' The connection is opened before Try. Once ExecuteReader succeeds, the reader owns the
    ''' connection through CloseConnection; only a failing ExecuteReader closes it here before
    ''' rethrowing.
    ''' </summary>
    Private Function AgendaFunction_LoadAll_DR() As SqlClient.SqlDataReader
        Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim cmd As New SqlClient.SqlCommand("AgendaFunction_LoadAll", conn)
        cmd.CommandType = CommandType.StoredProcedure
        conn.Open()
        Try
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            conn.Close()
            Throw
        End Try
    End Function

#End Region

#Region " LoadById "


    ''' <summary>
    ''' Returns Nothing when no row matches the id, because FunctionLoadById_ is only assigned when
    ''' Read returns True; only the first row is used.
    ''' </summary>
    Public Overrides Function LoadById(functionId As Integer) As GartaNia.Fundamentals.Model.Agenda.AgendaFunction
        Dim FunctionLoadById_ As GartaNia.Fundamentals.Model.Agenda.AgendaFunction
        Dim dr As AgendaFunction_LoadById
        Try
            dr = New AgendaFunction_LoadById(Me.AgendaFunction_LoadById_DR(functionId))
            If dr.Read() Then
                FunctionLoadById_ = New GartaNia.Fundamentals.Model.Agenda.AgendaFunction(Me.DatabaseProvider)
                Me.FillProperties(FunctionLoadById_, dr)
            End If
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try

        Return FunctionLoadById_
    End Function

    ''' <summary>
    ''' Matches AgendaFunction_LoadAll column for column, but as a separate class, so a column added
    ''' to one procedure's result must be added to its own wrapper.
    ''' </summary>
    Private Class AgendaFunction_LoadById
        Inherits Provider.StoredProcedureWrapperBase

        Private _Id As Integer
        Private _Name As Integer
        Private _IsLocalFunction As Integer

        Public Sub New(dataReader As SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Protected Overrides Sub GetOrdinal()
            _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _IsLocalFunction = GartaNiaDB.SQLDataReader.GetOrdinal("IsLocalFunction")
        End Sub

        Public ReadOnly Property Id() As Integer
            Get
                Return GartaNiaDB.GetInteger(_Id)
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property

        Public ReadOnly Property IsLocalFunction() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsLocalFunction)
            End Get
        End Property
    End Class

    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Agenda.AgendaFunction, dr As AgendaFunction_LoadById)
        ObjectData.Id = dr.Id
        ObjectData.Name = dr.Name
        ObjectData.IsLocalFunction = dr.IsLocalFunction
    End Sub

    Private Function AgendaFunction_LoadById_DR(functionId As Integer) As SqlClient.SqlDataReader
        Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim cmd As New SqlClient.SqlCommand("AgendaFunction_LoadById", conn)
        cmd.Parameters.Add("@Id", SqlDbType.Int).Value = functionId
        cmd.CommandType = CommandType.StoredProcedure
        conn.Open()
        Try
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            conn.Close()
            Throw
        End Try
    End Function

#End Region

#Region " Save "

    ''' <summary>
    ''' Sends the function's fields to AgendaFunction_Save and returns the procedure's RETURN value.
    ''' Unlike the attachment Save, exceptions are not rewrapped and reach the caller with their
    ''' original type.
    ''' </summary>
    Public Overrides Function Save(agendaFunction As GartaNia.Fundamentals.Model.Agenda.AgendaFunction) As Integer
        Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim cmd As New SqlClient.SqlCommand("AgendaFunction_Save", conn)

        Dim ReturnId As Integer = 0
        Try
            With agendaFunction
                cmd.Parameters.Add("@Id", SqlDbType.Int).Value = .Id
                cmd.Parameters.Add("@Name", SqlDbType.NVarChar, 100).Value = .Name
                cmd.Parameters.Add("@IsLocalFunction", SqlDbType.Int).Value = .IsLocalFunction

                cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            cmd.ExecuteNonQuery()

            ' A ReturnValue parameter is filled only after ExecuteNonQuery finishes, so it is read
            ' here rather than earlier.
            ReturnId = CType(cmd.Parameters("@ReturnId").Value, Integer)
        Finally
            conn.Close()
        End Try

        Return ReturnId
    End Function

#End Region

#Region " Delete "

    ''' <summary>
    ''' Calls InUse before opening its own connection, so a function that InUse reports as used
    ''' raises ObjectIsUsed and no delete is attempted. InUse runs on a separate connection of its
    ''' own.
    ''' </summary>
    Public Overrides Sub Delete(functionId As Integer)
        Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim cmd As New SqlClient.SqlCommand("AgendaFunction_Delete", conn)
        If Me.InUse(functionId) Then Throw New GartaNia.Fundamentals.Exceptions.ObjectIsUsed()

        cmd.Parameters.Add("@Id", SqlDbType.Int).Value = functionId
        cmd.CommandType = CommandType.StoredProcedure
        ' Open sits outside Try, so a failed Open propagates with nothing left to close.
        conn.Open()
        Try
            cmd.ExecuteNonQuery()
        Finally
            ' Close is reached whether or not ExecuteNonQuery succeeds.
            conn.Close()
        End Try
    End Sub

#End Region

#Region " InUse "

    ''' <summary>
    ''' Runs AgendaFunction_InUse and turns its integer RETURN value into a Boolean: zero gives
    ''' False and any other number gives True.
    ''' </summary>
    Public Overrides Function InUse(functionId As Integer) As Boolean
        Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim cmd As New SqlClient.SqlCommand("AgendaFunction_InUse", conn)
        Try
            cmd.Parameters.Add("@FunctionId", SqlDbType.Int).Value = functionId
            cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            cmd.ExecuteNonQuery()
        Finally
            conn.Close()
        End Try

        ' The ReturnValue parameter keeps its value after the connection is closed, so it can be
        ' read once the Finally block has run.
        Return CBool(cmd.Parameters("@ReturnResult").Value)
    End Function

#End Region

#Region " CheckName "

    ''' <summary>
    ''' Same return-value pattern as InUse, passing the function's id and the candidate name
    ''' (NVarChar 100, the same size Save uses) to AgendaFunction_CheckName; what a True result
    ''' means is decided by that procedure.
    ''' </summary>
    Public Overrides Function CheckName(functionId As Integer, name As String) As Boolean
        Dim conn As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
        Dim cmd As New SqlClient.SqlCommand("AgendaFunction_CheckName", conn)
        Try
            cmd.Parameters.Add("@Id", SqlDbType.Int).Value = functionId
            cmd.Parameters.Add("@Name", SqlDbType.NVarChar, 100).Value = name
            cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            cmd.ExecuteNonQuery()
        Finally
            conn.Close()
        End Try

        Return CBool(cmd.Parameters("@ReturnResult").Value)
    End Function

#End Region

End Class
End Namespace
