' Provides the SQL Server data layer for web menu designs: it loads one design, all designs or a
' branch, deletes a design, checks a name and saves a design, each through its own stored
' procedure and a fresh connection built from DatabaseProvider.ConnectionString. Each load runs a
' private _DR function that opens the connection and returns a reader tied to it. The reader is
' wrapped in a nested class that looks up column positions by name and exposes typed properties.
' The matching FillProperties overload copies those properties into model objects, and the public
' method closes the wrapper in a Finally block.
Option Explicit On
Option Strict On

Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Database.Web
''' <summary>
''' Overrides the base class by implementing the data layer for SQL Server.
''' </summary>
Public Class WebMenuDesign
	Inherits Providers.Web.WebMenuDesign

	''' <summary>
	''' The base class keeps the provider; DatabaseProvider casts it back so the methods here can
	''' reach ConnectionString and UserId.
	''' </summary>
	Sub New(provider As Provider)
		MyBase.New(provider)
	End Sub

	Private ReadOnly Property DatabaseProvider As Provider
		Get
			' Casts the base's Provider to the Provider type used in this class, which supplies
			' ConnectionString and UserId. CType throws InvalidCastException if the instance is of
			' another type, so this class only works with a matching provider.
			Return CType(Provider, Provider)
		End Get
	End Property

	#Region "WebMenuDesignLoadById"

	Public Overrides Function LoadById(WebMenuDesignId As Integer, checkInUse as Boolean) As Model.Web.WebMenuDesign

		Dim Result As Model.Web.WebMenuDesign = Nothing

		Dim dr As WebMenuDesignLoadById = Nothing

		' dr stays Nothing if WebMenuDesignLoadById_DR throws, which is why the Finally block
		' tests it before closing.
		Try

			dr = New WebMenuDesignLoadById(WebMenuDesignLoadById_DR(WebMenuDesignId, checkInUse))

			' Only the first row is consumed; any further rows from the procedure are ignored.
			If dr.Read Then

				' Built with the constructor here, while LoadAll and LoadBranchById use
				' WebMenuDesign.Create.
				Result = New Model.Web.WebMenuDesign(DatabaseProvider)
				' Resolves to the overload taking WebMenuDesignLoadById. Besides the branch load,
				' it is the only read path that fills Draft and ParentWebMenuDesignId.
				FillProperties(Result, dr)

			End If

		Finally
			If Not dr Is Nothing Then
				' Runs on success and on any exception, so the wrapper is closed before the result
				' or the error leaves the method.
				dr.Close()
			End If
		End Try

		Return Result

	End Function

	''' <summary>
	''' Copies every column of the single-design wrapper onto the model. CType to the WebMenuType
	''' enum does not check that the integer matches a defined member: a Type column of 7 yields a
	''' WebMenuType whose underlying value is 7, whether or not such a member exists.
	''' </summary>
	Private Sub FillProperties(ObjectData As Model.Web.WebMenuDesign, dr As WebMenuDesignLoadById)

		ObjectData.WebMenuDesignId = dr.WebMenuDesignId
		ObjectData.Name = dr.Name
		ObjectData.WebMenuType = CType(dr.WebMenuType, WebMenuType)
		ObjectData.NormalItemTemplate = dr.NormalItemTemplate
		ObjectData.UseHoverItemDesign = dr.UseHoverItemDesign
		ObjectData.HoverItemTemplate = dr.HoverItemTemplate
		ObjectData.UseActiveItemDesign = dr.UseActiveItemDesign
		ObjectData.ActiveItemTemplate = dr.ActiveItemTemplate
		ObjectData.UseDisabledItemDesign = dr.UseDisabledItemDesign
		ObjectData.DisabledItemTemplate = dr.DisabledItemTemplate
		ObjectData.UseFirstLastItems = dr.UseFirstLastItems
		ObjectData.InUse = dr.InUse
		ObjectData.Created = dr.Created
		ObjectData.CreatedBy = dr.CreatedBy
		ObjectData.LastEdited = dr.LastEdited
		ObjectData.LastEditedBy = dr.LastEditedBy
		ObjectData.ParentId = dr.ParentId
		ObjectData.ShowMenuOnHover = dr.ShowMenuOnHover
		ObjectData.Draft = dr.Draft
		ObjectData.ParentWebMenuDesignId = dr.ParentWebMenuDesignId
		ObjectData.WebStyleSheetId = dr.WebStyleSheetId
	End Sub

	''' <summary>
	''' Opens a connection and returns an open reader over WebMenuDesign_LoadById. On success the
	''' caller owns the reader and, through CommandBehavior.CloseConnection, the connection too,
	''' because closing the reader closes the connection. If execution fails, the connection is
	''' disposed here before the exception is rethrown.
	''' </summary>
	Private Function WebMenuDesignLoadById_DR(webMenuDesignId As Integer, checkInUse as Boolean) As SqlDataReader

		' Logs the Database into "dbcon"
		Dim dbcon As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)

		' Defines a SqlCommand Object with the query and the connection that we defined above
		Dim dbcom As SqlCommand = New SqlCommand("WebMenuDesign_LoadById", dbcon) With {
			.CommandType = CommandType.StoredProcedure
		}
		' Add the parametert to the StoredProcedure

		dbcom.Parameters.Add("@WebMenuDesignId", SqlDbType.Int).Value = webMenuDesignId
		' The Boolean is sent as a Bit, so True arrives as 1 and False as 0.
		dbcom.Parameters.Add("@CheckInUse", SqlDbType.Bit).Value = checkInUse

		dbcon.Open()

		Try
			' CloseConnection ties the connection's lifetime to the reader, which is why this
			' method does not close the connection on the success path.
			Return dbcom.ExecuteReader(CommandBehavior.CloseConnection)
		Catch
			' Only the failure path disposes the connection here. Throw without an argument
			' rethrows the original exception with its stack trace intact.
			dbcon.Dispose()
			Throw
		End Try

	End Function

	#End Region

	#Region "WebMenuDesignDelete"

	''' <summary>
	''' Runs WebMenuDesign_Delete for one id. The affected-row count from ExecuteNonQuery is
	''' discarded, so this method reports nothing when the id matches no row. Any error raised by
	''' the procedure surfaces as an exception.
	''' </summary>
	Public Overrides Sub Delete(webMenuDesignId As Integer)

		' Logs the Database into "dbcon"
		Dim dbcon As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)

		Dim dbcom As SqlCommand = New SqlCommand("WebMenuDesign_Delete", dbcon)

		dbcom.Parameters.Add("@WebMenuDesignId", SqlDbType.Int).Value = webMenuDesignId

		' CommandType only has to be set before execution, so setting it after the parameters
		' works.
		dbcom.CommandType = CommandType.StoredProcedure

		dbcon.Open()
		Try
			dbcom.ExecuteNonQuery()
		Finally
			' Close and then Dispose in the Finally block release the connection whether or not
			' the procedure succeeded.
			dbcon.Close()
			dbcon.Dispose()
		End Try

	End Sub

	#End Region

	#Region "WebMenuDesignCheckName"

	''' <summary>
	''' Sends Id and name to WebMenuDesign_CheckName and turns the procedure's integer return value
	''' into a Boolean. A return of 0 gives False and any other value gives True; for example, 1 or
	''' 42 both give True. Which outcome means the name is acceptable is decided by the procedure.
	''' </summary>
	Public Overrides Function CheckName(Id As Integer, name As String) As Boolean

		' Logs the Database into "dbcon"
		Dim dbcon As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)

		Dim dbcom As SqlCommand = New SqlCommand("WebMenuDesign_CheckName", dbcon)

		dbcom.Parameters.Add("@Id", SqlDbType.Int).Value = Id
		' The parameter is sized to 200 characters, and SqlClient truncates a longer input value
		' to that size rather than failing.
		dbcom.Parameters.Add("@name", SqlDbType.NVarChar, 200).Value = name
		' A ReturnValue parameter receives the procedure's RETURN value, which is only available
		' once ExecuteNonQuery has completed.
		dbcom.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

		dbcom.CommandType = CommandType.StoredProcedure

		dbcon.Open()

		Try
			' On failure the connection is disposed and the exception rethrown; the success path
			' closes and disposes it below.
			dbcom.ExecuteNonQuery()
		Catch
			dbcon.Dispose()
			Throw
		End Try

		' The return value stays on the parameter object after the connection closes, so reading
		' it after Close is valid.
		dbcon.Close()

		' CBool maps the boxed integer: 0 becomes False and any nonzero value becomes True.
		Dim result As Boolean = CBool(dbcom.Parameters("@ReturnId").Value)
		dbcon.Dispose()

		Return result

	End Function

	#End Region

	#Region "WebMenuDesignSave"

	''' <summary>
	''' Sends every field of the design to WebMenuDesign_Save, writes the procedure's return value
	''' back into WebMenuDesignId and returns it. A WebMenuDesignId of 0 decides the audit columns.
	''' With 0, Created is the current UTC time and CreatedBy is DatabaseProvider.UserId, while
	''' LastEdited and LastEditedBy come from the object. Otherwise Created and CreatedBy come from
	''' the object, LastEdited is the current UTC time and LastEditedBy is DatabaseProvider.UserId.
	''' </summary>
	Public Overrides Function Save(WebMenuDesign As Model.Web.WebMenuDesign) As Integer

		' Logs the Database into "dbcon"
		Dim dbcon As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)

		' Defines a SqlCommand Object with the query and the connection that we defined above
		Dim dbcom As SqlCommand = New SqlCommand("WebMenuDesign_Save", dbcon)

		' Add the parametert to the StoredProcedure
		With dbcom.Parameters
			.Add("@WebMenuDesignId", SqlDbType.Int).Value = WebMenuDesign.WebMenuDesignId
			' Coalescing a Nothing name to an empty string means this parameter always carries a
			' value. SqlClient treats a parameter whose Value is Nothing as not supplied.
			.Add("@Name", SqlDbType.NVarChar).Value = If(WebMenuDesign.Name, String.Empty)
			.Add("@Type", SqlDbType.Int).Value = WebMenuDesign.WebMenuType
			.Add("@NormalItemTemplate", SqlDbType.NVarChar).Value = WebMenuDesign.NormalItemTemplate
			.Add("@UseHoverItemDesign", SqlDbType.Bit).Value = WebMenuDesign.UseHoverItemDesign
			.Add("@HoverItemTemplate", SqlDbType.NVarChar).Value = WebMenuDesign.HoverItemTemplate
			.Add("@UseActiveItemDesign", SqlDbType.Bit).Value = WebMenuDesign.UseActiveItemDesign
			.Add("@ActiveItemTemplate", SqlDbType.NVarChar).Value = WebMenuDesign.ActiveItemTemplate
			.Add("@UseDisabledItemDesign", SqlDbType.Bit).Value = WebMenuDesign.UseDisabledItemDesign
			.Add("@DisabledItemTemplate", SqlDbType.NVarChar).Value = WebMenuDesign.DisabledItemTemplate
			.Add("@UseFirstLastItems", SqlDbType.Bit).Value = WebMenuDesign.UseFirstLastItems
			' For example, a design with WebMenuDesignId 0 gets Date.UtcNow whatever its Created
			' property holds. A design with a nonzero id sends its own Created through
			' GetSqlDateOrDBNull.
			.Add("@Created", SqlDbType.DateTime).Value = If(WebMenuDesign.WebMenuDesignId = 0, Date.UtcNow, GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(WebMenuDesign.Created))
			.Add("@CreatedBy", SqlDbType.Int).Value = If(WebMenuDesign.WebMenuDesignId = 0, DatabaseProvider.UserId, WebMenuDesign.CreatedBy)
			.Add("@LastEdited", SqlDbType.DateTime).Value = If(WebMenuDesign.WebMenuDesignId = 0, GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(WebMenuDesign.LastEdited), Date.UtcNow)
			' Mirrors the Created pair. On a save with id 0, the object's own LastEditedBy goes
			' through GetIntegerOrDBNull; on a save with a nonzero id, the current UserId is sent.
			.Add("@LastEditedBy", SqlDbType.Int).Value = If(WebMenuDesign.WebMenuDesignId = 0, GartaNia.Fundamentals.Functions.Integer.GetIntegerOrDBNull(WebMenuDesign.LastEditedBy), CType(DatabaseProvider.UserId, Object))
			' ParentId, ParentWebMenuDesignId and WebStyleSheetId all pass through
			' GetIntegerOrDBNull, unlike the other integer fields.
			.Add("@ParentId", SqlDbType.Int).Value = GartaNia.Fundamentals.Functions.Integer.GetIntegerOrDBNull(WebMenuDesign.ParentId)
			.Add("@ShowMenuOnHover", SqlDbType.Bit).Value = WebMenuDesign.ShowMenuOnHover
			.Add("@Draft", SqlDbType.Bit).Value = WebMenuDesign.Draft
			.Add("@ParentWebMenuDesignId", SqlDbType.Int).Value = GartaNia.Fundamentals.Functions.Integer.GetIntegerOrDBNull(WebMenuDesign.ParentWebMenuDesignId)
			.Add("@WebStyleSheetId", SqlDbType.Int).Value = GartaNia.Fundamentals.Functions.Integer.GetIntegerOrDBNull(WebMenuDesign.WebStyleSheetId)
			' Receives the procedure's RETURN value, which this method treats as the design's id.
			.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
		End With

		dbcom.CommandType = CommandType.StoredProcedure

		dbcon.Open()
		Try
			' As in CheckName, a failure disposes the connection and rethrows. In that case the
			' object's WebMenuDesignId is left unchanged, because the assignment below is never
			' reached.
			dbcom.ExecuteNonQuery()
		Catch
			dbcon.Dispose()
			Throw
		End Try
		dbcon.Close()

		' Writing the id back matters for later calls. If a first save returns 57, the object's
		' WebMenuDesignId becomes 57, so saving the same object again takes the nonzero branch and
		' stamps LastEdited and LastEditedBy instead of Created and CreatedBy.
		WebMenuDesign.WebMenuDesignId = CInt(dbcom.Parameters("@ReturnId").Value)
		dbcon.Dispose()

		Return WebMenuDesign.WebMenuDesignId

	End Function

	#End Region

	#Region "WebMenuDesignLoadAll"

	''' <summary>
	''' Returns a list with one design per row from WebMenuDesign_LoadAll, in the order the reader
	''' yields them. An empty result gives an empty list, never Nothing.
	''' </summary>
	Public Overrides Function LoadAll() As Model.GartaNiaObjectList(Of Model.Web.WebMenuDesign)

		Dim Result As New Model.GartaNiaObjectList(Of Model.Web.WebMenuDesign)

		Dim dr As WebMenuDesignLoadAll = Nothing

		Try
			dr = New WebMenuDesignLoadAll(WebMenuDesignLoadAll_DR())

			' Read moves to the next row and returns False after the last one, which ends the
			' loop.
			Do While dr.Read

				' A fresh object is created for each row, so every list entry is a separate
				' instance.
				Dim ObjectData As Model.Web.WebMenuDesign = Model.Web.WebMenuDesign.Create(DatabaseProvider)

				' Resolves to the LoadAll overload, which does not set Draft,
				' ParentWebMenuDesignId or Level.
				FillProperties(ObjectData, dr)

				Result.Add(ObjectData)

			Loop

		Finally
			If Not dr Is Nothing Then
				dr.Close()
			End If
		End Try

		Return Result

	End Function

	''' <summary>
	''' Copies the columns the LoadAll wrapper exposes. Draft, ParentWebMenuDesignId and Level are
	''' not set, so designs from LoadAll keep whatever values Create gave them for those properties.
	''' </summary>
	Private Sub FillProperties(ObjectData As Model.Web.WebMenuDesign, dr As WebMenuDesignLoadAll)

		ObjectData.WebMenuDesignId = dr.WebMenuDesignId
		ObjectData.Name = dr.Name
		ObjectData.WebMenuType = CType(dr.WebMenuType, WebMenuType)
		ObjectData.NormalItemTemplate = dr.NormalItemTemplate
		ObjectData.UseHoverItemDesign = dr.UseHoverItemDesign
		ObjectData.HoverItemTemplate = dr.HoverItemTemplate
		ObjectData.UseActiveItemDesign = dr.UseActiveItemDesign
		ObjectData.ActiveItemTemplate = dr.ActiveItemTemplate
		ObjectData.UseDisabledItemDesign = dr.UseDisabledItemDesign
		ObjectData.DisabledItemTemplate = dr.DisabledItemTemplate
		ObjectData.UseFirstLastItems = dr.UseFirstLastItems
		ObjectData.InUse = dr.InUse
		ObjectData.Created = dr.Created
		ObjectData.CreatedBy = dr.CreatedBy
		ObjectData.LastEdited = dr.LastEdited
		ObjectData.LastEditedBy = dr.LastEditedBy
		ObjectData.ParentId = dr.ParentId
		ObjectData.ShowMenuOnHover = dr.ShowMenuOnHover
		ObjectData.WebStyleSheetId = dr.WebStyleSheetId
	End Sub


	''' <summary>
	''' Follows the same ownership rules as WebMenuDesignLoadById_DR, without parameters. The
	''' returned reader owns the connection through CommandBehavior.CloseConnection, and a failed
	''' execution disposes the connection before rethrowing.
	''' </summary>
	Private Function WebMenuDesignLoadAll_DR() As SqlDataReader

		' Logs the Database into "dbcon"
		Dim dbcon As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)

		' Defines a SqlCommand Object with the query and the connection that we defined above
		Dim dbcom As SqlCommand = New SqlCommand("WebMenuDesign_LoadAll", dbcon) With {
			.CommandType = CommandType.StoredProcedure
		}

		dbcon.Open()

		Try
			Return dbcom.ExecuteReader(CommandBehavior.CloseConnection)
		Catch
			dbcon.Dispose()
			Throw
		End Try

	End Function

	#End Region

	#Region "WebMenuDesignLoadBranchById"

	''' <summary>
	''' Returns one design per row from WebMenuDesign_LoadBranchById for the given id, in the
	''' procedure's row order. It is the only loader that sets Level, and an empty result gives an
	''' empty list.
	''' </summary>
	Public Overrides Function LoadBranchById(WebMenuDesignId As Integer, checkInUse as Boolean) As Model.GartaNiaObjectList(Of Model.Web.WebMenuDesign)

		Dim Result As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebMenuDesign)

		Dim dr As WebMenuDesignLoadBranchById = Nothing

		Try

			dr = New WebMenuDesignLoadBranchById(WebMenuDesignLoadBranchById_DR(WebMenuDesignId, checkInUse))

			Do While dr.Read

				Dim ObjectData As Model.Web.WebMenuDesign = Model.Web.WebMenuDesign.Create(DatabaseProvider)

				' Resolves to the branch overload, which fills the full column set including
				' Level.
				FillProperties(ObjectData, dr)

				Result.Add(ObjectData)

			Loop

		Finally
			If Not dr Is Nothing Then
				dr.Close()
			End If
		End Try

		Return Result

	End Function

	''' <summary>
	''' Copies every column of the branch wrapper, including Level, Draft, ParentWebMenuDesignId and
	''' InUse. The enum conversion is as unchecked here as in the other overloads.
	''' </summary>
	Private Sub FillProperties(ObjectData As Model.Web.WebMenuDesign, dr As WebMenuDesignLoadBranchById)

		ObjectData.WebMenuDesignId = dr.WebMenuDesignId
		ObjectData.Name = dr.Name
		ObjectData.WebMenuType = CType(dr.WebMenuType, WebMenuType)
		ObjectData.NormalItemTemplate = dr.NormalItemTemplate
		ObjectData.UseHoverItemDesign = dr.UseHoverItemDesign
		ObjectData.HoverItemTemplate = dr.HoverItemTemplate
		ObjectData.UseActiveItemDesign = dr.UseActiveItemDesign
		ObjectData.ActiveItemTemplate = dr.ActiveItemTemplate
		ObjectData.UseDisabledItemDesign = dr.UseDisabledItemDesign
		ObjectData.DisabledItemTemplate = dr.DisabledItemTemplate
		ObjectData.UseFirstLastItems = dr.UseFirstLastItems
		ObjectData.Created = dr.Created
		ObjectData.CreatedBy = dr.CreatedBy
		ObjectData.LastEdited = dr.LastEdited
		ObjectData.LastEditedBy = dr.LastEditedBy
		ObjectData.ParentId = dr.ParentId
		ObjectData.ShowMenuOnHover = dr.ShowMenuOnHover
		ObjectData.Level = dr.Level
		ObjectData.Draft = dr.Draft
		ObjectData.ParentWebMenuDesignId = dr.ParentWebMenuDesignId
		ObjectData.InUse = dr.InUse
		ObjectData.WebStyleSheetId = dr.WebStyleSheetId
	End Sub


	''' <summary>
	''' Mirrors WebMenuDesignLoadById_DR against WebMenuDesign_LoadBranchById. The caller must close
	''' the returned reader to release its connection.
	''' </summary>
	Private Function WebMenuDesignLoadBranchById_DR(webMenuDesignId As Integer, checkInUse as Boolean) As SqlDataReader

		' Logs the Database into "dbcon"
		Dim dbcon As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)

		' Defines a SqlCommand Object with the query and the connection that we defined above
		Dim dbcom As SqlCommand = New SqlCommand("WebMenuDesign_LoadBranchById", dbcon) With {
			.CommandType = CommandType.StoredProcedure
		}
		' Add the parametert to the StoredProcedure

		dbcom.Parameters.Add("@WebMenuDesignId", SqlDbType.Int).Value = webMenuDesignId
		dbcom.Parameters.Add("@CheckInUse", SqlDbType.Int).Value = checkInUse

		dbcon.Open()

		Try
			Return dbcom.ExecuteReader(CommandBehavior.CloseConnection)
		Catch
			dbcon.Dispose()
			Throw
		End Try

	End Function

	#End Region

	#Region "Classes"

	#Region "WebMenuDesignLoadById"

	''' <summary>
	''' Typed view over the WebMenuDesign_LoadById reader. Each private field holds a column
	''' position, not a column value, which is why even _Name and the template fields are Integer.
	''' GetOrdinal fills these fields by column name, and each property reads its column from the
	''' current row through the base's GartaNiaDB helpers.
	''' </summary>
	Private Class WebMenuDesignLoadById
		Inherits Provider.StoredProcedureWrapperBase

		Private _WebMenuDesignId As Integer
		Private _Name As Integer
		Private _WebMenuType As Integer
		Private _NormalItemTemplate As Integer
		Private _UseHoverItemDesign As Integer
		Private _HoverItemTemplate As Integer
		Private _UseActiveItemDesign As Integer
		Private _ActiveItemTemplate As Integer
		Private _UseDisabledItemDesign As Integer
		Private _DisabledItemTemplate As Integer
		Private _UseFirstLastItems As Integer
		Private _InUse As Integer
		Private _Created As Integer
		Private _CreatedBy As Integer
		Private _LastEdited As Integer
		Private _LastEditedBy As Integer
		Private _ParentId As Integer
		Private _ShowMenuOnHover As Integer
		Private _Draft As Integer
		Private _ParentWebMenuDesignId As Integer
		Private _WebStyleSheetId As Integer

		Public Sub New(dataReader As SqlDataReader)
			MyBase.New(dataReader)
		End Sub

		''' <summary>
		''' Looks each column up by name. SqlDataReader.GetOrdinal throws IndexOutOfRangeException
		''' if the procedure's result lacks any of these names, while extra columns are simply never
		''' read.
		''' </summary>
		Protected Overrides Sub GetOrdinal()
			_WebMenuDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebMenuDesignId")
			_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
			' The column backing WebMenuType is named Type, not WebMenuType.
			_WebMenuType = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
			_NormalItemTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("NormalItemTemplate")
			_UseHoverItemDesign = GartaNiaDB.SQLDataReader.GetOrdinal("UseHoverItemDesign")
			_HoverItemTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("HoverItemTemplate")
			_UseActiveItemDesign = GartaNiaDB.SQLDataReader.GetOrdinal("UseActiveItemDesign")
			_ActiveItemTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("ActiveItemTemplate")
			_UseDisabledItemDesign = GartaNiaDB.SQLDataReader.GetOrdinal("UseDisabledItemDesign")
			_DisabledItemTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("DisabledItemTemplate")
			_UseFirstLastItems = GartaNiaDB.SQLDataReader.GetOrdinal("UseFirstLastItems")
			_InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
			_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
			_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
			_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
			_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
			_ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
			_ShowMenuOnHover = GartaNiaDB.SQLDataReader.GetOrdinal("ShowMenuOnHover")
			_Draft = GartaNiaDB.SQLDataReader.GetOrdinal("Draft")
			_ParentWebMenuDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentWebMenuDesignId")
			_WebStyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("WebStyleSheetId")
		End Sub

		''' <summary>
		''' Reads from the row the reader is currently on, so the value is meaningful only after
		''' Read has returned True.
		''' </summary>
		Public ReadOnly Property WebMenuDesignId As Integer
			Get
				Return GartaNiaDB.GetInteger(_WebMenuDesignId)
			End Get
		End Property

		Public ReadOnly Property Name As String
			Get
				Return GartaNiaDB.GetString(_Name)
			End Get
		End Property

		''' <summary>
		''' Returned as a raw integer; FillProperties converts it to the WebMenuType enum.
		''' </summary>
		Public ReadOnly Property WebMenuType As Integer
			Get
				Return GartaNiaDB.GetInteger(_WebMenuType)
			End Get
		End Property

		Public ReadOnly Property NormalItemTemplate As String
			Get
				Return GartaNiaDB.GetString(_NormalItemTemplate)
			End Get
		End Property

		Public ReadOnly Property UseHoverItemDesign As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_UseHoverItemDesign)
			End Get
		End Property

		Public ReadOnly Property HoverItemTemplate As String
			Get
				Return GartaNiaDB.GetString(_HoverItemTemplate)
			End Get
		End Property

		Public ReadOnly Property UseActiveItemDesign As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_UseActiveItemDesign)
			End Get
		End Property

		Public ReadOnly Property ActiveItemTemplate As String
			Get
				Return GartaNiaDB.GetString(_ActiveItemTemplate)
			End Get
		End Property

		Public ReadOnly Property UseDisabledItemDesign As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_UseDisabledItemDesign)
			End Get
		End Property

		Public ReadOnly Property DisabledItemTemplate As String
			Get
				Return GartaNiaDB.GetString(_DisabledItemTemplate)
			End Get
		End Property

		Public ReadOnly Property UseFirstLastItems As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_UseFirstLastItems)
			End Get
		End Property

		Public ReadOnly Property InUse As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_InUse)
			End Get
		End Property

		Public ReadOnly Property Created As Date
			Get
				Return GartaNiaDB.GetDateTime(_Created)
			End Get
		End Property

		Public ReadOnly Property CreatedBy As Integer
			Get
				Return GartaNiaDB.GetInteger(_CreatedBy)
			End Get
		End Property

		Public ReadOnly Property LastEdited As Date
			Get
				Return GartaNiaDB.GetDateTime(_LastEdited)
			End Get
		End Property

		Public ReadOnly Property LastEditedBy As Integer
			Get
				Return GartaNiaDB.GetInteger(_LastEditedBy)
			End Get
		End Property

		Public ReadOnly Property ParentId As Integer
			Get
				Return GartaNiaDB.GetInteger(_ParentId)
			End Get
		End Property

		Public ReadOnly Property ShowMenuOnHover As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_ShowMenuOnHover)
			End Get
		End Property

		Public ReadOnly Property Draft As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_Draft)
			End Get
		End Property

		Public ReadOnly Property ParentWebMenuDesignId As Integer
			Get
				Return GartaNiaDB.GetInteger(_ParentWebMenuDesignId)
			End Get
		End Property

		Public ReadOnly Property WebStyleSheetId As Integer
			Get
				Return GartaNiaDB.GetInteger(_WebStyleSheetId)
			End Get
		End Property
	End Class

	#End Region

	#Region "WebMenuDesignLoadAll"

	''' <summary>
	''' Typed view over the WebMenuDesign_LoadAll reader. It maps fewer columns than the
	''' single-design wrapper: there is no Draft, ParentWebMenuDesignId or Level, so those values
	''' are not read even if the procedure returns them.
	''' </summary>
	Private Class WebMenuDesignLoadAll
		Inherits Provider.StoredProcedureWrapperBase

		Private _WebMenuDesignId As Integer
		Private _Name As Integer
		Private _WebMenuType As Integer
		Private _NormalItemTemplate As Integer
		Private _UseHoverItemDesign As Integer
		Private _HoverItemTemplate As Integer
		Private _UseActiveItemDesign As Integer
		Private _ActiveItemTemplate As Integer
		Private _UseDisabledItemDesign As Integer
		Private _DisabledItemTemplate As Integer
		Private _UseFirstLastItems As Integer
		Private _InUse As Integer
		Private _Created As Integer
		Private _CreatedBy As Integer
		Private _LastEdited As Integer
		Private _LastEditedBy As Integer
		Private _ParentId As Integer
		Private _ShowMenuOnHover As Integer
		Private _WebStyleSheetId As Integer

		Public Sub New(dataReader As SqlDataReader)
			MyBase.New(dataReader)
		End Sub

		''' <summary>
		''' Uses the same name-based lookup as the single-design wrapper, so a missing column makes
		''' it throw IndexOutOfRangeException.
		''' </summary>
		Protected Overrides Sub GetOrdinal()
			_WebMenuDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebMenuDesignId")
			_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
			_WebMenuType = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
			_NormalItemTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("NormalItemTemplate")
			_UseHoverItemDesign = GartaNiaDB.SQLDataReader.GetOrdinal("UseHoverItemDesign")
			_HoverItemTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("HoverItemTemplate")
			_UseActiveItemDesign = GartaNiaDB.SQLDataReader.GetOrdinal("UseActiveItemDesign")
			_ActiveItemTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("ActiveItemTemplate")
			_UseDisabledItemDesign = GartaNiaDB.SQLDataReader.GetOrdinal("UseDisabledItemDesign")
			_DisabledItemTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("DisabledItemTemplate")
			_UseFirstLastItems = GartaNiaDB.SQLDataReader.GetOrdinal("UseFirstLastItems")
			_InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
			_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
			_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
			_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
			_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
			_ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
			_ShowMenuOnHover = GartaNiaDB.SQLDataReader.GetOrdinal("ShowMenuOnHover")
			_WebStyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("WebStyleSheetId")
		End Sub

		Public ReadOnly Property WebMenuDesignId As Integer
			Get
				Return GartaNiaDB.GetInteger(_WebMenuDesignId)
			End Get
		End Property

		Public ReadOnly Property Name As String
			Get
				Return GartaNiaDB.GetString(_Name)
			End Get
		End Property

		''' <summary>
		''' Raw integer for the Type column, converted to the enum by FillProperties.
		''' </summary>
		Public ReadOnly Property WebMenuType As Integer
			Get
				Return GartaNiaDB.GetInteger(_WebMenuType)
			End Get
		End Property

		Public ReadOnly Property NormalItemTemplate As String
			Get
				Return GartaNiaDB.GetString(_NormalItemTemplate)
			End Get
		End Property

		Public ReadOnly Property UseHoverItemDesign As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_UseHoverItemDesign)
			End Get
		End Property

		Public ReadOnly Property HoverItemTemplate As String
			Get
				Return GartaNiaDB.GetString(_HoverItemTemplate)
			End Get
		End Property

		Public ReadOnly Property UseActiveItemDesign As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_UseActiveItemDesign)
			End Get
		End Property

		Public ReadOnly Property ActiveItemTemplate As String
			Get
				Return GartaNiaDB.GetString(_ActiveItemTemplate)
			End Get
		End Property

		Public ReadOnly Property UseDisabledItemDesign As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_UseDisabledItemDesign)
			End Get
		End Property

		Public ReadOnly Property DisabledItemTemplate As String
			Get
				Return GartaNiaDB.GetString(_DisabledItemTemplate)
			End Get
		End Property

		Public ReadOnly Property UseFirstLastItems As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_UseFirstLastItems)
			End Get
		End Property

		Public ReadOnly Property InUse As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_InUse)
			End Get
		End Property

		Public ReadOnly Property Created As Date
			Get
				Return GartaNiaDB.GetDateTime(_Created)
			End Get
		End Property

		Public ReadOnly Property CreatedBy As Integer
			Get
				Return GartaNiaDB.GetInteger(_CreatedBy)
			End Get
		End Property

		Public ReadOnly Property LastEdited As Date
			Get
				Return GartaNiaDB.GetDateTime(_LastEdited)
			End Get
		End Property

		Public ReadOnly Property LastEditedBy As Integer
			Get
				Return GartaNiaDB.GetInteger(_LastEditedBy)
			End Get
		End Property

		Public ReadOnly Property ParentId As Integer
			Get
				Return GartaNiaDB.GetInteger(_ParentId)
			End Get
		End Property

		Public ReadOnly Property ShowMenuOnHover As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_ShowMenuOnHover)
			End Get
		End Property

		Public ReadOnly Property WebStyleSheetId As Integer
			Get
				Return GartaNiaDB.GetInteger(_WebStyleSheetId)
			End Get
		End Property
	End Class

	#End Region

	#Region "WebMenuDesignLoadBranchById"

	''' <summary>
	''' Typed view over the WebMenuDesign_LoadBranchById reader, and the only wrapper that maps
	''' Level.
	''' </summary>
	Private Class WebMenuDesignLoadBranchById
		Inherits Provider.StoredProcedureWrapperBase

		Private _WebMenuDesignId As Integer
		Private _Name As Integer
		Private _WebMenuType As Integer
		Private _NormalItemTemplate As Integer
		Private _UseHoverItemDesign As Integer
		Private _HoverItemTemplate As Integer
		Private _UseActiveItemDesign As Integer
		Private _ActiveItemTemplate As Integer
		Private _UseDisabledItemDesign As Integer
		Private _DisabledItemTemplate As Integer
		Private _UseFirstLastItems As Integer
		Private _Created As Integer
		Private _CreatedBy As Integer
		Private _LastEdited As Integer
		Private _LastEditedBy As Integer
		Private _ParentId As Integer
		Private _ShowMenuOnHover As Integer
		Private _Level As Integer
		Private _Draft As Integer
		Private _ParentWebMenuDesignId As Integer
		Private _InUse As Integer
		Private _WebStyleSheetId As Integer

		Public Sub New(dataReader As SqlDataReader)
			MyBase.New(dataReader)
		End Sub

		Protected Overrides Sub GetOrdinal()
			_WebMenuDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebMenuDesignId")
			_Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
			_WebMenuType = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
			_NormalItemTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("NormalItemTemplate")
			_UseHoverItemDesign = GartaNiaDB.SQLDataReader.GetOrdinal("UseHoverItemDesign")
			_HoverItemTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("HoverItemTemplate")
			_UseActiveItemDesign = GartaNiaDB.SQLDataReader.GetOrdinal("UseActiveItemDesign")
			_ActiveItemTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("ActiveItemTemplate")
			_UseDisabledItemDesign = GartaNiaDB.SQLDataReader.GetOrdinal("UseDisabledItemDesign")
			_DisabledItemTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("DisabledItemTemplate")
			_UseFirstLastItems = GartaNiaDB.SQLDataReader.GetOrdinal("UseFirstLastItems")
			_Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
			_CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
			_LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
			_LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
			_ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
			_ShowMenuOnHover = GartaNiaDB.SQLDataReader.GetOrdinal("ShowMenuOnHover")
			' Level is looked up only in this wrapper, so only LoadBranchById can fill it.
			_Level = GartaNiaDB.SQLDataReader.GetOrdinal("Level")
			_Draft = GartaNiaDB.SQLDataReader.GetOrdinal("Draft")
			_ParentWebMenuDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentWebMenuDesignId")
			_InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
			_WebStyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("WebStyleSheetId")
		End Sub

		Public ReadOnly Property WebMenuDesignId As Integer
			Get
				Return GartaNiaDB.GetInteger(_WebMenuDesignId)
			End Get
		End Property

		Public ReadOnly Property Name As String
			Get
				Return GartaNiaDB.GetString(_Name)
			End Get
		End Property

		Public ReadOnly Property WebMenuType As Integer
			Get
				Return GartaNiaDB.GetInteger(_WebMenuType)
			End Get
		End Property

		Public ReadOnly Property NormalItemTemplate As String
			Get
				Return GartaNiaDB.GetString(_NormalItemTemplate)
			End Get
		End Property

		Public ReadOnly Property UseHoverItemDesign As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_UseHoverItemDesign)
			End Get
		End Property

		Public ReadOnly Property HoverItemTemplate As String
			Get
				Return GartaNiaDB.GetString(_HoverItemTemplate)
			End Get
		End Property

		Public ReadOnly Property UseActiveItemDesign As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_UseActiveItemDesign)
			End Get
		End Property

		Public ReadOnly Property ActiveItemTemplate As String
			Get
				Return GartaNiaDB.GetString(_ActiveItemTemplate)
			End Get
		End Property

		Public ReadOnly Property UseDisabledItemDesign As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_UseDisabledItemDesign)
			End Get
		End Property

		Public ReadOnly Property DisabledItemTemplate As String
			Get
				Return GartaNiaDB.GetString(_DisabledItemTemplate)
			End Get
		End Property

		Public ReadOnly Property UseFirstLastItems As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_UseFirstLastItems)
			End Get
		End Property

		Public ReadOnly Property Created As Date
			Get
				Return GartaNiaDB.GetDateTime(_Created)
			End Get
		End Property

		Public ReadOnly Property CreatedBy As Integer
			Get
				Return GartaNiaDB.GetInteger(_CreatedBy)
			End Get
		End Property

		Public ReadOnly Property LastEdited As Date
			Get
				Return GartaNiaDB.GetDateTime(_LastEdited)
			End Get
		End Property

		Public ReadOnly Property LastEditedBy As Integer
			Get
				Return GartaNiaDB.GetInteger(_LastEditedBy)
			End Get
		End Property

		Public ReadOnly Property ParentId As Integer
			Get
				Return GartaNiaDB.GetInteger(_ParentId)
			End Get
		End Property

		Public ReadOnly Property ShowMenuOnHover As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_ShowMenuOnHover)
			End Get
		End Property

		''' <summary>
		''' Returned as an integer and copied to the model's Level by the branch FillProperties.
		''' </summary>
		Public ReadOnly Property Level As Integer
			Get
				Return GartaNiaDB.GetInteger(_Level)
			End Get
		End Property

		Public ReadOnly Property Draft As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_Draft)
			End Get
		End Property

		Public ReadOnly Property ParentWebMenuDesignId As Integer
			Get
				Return GartaNiaDB.GetInteger(_ParentWebMenuDesignId)
			End Get
		End Property

		Public ReadOnly Property InUse As Boolean
			Get
				Return GartaNiaDB.GetBoolean(_InUse)
			End Get
		End Property

		''' <summary>
		''' Last mapped column. Adding a column means adding a field, a lookup in GetOrdinal, a
		''' property here and an assignment in the matching FillProperties.
		''' </summary>
		Public ReadOnly Property WebStyleSheetId As Integer
			Get
				Return GartaNiaDB.GetInteger(_WebStyleSheetId)
			End Get
		End Property
	End Class

	#End Region

	#End Region

End Class

End Namespace
