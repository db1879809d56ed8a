' Stores and reads SQL Server rows that link a OneDrive item id to a table and record, a user, a
' publish date and an ETag, each through a stored procedure. Save and Delete each run a non-query
' on a new connection that is closed in Finally. Each of the three loads calls a private `_DR`
' function that opens a connection and returns a reader. The load wraps that reader in a private
' class that maps column names to positions, then copies each row into a model object through the
' `FillProperties` overload that matches the wrapper type. LoadById and LoadByRecord return
' Nothing when no row comes back, while LoadByIds returns a list that may be empty.
Imports GartaNia.Fundamentals.Model.OneDrive
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.OneDrive

	Public Class PublishedToOneDriveItem
		Inherits Providers.OneDrive.PublishedToOneDriveItem

		Public Sub New(provider As Database.Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Casts the inherited Provider to the database provider, which supplies the
		''' ConnectionString and UserId used by every query here; the constructor only accepts a
		''' Database.Provider, so the cast matches what was passed in.
		''' </summary>
		Private ReadOnly Property DatabaseProvider As Provider
			Get
				Return DirectCast(Provider, Provider)
			End Get
		End Property



		''' <summary>
		''' Sends every field of the item to PublishedToOneDriveItem_Save; whether that inserts or
		''' updates is left to the procedure.
		''' </summary>
		Public Overrides Sub Save(item As Model.OneDrive.PublishedToOneDriveItem)

			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("PublishedToOneDriveItem_Save", cn)

			Try
				With cm.Parameters

					'@OneDriveId nvarchar(34),
					.Add("@OneDriveId", SqlDbType.NVarChar, 34).Value = item.OneDriveId
					'@TableId int,
					.Add("@TableId", SqlDbType.Int).Value = CType(item.TableId, Integer)
					'@RecordId int,
					.Add("@RecordId", SqlDbType.Int).Value = item.RecordId
					'@UserId int,
					.Add("@UserId", SqlDbType.Int).Value = item.UserId
					'@PublishDate datetime,
					.Add("@PublishDate", SqlDbType.DateTime).Value = item.PublishDate
					'@ETag nvarchar(50),
					.Add("@ETag", SqlDbType.NVarChar, 50).Value = item.ETag

				End With

				' Without StoredProcedure the command text would be run as a SQL batch instead of
				' being called by name with these parameters.
				cm.CommandType = CommandType.StoredProcedure
				cn.Open()

				cm.ExecuteNonQuery()
			Catch ex As Exception
				' The new exception keeps the same message and holds the SqlException as
				' InnerException, so callers must look at InnerException to see the database
				' error.
				Throw New Exception(message:=ex.Message, innerException:=ex)
			Finally
				' Closing here releases the connection whether the command succeeded or threw.
				If Not cn Is Nothing Then
					cn.Close()
				End If
			End Try

		End Sub

		''' <summary>
		''' The row count from ExecuteNonQuery is not read, so deleting an id with no row raises no
		''' error here.
		''' </summary>
		Public Overrides Sub Delete(oneDriveId As String)
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("PublishedToOneDriveItem_Delete", cn)

			Try

				cm.Parameters.Add("@OneDriveId", SqlDbType.NVarChar, 34).Value = oneDriveId

				cm.CommandType = CommandType.StoredProcedure
				cn.Open()

				cm.ExecuteNonQuery()
			Catch ex As Exception
				Throw New Exception(message:=ex.Message, innerException:=ex)
			Finally
				If Not cn Is Nothing Then
					cn.Close()
				End If
			End Try
		End Sub



		''' <summary>
		''' Reads only the first row, so if the procedure returned several, the rest are ignored; no
		''' row gives Nothing.
		''' </summary>
		Public Overrides Function LoadById(oneDriveId As String) As Model.OneDrive.PublishedToOneDriveItem

			Dim dr As PublishedToOneDriveItemLoadById
			Dim obj As Model.OneDrive.PublishedToOneDriveItem
			Try
				' If the `_DR` call throws, dr is never assigned, and the check in Finally skips
				' Close.
				dr = New PublishedToOneDriveItemLoadById(PublishedToOneDriveItemLoadById_DR(oneDriveId))
				If dr.Read() Then
					obj = New Model.OneDrive.PublishedToOneDriveItem(DatabaseProvider)
					FillProperties(obj, dr)
				Else
					obj = Nothing
				End If
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return obj
		End Function

		''' <summary>
		''' The TableId integer is cast back to the enum that Save converted it from; a VB enum cast
		''' does not check the value, so a number with no matching member still passes through.
		''' </summary>
		Private Sub FillProperties(objectData As Model.OneDrive.PublishedToOneDriveItem, dr As PublishedToOneDriveItemLoadById)
			objectData.OneDriveId = dr.OneDriveId
			objectData.TableId = CType(dr.TableId, Enums.TableId)
			objectData.RecordId = dr.RecordId
			objectData.UserId = dr.UserId
			objectData.PublishDate = dr.PublishDate
			objectData.ETag = dr.ETag
		End Sub

		''' <summary>
		''' The connection is opened here but not closed on success: CommandBehavior.CloseConnection
		''' ties it to the returned reader, so the caller must close the reader to release it. The
		''' Catch closes the connection only when ExecuteReader itself fails, because then no reader
		''' exists to own it.
		''' </summary>
		Private Function PublishedToOneDriveItemLoadById_DR(ByVal oneDriveId As String) As SqlDataReader

			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("PublishedToOneDriveItem_LoadById", cn)

			cm.Parameters.Add("@OneDriveId", SqlDbType.NVarChar, 34).Value = oneDriveId

			cm.CommandType = CommandType.StoredProcedure
			cn.Open()

			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try

		End Function


		''' <summary>
		''' Finds the item for one record in one table, returning Nothing if the procedure yields no
		''' row.
		''' </summary>
		Public Overrides Function LoadByRecord(recordId As Integer, tableId As Enums.TableId) As Model.OneDrive.PublishedToOneDriveItem
			Dim dr As PublishedToOneDriveItemLoadByRecord
			Dim obj As Model.OneDrive.PublishedToOneDriveItem
			Try
				dr = New PublishedToOneDriveItemLoadByRecord(PublishedToOneDriveItemLoadByRecord_DR(recordId, tableId))
				If dr.Read() Then
					obj = New Model.OneDrive.PublishedToOneDriveItem(DatabaseProvider)
					FillProperties(obj, dr)
				Else
					obj = Nothing
				End If
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return obj
		End Function

		''' <summary>
		''' Same mapping as the LoadById overload; it is a separate overload only because the
		''' wrapper type differs.
		''' </summary>
		Private Sub FillProperties(objectData As Model.OneDrive.PublishedToOneDriveItem, dr As PublishedToOneDriveItemLoadByRecord)
			objectData.OneDriveId = dr.OneDriveId
			objectData.TableId = CType(dr.TableId, Enums.TableId)
			objectData.RecordId = dr.RecordId
			objectData.UserId = dr.UserId
			objectData.PublishDate = dr.PublishDate
			objectData.ETag = dr.ETag
		End Sub

		Private Function PublishedToOneDriveItemLoadByRecord_DR(recordId As Integer, tableId As Enums.TableId) As SqlDataReader

			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("PublishedToOneDriveItem_LoadByRecord", cn)

			cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
			cm.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(tableId)
			' The current provider user is sent with the lookup; how the procedure uses it is
			' decided on the database side.
			cm.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
			cm.CommandType = CommandType.StoredProcedure
			cn.Open()

			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try

		End Function

		''' <summary>
		''' oneDriveIds is passed as one string; how it is split into ids is up to the procedure.
		''' Each returned row becomes one item, in reader order, and no rows gives an empty list.
		''' </summary>
		Public Overrides Function LoadByIds(oneDriveIds As String) As GartaNiaObjectList(Of Model.OneDrive.PublishedToOneDriveItem)

			Dim ol As New GartaNiaObjectList(Of Model.OneDrive.PublishedToOneDriveItem)
			Dim dr As PublishedToOneDriveItemLoadByIds
			Try
				dr = New PublishedToOneDriveItemLoadByIds(PublishedToOneDriveItemLoadByIds_DR(oneDriveIds))
				While dr.Read()
					Dim obj = New Model.OneDrive.PublishedToOneDriveItem(DatabaseProvider)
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

		Private Sub FillProperties(objectData As Model.OneDrive.PublishedToOneDriveItem, dr As PublishedToOneDriveItemLoadByIds)
			objectData.OneDriveId = dr.OneDriveId
			objectData.TableId = CType(dr.TableId, Enums.TableId)
			objectData.RecordId = dr.RecordId
			objectData.UserId = dr.UserId
			objectData.PublishDate = dr.PublishDate
			objectData.ETag = dr.ETag
		End Sub

		Private Function PublishedToOneDriveItemLoadByIds_DR(oneDriveIds As String) As SqlDataReader

			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cm As New SqlCommand("PublishedToOneDriveItem_LoadByIds", cn)

			' With no size given, SqlClient sizes the parameter from the string's length, so long
			' id lists are not cut to a fixed width.
			cm.Parameters.Add("@OneDriveIds", SqlDbType.NVarChar).Value = oneDriveIds
			cm.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
			cm.CommandType = CommandType.StoredProcedure
			cn.Open()

			Try
				Return cm.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try

		End Function


#Region " LoadById stored procedure Wrapper and Fill Objects "

		''' <summary>
		''' Holds the reader for PublishedToOneDriveItem_LoadById. GetOrdinal turns each column name
		''' into a position once, and each property then reads the current row at that position. The
		''' procedure must return all six named columns, or GetOrdinal fails.
		''' </summary>
		Private Class PublishedToOneDriveItemLoadById
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_OneDriveId = GartaNiaDB.SQLDataReader.GetOrdinal("OneDriveId")
				_TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
				_RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
				_UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
				_PublishDate = GartaNiaDB.SQLDataReader.GetOrdinal("PublishDate")
				_ETag = GartaNiaDB.SQLDataReader.GetOrdinal("ETag")
			End Sub

			''' <summary>
			''' The field stores the column's position, not its value; the property reads the row
			''' the reader is on each time it is accessed.
			''' </summary>
			Private _OneDriveId As Integer
			Public ReadOnly Property OneDriveId() As String
				Get
					Return GartaNiaDB.GetString(_OneDriveId)
				End Get
			End Property

			Private _TableId As Integer
			Public ReadOnly Property TableId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_TableId)
				End Get
			End Property

			Private _RecordId As Integer
			Public ReadOnly Property RecordId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_RecordId)
				End Get
			End Property

			Private _UserId As Integer
			Public ReadOnly Property UserId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_UserId)
				End Get
			End Property

			Private _PublishDate As Integer
			Public ReadOnly Property PublishDate() As Date
				Get
					Return GartaNiaDB.GetDateTime(_PublishDate)
				End Get
			End Property

			Private _ETag As Integer
			Public ReadOnly Property ETag() As String
				Get
					Return GartaNiaDB.GetString(_ETag)
				End Get
			End Property

		End Class

