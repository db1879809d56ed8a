' Persists task types in SQL Server through stored procedures: it loads one or all, checks a name,
' checks whether a type is in use, deletes and saves. The loads wrap a CloseConnection reader in a
' private class that maps column names to positions, then copy the row into a
' Notification.TaskType. CheckName, InUse and Save read the procedure's RETURN value through a
' parameter named @ReturnId. Delete calls InUse first and refuses a type that is still in use.
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Exceptions
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database

	Public Class TaskType
		Inherits GartaNia.Fundamentals.Model.Providers.TaskType

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Gives typed access to ConnectionString on the provider passed to the constructor.
		''' </summary>
		Private ReadOnly Property DatabaseProvider As Database.Provider
			Get
				Return DirectCast(Provider, Provider)
			End Get
		End Property


		''' <summary>
		''' A missing id returns Nothing from inside the Try; Finally still runs, so the reader is
		''' closed in that case too.
		''' </summary>
		Public Overrides Function LoadById(TaskTypeId As Integer) As GartaNia.Fundamentals.Model.Notification.TaskType

			Dim dr As TaskTypeLoadById
			Dim obj As GartaNia.Fundamentals.Model.Notification.TaskType
			Try
				dr = New TaskTypeLoadById(TaskTypeLoadById_DR(TaskTypeId))
				If dr.Read() Then
					obj = New GartaNia.Fundamentals.Model.Notification.TaskType(DatabaseProvider)
					FillProperties(obj, dr)
				Else
					Return Nothing
				End If
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return obj
		End Function

		Private Sub FillProperties(objectData As GartaNia.Fundamentals.Model.Notification.TaskType, dr As TaskTypeLoadById)
			objectData.TaskTypeId = dr.TaskTypeId
			objectData.Name = dr.Name
			objectData.DesignId = dr.DesignId
		End Sub

		''' <summary>
		''' Unlike the LoadById overload, this one also sets DesignName, so objects from LoadById
		''' keep DesignName at its default.
		''' </summary>
		Private Sub FillProperties(objectData As GartaNia.Fundamentals.Model.Notification.TaskType, dr As TaskTypeLoadAll)
			objectData.TaskTypeId = dr.TaskTypeId
			objectData.DesignId = dr.DesignId
			objectData.Name = dr.Name
			objectData.DesignName = dr.DesignName
		End Sub


		Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.TaskType)

			Dim ol As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.TaskType)()
			Dim dr As TaskTypeLoadAll
			Try
				dr = New TaskTypeLoadAll(TaskTypeLoadAll_DR())
				While dr.Read()
					Dim obj As New GartaNia.Fundamentals.Model.Notification.TaskType(DatabaseProvider)
					FillProperties(obj, dr)
					ol.Add(obj)
				End While
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return ol
		End Function

		''' <summary>
		''' The reader owns the connection through CloseConnection; it stays open until the caller
		''' closes the reader.
		''' </summary>
		Private Function TaskTypeLoadById_DR(ByVal Id As Integer) As SqlDataReader

			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("TaskType_SelectById", cn)

			'@TaskTypeId int,
			cm.Parameters.Add("@TaskTypeId", SqlDbType.Int).Value = Id

			cm.CommandType = CommandType.StoredProcedure
			cn.Open()

			Return cm.ExecuteReader(CommandBehavior.CloseConnection)

		End Function

		Private Function TaskTypeLoadAll_DR() As SqlDataReader

			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("TaskType_SelectAll", cn)

			cm.CommandType = CommandType.StoredProcedure
			cn.Open()

			Return cm.ExecuteReader(CommandBehavior.CloseConnection)

		End Function

		''' <summary>
		''' The procedure's RETURN value is turned into a Boolean with CBool: 0 becomes False and
		''' any nonzero value becomes True. What True means is set by TaskType_CheckName. The value
		''' is read after Close, which is fine because a return value is filled in once
		''' ExecuteNonQuery finishes.
		''' </summary>
		Public Overrides Function CheckName(taskTypeId As Integer, name As String) As Boolean

			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("TaskType_CheckName", cn)
			'@Id int,
			cm.Parameters.Add("@id", SqlDbType.Int).Value = taskTypeId
			'@Name nvarchar (255),
			cm.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = name
			'@ReturnId int output
			cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

			cm.CommandType = CommandType.StoredProcedure
			Try
				cn.Open()

				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try

			Dim result As Boolean = CBool(cm.Parameters("@ReturnId").Value)

			cn.Dispose()

			Return result
		End Function

		''' <summary>
		''' InUse runs on its own connection before this one opens; if it reports True, ObjectIsUsed
		''' is thrown and the delete procedure is never called. Finally then closes a connection
		''' that was never opened, which is harmless.
		''' </summary>
		Public Overrides Sub Delete(taskTypeId As Integer)
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("TaskType_Delete", cn)

			Try
				If InUse(taskTypeId) Then Throw New ObjectIsUsed()

				'@TaskTypeId int
				cm.Parameters.Add("@TaskTypeId", SqlDbType.Int).Value = taskTypeId

				cm.CommandType = CommandType.StoredProcedure
				cn.Open()

				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
		End Sub

		''' <summary>
		''' Any nonzero RETURN value from TaskType_InUse counts as in use, for example 3 gives True
		''' and 0 gives False.
		''' </summary>
		Public Overrides Function InUse(taskTypeId As Integer) As Boolean
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("TaskType_InUse", cn)

			Try
				'@TaskTypeId int
				cm.Parameters.Add("@TaskTypeId", SqlDbType.Int).Value = taskTypeId
				'@ReturnId int output
				cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

				cm.CommandType = CommandType.StoredProcedure
				cn.Open()

				cm.ExecuteNonQuery()
			Finally
				cn.Close()
			End Try
			Return CBool(cm.Parameters("@ReturnId").Value)
		End Function


		''' <summary>
		''' Returns the RETURN value of TaskType_Save as an Integer; the Return inside Try still
		''' passes through Finally, so the connection is closed before the caller gets the value.
		''' </summary>
		Public Overrides Function Save(TaskType As GartaNia.Fundamentals.Model.Notification.TaskType) As Integer
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("TaskType_Save", cn)

			Try
				'@Name nvarchar(255),
				cm.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = TaskType.Name
				'@DesignId int,
				cm.Parameters.Add("@DesignId", SqlDbType.Int).Value = TaskType.DesignId
				'@TaskTypeId int,
				cm.Parameters.Add("@TaskTypeId", SqlDbType.Int).Value = TaskType.TaskTypeId
				'@ReturnId int output
				cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

				cm.CommandType = CommandType.StoredProcedure
				cn.Open()

				cm.ExecuteNonQuery()
				Return CType(cm.Parameters("@ReturnId").Value, Integer)
			Finally
				cn.Close()
			End Try

		End Function

		#Region " LoadById stored procedure Wrapper and Fill Objects "

		''' <summary>
		''' Maps the three columns of TaskType_SelectById to positions once in GetOrdinal; each
		''' property then reads the current row.
		''' </summary>
		Private Class TaskTypeLoadById
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_TaskTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TaskTypeId")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_DesignId = GartaNiaDB.SQLDataReader.GetOrdinal("DesignId")
			End Sub

			''' <summary>
			''' Holds the column position; TaskTypeId reads the value from the current row.
			''' </summary>
			Private _TaskTypeId As Integer
			Public ReadOnly Property TaskTypeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_TaskTypeId)
				End Get
			End Property

			Private _Name As Integer
			Public ReadOnly Property Name() As String
				Get
					Return GartaNiaDB.GetString(_Name)
				End Get
			End Property

			Private _DesignId As Integer
			Public ReadOnly Property DesignId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DesignId)
				End Get
			End Property

		End Class

		#End Region

		#Region " LoadAll stored procedure Wrapper and Fill Objects "

		''' <summary>
		''' Also maps DesignName, so TaskType_SelectAll must return that column;
		''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a name it cannot find.
		''' </summary>
		Private Class TaskTypeLoadAll
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_TaskTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TaskTypeId")
				_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
				_DesignId = GartaNiaDB.SQLDataReader.GetOrdinal("DesignId")
				_DesignName = GartaNiaDB.SQLDataReader.GetOrdinal("DesignName")
			End Sub

			Private _TaskTypeId As Integer
			Public ReadOnly Property TaskTypeId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_TaskTypeId)
				End Get
			End Property

			Private _Name As Integer
			Public ReadOnly Property Name() As String
				Get
					Return GartaNiaDB.GetString(_Name)
				End Get
			End Property

			Private _DesignId As Integer
			Public ReadOnly Property DesignId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_DesignId)
				End Get
			End Property

			Private _DesignName As Integer
			Public ReadOnly Property DesignName() As String
				Get
					Return GartaNiaDB.GetString(_DesignName)
				End Get
			End Property

		End Class

		#End Region


	End Class
End Namespace
