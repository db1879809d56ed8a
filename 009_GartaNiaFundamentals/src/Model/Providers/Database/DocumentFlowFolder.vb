' Reads document-flow folder summaries for the provider's user by calling the
' DocumentFlowFolder_LoadFolders stored procedure. Each summary holds a folder type, a count and
' an overdue flag. LoadFolders calls the procedure without a folder type and keys each row by its
' type. LoadByType passes one type and returns the first row, or Nothing. Both get a SqlDataReader
' opened with CloseConnection from a private _DR overload, wrap it in the nested column wrapper,
' and close the wrapper in Finally.
Imports SqlClient = Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Fundamentals.Exceptions

Namespace Model.Providers.Database
	Public Class DocumentFlowFolder
		Inherits Model.Providers.DocumentFlowFolder

#Region "Constructors"

		Public Sub New(ByVal provider As Model.Providers.Database.Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region "Properties"

		Private ReadOnly Property DatabaseProvider() As Model.Providers.Database.Provider
			Get
				Return Provider
			End Get
		End Property

#End Region

#Region "Methods"

		Public Overrides Function LoadFolders() As GartaNiaDictionary(Of GartaNia.Fundamentals.Model.Notification.DocumentFlowFolder.FolderTypes, GartaNia.Fundamentals.Model.Notification.DocumentFlowFolder)
			Dim objectDataList As New GartaNiaDictionary(Of GartaNia.Fundamentals.Model.Notification.DocumentFlowFolder.FolderTypes, GartaNia.Fundamentals.Model.Notification.DocumentFlowFolder)
			Dim objectData As GartaNia.Fundamentals.Model.Notification.DocumentFlowFolder
			' If the reader call or the wrapper constructor throws, dr is still Nothing, which is
			' why Finally tests it before closing.
			Dim dr As DocumentFlowFolder_LoadFolders

			Try
				dr = New DocumentFlowFolder_LoadFolders(DocumentFlowFolder_LoadFolders_DR())

				While (dr.Read)
					objectData = New GartaNia.Fundamentals.Model.Notification.DocumentFlowFolder(DatabaseProvider)
					objectData.FolderType = dr.FolderType
					objectData.DocumentFlowCount = dr.Count
					objectData.OverDue = dr.OverDue
					' The row's integer FolderType is used as the dictionary key of enum type, so
					' callers look folders up by enum value.
					objectDataList.Add(dr.FolderType, objectData)
				End While

			Finally
				If (dr IsNot Nothing) Then
					dr.Close()
				End If
			End Try

			Return objectDataList

		End Function

		Public Overrides Function LoadByType(ByVal documentFlowFolderType As Model.Notification.DocumentFlowFolder.FolderTypes) As Model.Notification.DocumentFlowFolder
			' Rows are gathered into a list even though only the first one is returned.
			Dim objectDataList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.DocumentFlowFolder)
			Dim objectData As GartaNia.Fundamentals.Model.Notification.DocumentFlowFolder
			Dim dr As DocumentFlowFolder_LoadFolders

			Try
				dr = New DocumentFlowFolder_LoadFolders(DocumentFlowFolder_LoadFolders_DR(documentFlowFolderType))

				While (dr.Read)
					objectData = New GartaNia.Fundamentals.Model.Notification.DocumentFlowFolder(DatabaseProvider)
					objectData.FolderType = dr.FolderType
					objectData.DocumentFlowCount = dr.Count
					objectData.OverDue = dr.OverDue
					objectDataList.Add(objectData)
				End While

			Finally
				If (dr IsNot Nothing) Then
					dr.Close()
				End If
			End Try

			' No rows gives Nothing. If several rows come back, only the first one read is
			' returned.
			If (objectDataList.Count > 0) Then
				Return objectDataList.Item(0)
			Else
				Return Nothing
			End If

		End Function

		''' <summary>
		''' Sends the folder type as the enum's integer value. The other overload calls the same
		''' procedure but leaves out this parameter.
		''' </summary>
		Private Function DocumentFlowFolder_LoadFolders_DR(ByVal documentFlowFolderType As GartaNia.Fundamentals.Model.Notification.DocumentFlowFolder.FolderTypes) As SqlClient.SqlDataReader
			Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("DocumentFlowFolder_LoadFolders", conn)

			cmd.Parameters.Add("@DocumentFlowFolderType", SqlDbType.Int).Value = CInt(documentFlowFolderType)
			cmd.Parameters.Add("@UserId", SqlDbType.NVarChar, 30).Value = DatabaseProvider.UserId

			cmd.CommandType = CommandType.StoredProcedure
			Try
				conn.Open()

				' With CloseConnection, the returned reader owns conn. If Open or ExecuteReader
				' fails, no reader owns it, so it is disposed here before rethrowing.
				Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				conn.Dispose()
				Throw
			End Try
		End Function

		Private Function DocumentFlowFolder_LoadFolders_DR() As SqlClient.SqlDataReader
			Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("DocumentFlowFolder_LoadFolders", conn)

			cmd.Parameters.Add("@UserId", SqlDbType.NVarChar, 30).Value = DatabaseProvider.UserId

			cmd.CommandType = CommandType.StoredProcedure
			Try
				conn.Open()

				Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				conn.Dispose()
				Throw
			End Try
		End Function

#End Region

#Region "StoredProcedureWrapperClass"

		''' <summary>
		''' Caches the positions of the Count, FolderType and OverDue columns by name. Its
		''' properties read the current row at those positions.
		''' </summary>
		Private Class DocumentFlowFolder_LoadFolders
			Inherits Model.Providers.Database.Provider.StoredProcedureWrapperBase

			Private _Count As Integer
			Private _FolderType As Integer
			Private _OverDue As Integer

			Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
				MyBase.New(dataReader)
			End Sub

			Protected Overrides Sub GetOrdinal()
				_Count = SQLDataReader.GetOrdinal("Count")
				_FolderType = SQLDataReader.GetOrdinal("FolderType")
				_OverDue = SQLDataReader.GetOrdinal("OverDue")
			End Sub

			Public ReadOnly Property Count As Integer
				Get
					Return GetInteger(_Count)
				End Get
			End Property

			Public ReadOnly Property FolderType As Integer
				Get
					Return GetInteger(_FolderType)
				End Get
			End Property

			Public ReadOnly Property OverDue As Boolean
				Get
					Return GetBoolean(_OverDue)
				End Get
			End Property

		End Class

#End Region

	End Class

End Namespace