#End Region

#Region " LoadByRecord stored procedure Wrapper and Fill Objects "

		''' <summary>
		''' Same column layout as the LoadById wrapper, bound to the
		''' PublishedToOneDriveItem_LoadByRecord result.
		''' </summary>
		Private Class PublishedToOneDriveItemLoadByRecord
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_OneDriveId = GartaNiaDB.SQLDataReader.GetOrdinal("OneDriveId")
				_TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
				_RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
				_UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
				_PublishDate = GartaNiaDB.SQLDataReader.GetOrdinal("PublishDate")
				_ETag = GartaNiaDB.SQLDataReader.GetOrdinal("ETag")
			End Sub

			Private _OneDriveId As Integer
			Public ReadOnly Property OneDriveId() As String
				Get
					Return GartaNiaDB.GetString(_OneDriveId)
				End Get
			End Property

			Private _TableId As Integer
			Public ReadOnly Property TableId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_TableId)
				End Get
			End Property

			Private _RecordId As Integer
			Public ReadOnly Property RecordId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_RecordId)
				End Get
			End Property

			Private _UserId As Integer
			Public ReadOnly Property UserId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_UserId)
				End Get
			End Property

			Private _PublishDate As Integer
			Public ReadOnly Property PublishDate() As Date
				Get
					Return GartaNiaDB.GetDateTime(_PublishDate)
				End Get
			End Property

			Private _ETag As Integer
			Public ReadOnly Property ETag() As String
				Get
					Return GartaNiaDB.GetString(_ETag)
				End Get
			End Property

		End Class

