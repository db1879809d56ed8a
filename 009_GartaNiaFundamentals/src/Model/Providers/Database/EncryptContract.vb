' Reads encryption contract records from SQL Server through the EncryptContract_LoadAll and
' EncryptContract_LoadById stored procedures. Each row is mapped onto a model EncryptContract
' bound to this provider. Each read helper opens a connection and returns a reader created with
' CommandBehavior.CloseConnection. A private wrapper class resolves column ordinals by name, and
' closing it in a Finally block also frees the connection. Two FillProperties overloads, one per
' wrapper type, copy the same nine columns, and VB chooses between them by the type of the wrapper
' passed in.
Imports System.Data
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
	Public Class EncryptContract
		Inherits GartaNia.Fundamentals.Model.Providers.EncryptContract

		Public Sub New(provider As GartaNia.Fundamentals.Model.Provider)
			MyBase.New(provider)
		End Sub

        ''' <summary>
        ''' DirectCast throws InvalidCastException if the base provider is not the database Provider
        ''' that supplies the connection string.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return DirectCast(Me.Provider, Provider)
            End Get
        End Property

		''' <summary>
		''' Returns one object per row, in procedure order; no rows gives an empty list.
		''' </summary>
		Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.EncryptContract)
			Dim ObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.EncryptContract)
			' Stays Nothing if opening the reader fails, so the Finally skips the Close in that
			' case.
			Dim dr As EncryptContractLoadAll

			Try
				dr = New EncryptContractLoadAll(EncryptContractLoadAll_DR)

				Dim ObjectData As GartaNia.Fundamentals.Model.EncryptContract
				Do While dr.Read

					ObjectData = New GartaNia.Fundamentals.Model.EncryptContract(Me.DatabaseProvider)
					FillProperties(ObjectData, dr)
					ObjectList.Add(ObjectData)

				Loop
			Finally
				If dr IsNot Nothing Then dr.Close()
			End Try

			Return ObjectList
		End Function

		' Fylla properties
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.EncryptContract, ByVal dr As EncryptContractLoadAll)
			' The reader's CreatedBy_Name lands in CreatedBy_DisplayName. Both overloads copy the
			' same columns and must be changed together when a column is added.
			ObjectData.EncryptContractId = dr.EncryptContractId
			ObjectData.Name = dr.Name
			ObjectData.CheckSum = dr.CheckSum
			ObjectData.Active = dr.Active
			ObjectData.Created = dr.Created
			ObjectData.CreatedBy = dr.CreatedBy
			ObjectData.CreatedBy_DisplayName = dr.CreatedBy_Name
			ObjectData.AllowCache = dr.AllowCache
			ObjectData.AllowToXml = dr.AllowToXml
		End Sub

		Private Function EncryptContractLoadAll_DR() As SqlDataReader
			Dim cn As New SQLConnection(Me.DatabaseProvider.ConnectionString)
			Dim cmd As New SQLCommand("EncryptContract_LoadAll", cn)
			cmd.CommandType = CommandType.StoredProcedure
			cn.Open()
			Try
				' If ExecuteReader throws, the Catch closes the connection, because no reader
				' exists yet to own it.
				Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try

		End Function

		''' <summary>
		''' Returns Nothing when the id has no row. Every field, the flags included, comes from this
		''' single query.
		''' </summary>
		Public Overrides Function LoadById(ByVal encryptContractId As Integer) As GartaNia.Fundamentals.Model.EncryptContract
			Dim ObjectData As GartaNia.Fundamentals.Model.EncryptContract
			Dim dr As EncryptContractLoadById

			Try
				dr = New EncryptContractLoadById(EncryptContractLoadById_DR(encryptContractId))
				If dr.Read Then
					ObjectData = New GartaNia.Fundamentals.Model.EncryptContract(Me.DatabaseProvider)

					FillProperties(ObjectData, dr)
				Else
					' The Finally still runs on this early return, closing the reader and its
					' connection.
					Return Nothing
				End If
			Finally
				If dr IsNot Nothing Then dr.Close()
			End Try

			Return ObjectData
		End Function

		' Fylla properties
		Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.EncryptContract, ByVal dr As EncryptContractLoadById)
			' This overload is the one chosen when LoadById passes its EncryptContractLoadById
			' wrapper.
			ObjectData.EncryptContractId = dr.EncryptContractId
			ObjectData.Name = dr.Name
			ObjectData.CheckSum = dr.CheckSum
			ObjectData.Active = dr.Active
			ObjectData.Created = dr.Created
			ObjectData.CreatedBy = dr.CreatedBy
			ObjectData.CreatedBy_DisplayName = dr.CreatedBy_Name
			ObjectData.AllowCache = dr.AllowCache
			ObjectData.AllowToXml = dr.AllowToXml
		End Sub

		Private Function EncryptContractLoadById_DR(ByVal encryptContractId As Integer) As SqlDataReader
			Dim cn As New SQLConnection(Me.DatabaseProvider.ConnectionString)
			Dim cmd As New SQLCommand("EncryptContract_LoadById", cn)
			cmd.Parameters.Add("@encryptContractId", SqlDbType.Int).Value = encryptContractId
			cmd.CommandType = CommandType.StoredProcedure
			cn.Open()
			Try
				Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				cn.Close()
				Throw
			End Try

		End Function

		''' <summary>
		''' Holds one ordinal per column, filled by GetOrdinal, so each getter reads by index rather
		''' than by name.
		''' </summary>
		Private Class EncryptContractLoadAll
			Inherits Provider.StoredProcedureWrapperBase
			Private _EncryptContractId As Integer
			Private _Name As Integer
			Private _CheckSum As Integer
			Private _Active As Integer
			Private _Created As Integer
			Private _CreatedBy As Integer
			Private _CreatedBy_Name As Integer
			Private _AllowCache As Integer
			Private _AllowToXml As Integer
			
			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			''' <summary>
			''' Throws IndexOutOfRangeException if the procedure no longer returns any one of these
			''' column names.
			''' </summary>
			Protected Overrides Sub GetOrdinal()
				_EncryptContractId = SQLDataReader.GetOrdinal("EncryptContractId")
				_Name = SQLDataReader.GetOrdinal("Name")
				_CheckSum = SQLDataReader.GetOrdinal("CheckSum")
				_Active = SQLDataReader.GetOrdinal("Active")
				_Created = SQLDataReader.GetOrdinal("Created")
				_CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
				_CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
				_AllowCache = SQLDataReader.GetOrdinal("AllowCache")
				_AllowToXml = SQLDataReader.GetOrdinal("AllowToXml")
			End Sub

			Public ReadOnly Property EncryptContractId() As Integer
				Get
					Return GetInteger(_EncryptContractId)
				End Get
			End Property

			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property

			Public ReadOnly Property CheckSum() As Integer
				Get
					Return GetInteger(_CheckSum)
				End Get
			End Property

			Public ReadOnly Property Active() As Boolean
				Get
					Return GetBoolean(_Active)
				End Get
			End Property

			''' <summary>
			''' Exposes the Created column as a DateTime through the base helper.
			''' </summary>
			Public ReadOnly Property Created() As DateTime
				Get
					Return GetDateTime(_Created)
				End Get
			End Property

			Public ReadOnly Property CreatedBy() As Integer
				Get
					Return GetInteger(_CreatedBy)
				End Get
			End Property

			Public ReadOnly Property CreatedBy_Name() As String
				Get
					Return GetString(_CreatedBy_Name)
				End Get
			End Property

			Public ReadOnly Property AllowCache() As Boolean
				Get
					Return GetBoolean(_AllowCache)
				End Get
			End Property

			Public ReadOnly Property AllowToXml() As Boolean
				Get
					Return GetBoolean(_AllowToXml)
				End Get
			End Property
		End Class

		''' <summary>
		''' Has the same columns as EncryptContractLoadAll. It is kept as a separate type so that
		''' the second FillProperties overload can bind to it.
		''' </summary>
		Private Class EncryptContractLoadById
			Inherits Provider.StoredProcedureWrapperBase
			Private _EncryptContractId As Integer
			Private _Name As Integer
			Private _CheckSum As Integer
			Private _Active As Integer
			Private _Created As Integer
			Private _CreatedBy As Integer
			Private _CreatedBy_Name As Integer
			Private _AllowCache As Integer
			Private _AllowToXml As Integer

			Public Sub New(ByVal dataReader As SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_EncryptContractId = SQLDataReader.GetOrdinal("EncryptContractId")
				_Name = SQLDataReader.GetOrdinal("Name")
				_CheckSum = SQLDataReader.GetOrdinal("CheckSum")
				_Active = SQLDataReader.GetOrdinal("Active")
				_Created = SQLDataReader.GetOrdinal("Created")
				_CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
				_CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
				_AllowCache = SQLDataReader.GetOrdinal("AllowCache")
				_AllowToXml = SQLDataReader.GetOrdinal("AllowToXml")
			End Sub

			Public ReadOnly Property EncryptContractId() As Integer
				Get
					Return GetInteger(_EncryptContractId)
				End Get
			End Property

			Public ReadOnly Property Name() As String
				Get
					Return GetString(_Name)
				End Get
			End Property

			Public ReadOnly Property CheckSum() As Integer
				Get
					Return GetInteger(_CheckSum)
				End Get
			End Property

			Public ReadOnly Property Active() As Boolean
				Get
					Return GetBoolean(_Active)
				End Get
			End Property

			Public ReadOnly Property Created() As DateTime
				Get
					Return GetDateTime(_Created)
				End Get
			End Property

			Public ReadOnly Property CreatedBy() As Integer
				Get
					Return GetInteger(_CreatedBy)
				End Get
			End Property

			Public ReadOnly Property CreatedBy_Name() As String
				Get
					Return GetString(_CreatedBy_Name)
				End Get
			End Property

			Public ReadOnly Property AllowCache() As Boolean
				Get
					Return GetBoolean(_AllowCache)
				End Get
			End Property

			Public ReadOnly Property AllowToXml() As Boolean
				Get
					Return GetBoolean(_AllowToXml)
				End Get
			End Property
		End Class
	End Class
End Namespace
