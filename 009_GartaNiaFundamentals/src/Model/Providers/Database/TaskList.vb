' Manages task lists, which are simple named records, through SQL Server stored procedures. It
' loads one list or all of them, saves a list, checks a name and tests whether a list is in use.
' The loads use a reader helper, a nested ordinal-mapping wrapper and a FillProperties overload.
' The other operations each open their own connection and read the procedure's RETURN value.
' Delete calls InUse first and refuses to delete a list that is reported as used.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Model.Notification

Namespace Model.Providers.Database
    Public Class TaskList
        Inherits GartaNia.Fundamentals.Model.Providers.TaskList

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Reads only the first row. When TaskList_SelectById returns no row, the local is never
        ''' assigned and the function returns Nothing.
        ''' </summary>
        Public Overrides Function LoadById(ByVal taskListId As Integer) As GartaNia.Fundamentals.Model.Notification.TaskList
            Dim TaskList As GartaNia.Fundamentals.Model.Notification.TaskList
            Dim dr As TaskListLoadById

            Try
                dr = New TaskListLoadById(TaskListLoadById_DR(taskListId))
                If dr.Read Then
                    TaskList = New GartaNia.Fundamentals.Model.Notification.TaskList(DatabaseProvider)
                    FillProperties(TaskList, dr)
                End If
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try
            LoadById = TaskList
        End Function

        ''' <summary>
        ''' Only the id and name are set. Objects from LoadById keep whatever InUseByNotifications
        ''' value the TaskList constructor gives them, because that column is read only by LoadAll.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Notification.TaskList, ByVal dr As TaskListLoadById)
            ObjectData.TaskListId = dr.TaskListId
            ObjectData.Name = dr.Name
        End Sub
        ''' <summary>
        ''' The LoadAll overload also copies InUseByNotifications, which only TaskList_SelectAll
        ''' returns.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Notification.TaskList, ByVal dr As TaskListLoadAll)
            ObjectData.TaskListId = dr.TaskListId
            ObjectData.Name = dr.Name
            ObjectData.InUseByNotifications = dr.InUseByNotifications
        End Sub

        ''' <summary>
        ''' Returns every task list in reader order, each with its in-use flag. With no rows, the
        ''' result is an empty list.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.TaskList)
            Dim ObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.TaskList)
            Dim dr As TaskListLoadAll
            Try
                dr = New TaskListLoadAll(TaskListLoadAll_DR)
                While dr.Read
                    Dim TaskList As New GartaNia.Fundamentals.Model.Notification.TaskList(DatabaseProvider)
                    FillProperties(TaskList, dr)
                    ObjectList.Add(TaskList)
                End While
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try
            Return ObjectList
        End Function

        ''' <summary>
        ''' The reader is opened with CommandBehavior.CloseConnection, so closing it later also
        ''' closes this connection.
        ''' </summary>
        Private Function TaskListLoadById_DR(ByVal Id As Integer) As SqlDataReader
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("TaskList_SelectById", Conn)
            Comm.Parameters.Add("@TaskListId", Data.SqlDbType.Int).Value = Id
            Comm.CommandType = Data.CommandType.StoredProcedure
            Conn.Open()
            Return Comm.ExecuteReader(Data.CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Same reader-owns-connection pattern as TaskListLoadById_DR, with no parameters.
        ''' </summary>
        Private Function TaskListLoadAll_DR() As SqlDataReader
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("TaskList_SelectAll", Conn)
            Comm.CommandType = Data.CommandType.StoredProcedure
            Conn.Open()
            Return Comm.ExecuteReader(Data.CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Converts TaskList_CheckName's integer RETURN value to Boolean. A return of 0 gives False
        ''' and any other value, such as 1 or -1, gives True. What True says about the name is
        ''' defined by the procedure, which receives both the list id and the name.
        ''' </summary>
        Public Overrides Function CheckName(ByVal taskListId As Integer, ByVal name As String) As Boolean
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("TaskList_CheckName", Conn)
            Comm.Parameters.Add("@taskListId", Data.SqlDbType.Int).Value = taskListId
            Comm.Parameters.Add("@Name", Data.SqlDbType.NVarChar, 255).Value = name
            Comm.Parameters.Add("@ReturnId", Data.SqlDbType.Int).Direction = Data.ParameterDirection.ReturnValue
            Comm.CommandType = Data.CommandType.StoredProcedure
            Try
                Conn.Open()
                Comm.ExecuteNonQuery()
            Finally
                Conn.Close()
                Conn.Dispose()
            End Try
            ' The return parameter is read after the connection has been closed and disposed.
            ' ExecuteNonQuery has already set the value on the command's parameter collection.
            CheckName = Comm.Parameters("@ReturnId").Value
        End Function

        ''' <summary>
        ''' Deletes a task list only after InUse reports it unused. Otherwise ObjectIsUsed is thrown
        ''' before this method's connection is ever opened, and Close in the Finally then has
        ''' nothing to close.
        ''' </summary>
        Public Overrides Sub Delete(ByVal taskListId As Integer)
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("TaskList_Delete", Conn)
            Try
                ' InUse runs on its own separate connection, and it completes before this method
                ' opens its connection.
                If InUse(taskListId) Then
                    Throw New ObjectIsUsed()
                End If
                Comm.Parameters.Add("@TaskListId", Data.SqlDbType.Int).Value = taskListId
                Comm.CommandType = Data.CommandType.StoredProcedure
                Conn.Open()
                Comm.ExecuteNonQuery()
            Finally
                Conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Returns TaskList_InUse's RETURN value as a Boolean. For example, 0 gives False, and 1 or
        ''' 7 gives True.
        ''' </summary>
        Public Overrides Function InUse(ByVal taskListId As Integer) As Boolean
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("TaskList_InUse", Conn)
            Try
                Comm.Parameters.Add("@TaskListId", Data.SqlDbType.Int).Value = taskListId
                Comm.Parameters.Add("@ReturnId", Data.SqlDbType.Int).Direction = Data.ParameterDirection.ReturnValue
                Comm.CommandType = Data.CommandType.StoredProcedure
                Conn.Open()
                Comm.ExecuteNonQuery()
            Finally
                Conn.Close()
            End Try
            Return Comm.Parameters("@ReturnId").Value
        End Function

        ''' <summary>
        ''' Sends the name and id to TaskList_Save and returns the procedure's RETURN value. Any
        ''' new-versus-existing decision about TaskListId is made inside the procedure.
        ''' </summary>
        Public Overrides Function Save(ByVal TaskList As GartaNia.Fundamentals.Model.Notification.TaskList) As Integer
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("TaskList_Save", Conn)
            Try
                Comm.Parameters.Add("@Name", Data.SqlDbType.NVarChar, 255).Value = TaskList.Name
                Comm.Parameters.Add("@TaskListId", Data.SqlDbType.Int).Value = TaskList.TaskListId
                Comm.Parameters.Add("@ReturnId", Data.SqlDbType.Int).Direction = Data.ParameterDirection.ReturnValue
                Comm.CommandType = Data.CommandType.StoredProcedure
                Conn.Open()
                Comm.ExecuteNonQuery()
                Return Comm.Parameters("@ReturnId").Value
            Finally
                Conn.Close()
            End Try
        End Function

        ''' <summary>
        ''' Wrapper for TaskList_SelectById rows. The fields hold column ordinals resolved by name,
        ''' and the properties read the current row through them.
        ''' </summary>
        Private Class TaskListLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Private _TaskListId As Integer
            Private _Name As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _TaskListId = GartaNiaDB.SQLDataReader.GetOrdinal("TaskListId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            End Sub

            Public ReadOnly Property TaskListId As System.Int32
                Get
                    Return GartaNiaDB.GetInteger(_TaskListId)
                End Get
            End Property

            Public ReadOnly Property Name As System.String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Wrapper for TaskList_SelectAll rows. It adds the InUseByNotifications ordinal, which
        ''' GartaNiaDB.GetBoolean reads as a Boolean.
        ''' </summary>
        Private Class TaskListLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Private _TaskListId As Integer
            Private _Name As Integer
            Private _InUseByNotifications As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _TaskListId = GartaNiaDB.SQLDataReader.GetOrdinal("TaskListId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _InUseByNotifications = GartaNiaDB.SQLDataReader.GetOrdinal("InUseByNotifications")
            End Sub

            Public ReadOnly Property TaskListId As System.Int32
                Get
                    Return GartaNiaDB.GetInteger(_TaskListId)
                End Get
            End Property

            Public ReadOnly Property Name As System.String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property InUseByNotifications As System.Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_InUseByNotifications)
                End Get
            End Property
        End Class

    End Class
End Namespace