#End Region

#Region " LoadByIds stored procedure Wrapper and Fill Objects "

		''' <summary>
		''' Same column layout again, for the multi-row PublishedToOneDriveItem_LoadByIds result,
		''' where each Read moves every property to the next row.
		''' </summary>
		Private Class PublishedToOneDriveItemLoadByIds
			Inherits Provider.StoredProcedureWrapperBase

			Public Sub New(dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_OneDriveId = GartaNiaDB.SQLDataReader.GetOrdinal("OneDriveId")
				_TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
				_RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
				_UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
				_PublishDate = GartaNiaDB.SQLDataReader.GetOrdinal("PublishDate")
				_ETag = GartaNiaDB.SQLDataReader.GetOrdinal("ETag")
			End Sub

			Private _OneDriveId As Integer
			Public ReadOnly Property OneDriveId() As String
				Get
					Return GartaNiaDB.GetString(_OneDriveId)
				End Get
			End Property

			Private _TableId As Integer
			Public ReadOnly Property TableId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_TableId)
				End Get
			End Property

			Private _RecordId As Integer
			Public ReadOnly Property RecordId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_RecordId)
				End Get
			End Property

			Private _UserId As Integer
			Public ReadOnly Property UserId() As Integer
				Get
					Return GartaNiaDB.GetInteger(_UserId)
				End Get
			End Property

			Private _PublishDate As Integer
			Public ReadOnly Property PublishDate() As Date
				Get
					Return GartaNiaDB.GetDateTime(_PublishDate)
				End Get
			End Property

			Private _ETag As Integer
			Public ReadOnly Property ETag() As String
				Get
					Return GartaNiaDB.GetString(_ETag)
				End Get
			End Property

		End Class

#End Region

	End Class
End Namespace
