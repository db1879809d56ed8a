' Answers permission questions for users from the database. A user id of -1 is never sent to the
' database: it is allowed every function except a fixed list of document and template functions.
' Any other user id goes to a stored procedure, and the procedure's integer return value becomes
' the Boolean answer. The user's administrative functions are read through a data reader whose
' connection is closed when the reader closes, wrapped by the nested reader class.
Imports GartaNia.Fundamentals.Enums
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
  Public Class [Function]
    Inherits Providers.Function
#Region " Constructor "
    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' Casts the base class's provider back to this namespace's Provider to reach ConnectionString.
    ''' This relies on the base keeping the provider passed to the constructor.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property
#End Region

#Region " Public Function(s) "
    ''' <summary>
    ''' Turns each returned row into an AdministrativeFunction, casting its FunctionId to
    ''' Enums.Function. If no rows come back, the list is empty rather than Nothing.
    ''' </summary>
    Public Overrides Function GetTheUsersAdministrativeFunctions(userId As Integer) As GartaNiaObjectList(Of Model.Permission.AdministrativeFunction)
      Dim administrativeFunctions As New GartaNiaObjectList(Of Model.Permission.AdministrativeFunction)

      ' Starts as Nothing so the Finally can skip Close when opening the reader throws before the
      ' wrapper exists.
      Dim card As GetUserAdninistrativeFunctions = Nothing
      Try
        card = New GetUserAdninistrativeFunctions(GetUserAdninistrativeFunctions_DR(userId))
        While card.Read()
          Dim administrativeFunction As New Model.Permission.AdministrativeFunction(DatabaseProvider, CType(card.FunctionId, Enums.Function))
          administrativeFunctions.Add(administrativeFunction)
        End While

      Finally
        If Not card Is Nothing Then
          ' The reader was opened with CommandBehavior.CloseConnection, so closing it here is what
          ' releases the database connection.
          card.Close()
        End If
      End Try
      Return administrativeFunctions
    End Function

    Public Overrides Function HasPermission(userId As Integer, functionId As Enums.Function, tableId As TableId, recordId As Integer) As Boolean
      ' A user id of -1 skips the database and uses the fixed restricted list instead.
      If userId <> -1 Then
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("Function_HasPermission", connection)
        command.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
        command.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
        command.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
        command.Parameters.Add("@FunctionId", SqlDbType.Int).Value = functionId
        ' A ReturnValue parameter receives the procedure's RETURN integer once execution has
        ' finished, so it is read only after ExecuteNonQuery.
        command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        command.CommandType = CommandType.StoredProcedure

        connection.Open()
        Try
          command.ExecuteNonQuery()
        Finally
          ' Closing in Finally frees the connection even when execution throws. The return value
          ' stays on the parameter object after the close.
          connection.Close()
        End Try

        ' The integer becomes a Boolean: 0 gives False and any other value, such as 1, gives True.
        Return CType(command.Parameters("@ReturnId").Value, Boolean)
      Else
        ' For example, Document_View is in the list, so this returns False. Any function not in
        ' the list returns True.
        Return Not GetRestrictedFunctions.Contains(functionId)
      End If
    End Function

    ''' <summary>
    ''' Follows the same pattern as HasPermission, but the check is scoped by a document id instead
    ''' of a table and record pair.
    ''' </summary>
    Public Overrides Function HasImplicitShortcutPermission(userId As Integer, functionId As Enums.Function, documentId As Integer) As Boolean
      If userId <> -1 Then
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("Function_HasImplicitShortcutPermission", connection)
        command.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
        command.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
        command.Parameters.Add("@FunctionId", SqlDbType.Int).Value = functionId
        command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        command.CommandType = CommandType.StoredProcedure

        connection.Open()
        Try
          command.ExecuteNonQuery()
        Finally
          connection.Close()
        End Try

        Return CType(command.Parameters("@ReturnId").Value, Boolean)
      Else
        Return Not GetRestrictedFunctions.Contains(functionId)
      End If
    End Function

    ''' <summary>
    ''' Same flow as HasPermission, with a different stored procedure answering whether the user may
    ''' act on that specific object.
    ''' </summary>
    Public Overrides Function HasPermissionOnObject(userId As Integer, functionId As Enums.Function, tableId As Fundamentals.Enums.TableId, recordId As Integer) As Boolean
      If userId <> -1 Then
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("Function_HasPermissionOnObject", connection)
        command.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
        command.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
        command.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
        command.Parameters.Add("@FunctionId", SqlDbType.Int).Value = functionId
        command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        command.CommandType = CommandType.StoredProcedure

        connection.Open()
        Try
          command.ExecuteNonQuery()
        Finally
          connection.Close()
        End Try

        Return CType(command.Parameters("@ReturnId").Value, Boolean)
      Else
        Return Not GetRestrictedFunctions.Contains(functionId)
      End If
    End Function
#End Region

#Region " Private Function(s) "
    ''' <summary>
    ''' Builds a new list on each call. Contains compares the boxed enum values, so a function
    ''' matches only if its enum value equals one listed here.
    ''' </summary>
    Private Function GetRestrictedFunctions() As ArrayList
      Return New ArrayList From {
        Enums.Function.Document_View,
        Enums.Function.Document_Create,
        Enums.Function.Document_Move,
        Enums.Function.Document_Delete,
        Enums.Function.Document_DeleteCreated,
        Enums.Function.Document_UndoCheckOutOfAnotherUser,
        Enums.Function.Document_CheckOut,
        Enums.Function.Document_VersionOverwriteOwnMinor,
        Enums.Function.Document_VersionOverwriteOtherMinor,
        Enums.Function.Document_VersionOverwriteOwnMajor,
        Enums.Function.Document_VersionOverwriteOtherMajor,
        Enums.Function.Document_VersionRollBack,
        Enums.Function.Document_VersionDraft,
        Enums.Function.Document_VersionPublish,
        Enums.Function.Document_VersionUnpublish,
        Enums.Function.Document_ShowOthersUnpublishedDocuments,
        Enums.Function.Document_SaveDocument,
        Enums.Function.Template_FolderManagement,
        Enums.Function.Template_ManagerAccess,
        Enums.Function.Template_PermissionManagement
      }
    End Function

    ''' <summary>
    ''' Asks Permission_GetFunctions about the Function table with record id 1 for this user. The
    ''' open connection is handed to the returned reader.
    ''' </summary>
    Private Function GetUserAdninistrativeFunctions_DR(userId As Integer) As SqlDataReader
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("Permission_GetFunctions", connection)
      command.Parameters.Add("@TableId", SqlDbType.Int).Value = TableId.Function
      command.Parameters.Add("@RecordId", SqlDbType.Int).Value = 1
      command.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
      command.CommandType = CommandType.StoredProcedure
      connection.Open()
      Try
        ' CloseConnection ties the connection's lifetime to the reader, so the caller must close
        ' the reader.
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        ' If ExecuteReader fails, no reader owns the connection, so it is closed here before the
        ' exception is rethrown.
        connection.Close()
        Throw
      End Try
    End Function
#End Region

    ''' <summary>
    ''' Wraps the reader. GetOrdinal stores the position of the FunctionId column, and the
    ''' FunctionId property uses that stored position to read the value from the current row.
    ''' </summary>
    Private Class GetUserAdninistrativeFunctions
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _FunctionId = GartaNiaDB.SQLDataReader.GetOrdinal("FunctionId")
      End Sub

      Private _FunctionId As Integer
      Public ReadOnly Property FunctionId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FunctionId)
        End Get
      End Property
    End Class
  End Class
End Namespace
