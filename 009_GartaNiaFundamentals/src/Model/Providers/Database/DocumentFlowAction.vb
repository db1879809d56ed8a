' Maps document flow actions between the model and SQL Server stored procedures, with one
' procedure per operation. Each write opens its own connection, adds typed parameters, executes,
' and closes the connection in a Finally; writes that report a result read it from the procedure's
' return value afterwards. Each load runs in two stages. A private _DR helper opens a connection
' and returns a reader tied to it by CommandBehavior.CloseConnection; the public method then wraps
' that reader in a nested class, copies each row into a new model object through a FillProperties
' overload, and closes the wrapper in a Finally. The nested wrappers look up column positions by
' name and give typed, read-only access to the current row, while several procedures receive the
' current user's id from the database provider rather than from the caller.
Imports System.Drawing
Imports SqlClient = Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.License

Namespace Model.Providers.Database
  ''' <summary>
  ''' Database-backed implementation of the document flow action provider. Each public operation
  ''' creates and closes its own connection rather than sharing one across calls.
  ''' </summary>
  Public Class DocumentFlowAction
    Inherits Model.Providers.DocumentFlowAction

    Private _License As Model.License.License

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Narrows the base Provider to Database.Provider so ConnectionString and UserId can be used;
    ''' the implicit conversion fails at run time if this class was constructed with another
    ''' provider type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Database.Provider
      Get
        Return Me.Provider
      End Get
    End Property

    Private ReadOnly Property License As Model.License.License
      Get
        If _License Is Nothing Then _License = Model.License.License.GetLicense(DatabaseProvider, Model.License.License.TypeCorrectLicenseKey.Unknown, String.Empty)
        Return _License
      End Get
    End Property

#Region " Save "
    ''' <summary>
    ''' Sends every persisted field of the action to DocumentFlowAction_Save and returns the integer
    ''' the procedure hands back through RETURN. ReturnId starts at 0 but is only returned when
    ''' execution succeeds; any exception propagates once the Finally has closed the connection.
    ''' </summary>
    Public Overrides Function Save(documentFlowAction As Model.DocumentFlowAction) As Integer
      Dim SaveConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      ' The same string serves as the procedure name once CommandType is set to StoredProcedure
      ' further down.
      Dim SaveCommand As New SqlClient.SqlCommand("DocumentFlowAction_Save", SaveConnection)
      Dim ReturnId As Integer = 0

      ' Parameters are added inside the Try, so the Finally also runs if reading a property of
      ' documentFlowAction throws; Close on a connection that was never opened does nothing.
      Try
        With documentFlowAction
          SaveCommand.Parameters.Add("@DocumentFlowActionId", SqlDbType.Int).Value = .DocumentFlowActionId
          SaveCommand.Parameters.Add("@AssignedToUserId", SqlDbType.Int).Value = .AssignedToUserId
          ' NVarChar parameters are sized to 255, so longer strings are cut to that length when
          ' sent instead of being rejected here.
          SaveCommand.Parameters.Add("@AssignedToUserName", SqlDbType.NVarChar, 255).Value = .AssignedToUserName
          SaveCommand.Parameters.Add("@DocumentFlowId", SqlDbType.Int).Value = .DocumentFlowId
          SaveCommand.Parameters.Add("@DocumentId", SqlDbType.Int).Value = .DocumentId
          SaveCommand.Parameters.Add("@DocumentVersionId", SqlDbType.Int).Value = .DocumentVersionId
          ' The enum goes out as its underlying number to fit the SmallInt parameter; a status
          ' whose value is 2 is sent as 2.
          SaveCommand.Parameters.Add("@Status", SqlDbType.SmallInt).Value = CInt(.Status)
          SaveCommand.Parameters.Add("@TaskId", SqlDbType.Int).Value = .TaskId
          SaveCommand.Parameters.Add("@ResponseText", SqlDbType.NVarChar, 255).Value = .ResponseText
          ' A Nothing icon is swapped for an empty array because SqlClient does not send a
          ' parameter whose Value is Nothing, and the procedure would then see it as missing.
          If Not .ResponseIcon Is Nothing Then
            SaveCommand.Parameters.Add("@ResponseIcon", SqlDbType.Image).Value = .ResponseIcon
          Else
            SaveCommand.Parameters.Add("@ResponseIcon", SqlDbType.Image).Value = New Byte() {}
          End If
          SaveCommand.Parameters.Add("@ResponseInterpretation", SqlDbType.SmallInt).Value = CInt(.ResponseInterpretation)
          SaveCommand.Parameters.Add("@Comment", SqlDbType.NVarChar, 255).Value = .Comment
          ' For a DateTime, = Nothing compares against the type's default value, which is how an
          ' uncompleted action is recognised. That default lies below the earliest value SQL
          ' Server's datetime type accepts, so it is sent as NULL instead.
          If .CompletedDate = Nothing Then
            SaveCommand.Parameters.Add("@CompletedDate", SqlDbType.DateTime).Value = DBNull.Value
          Else
            SaveCommand.Parameters.Add("@CompletedDate", SqlDbType.DateTime).Value = .CompletedDate
          End If
          SaveCommand.Parameters.Add("@CompletedByUserId", SqlDbType.Int).Value = .CompletedByUserId
          SaveCommand.Parameters.Add("@CompletedByUserName", SqlDbType.NVarChar, 255).Value = .CompletedByUserName
          ' The name @ReturnId is only a local key: with ReturnValue direction the parameter
          ' receives the procedure's RETURN status, which is read after execution.
          SaveCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        ' Without StoredProcedure the text would run as a plain batch naming the procedure, and
        ' the parameters would not reach it.
        SaveCommand.CommandType = CommandType.StoredProcedure

        SaveConnection.Open()
        SaveCommand.ExecuteNonQuery()

        ' SQL Server always supplies an integer return status, 0 when the procedure returns none,
        ' so the conversion sees an integer here.
        ReturnId = CType(SaveCommand.Parameters.Item("@ReturnId").Value, Integer)

      Finally
        ' Close runs on success and failure alike, so the pooled connection is released even if
        ' Open or the procedure throws.
        SaveConnection.Close()
      End Try

      Return ReturnId

    End Function

    ''' <summary>
    ''' Records a response on a document flow for the current user, whose id is taken from the
    ''' provider rather than a parameter. Success is read from the procedure's return status: any
    ''' non-zero value becomes True and 0 becomes False, so RETURN 1 gives True.
    ''' </summary>
    Public Overrides Function SaveResponse(documentFlowId As Integer, responseText As String, responseIcon As Byte(), responseInterpretation As Enums.DocumentFlowResponseType, comment As String, signMethod As Enums.DocumentFlowSignMethod) As Boolean
      Dim SaveConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim SaveCommand As New SqlClient.SqlCommand("DocumentFlowAction_SaveResponse", SaveConnection)

      Try
        SaveCommand.Parameters.Add("@DocumentFlowId", SqlDbType.Int).Value = documentFlowId
        SaveCommand.Parameters.Add("@ResponseText", SqlDbType.NVarChar, 255).Value = responseText
        ' The Nothing icon is replaced with an empty array for the same reason as in Save.
        If Not responseIcon Is Nothing Then
          SaveCommand.Parameters.Add("@ResponseIcon", SqlDbType.Image).Value = responseIcon
        Else
          SaveCommand.Parameters.Add("@ResponseIcon", SqlDbType.Image).Value = New Byte() {}
        End If
        SaveCommand.Parameters.Add("@ResponseInterpretation", SqlDbType.SmallInt).Value = CInt(responseInterpretation)
        SaveCommand.Parameters.Add("@Comment", SqlDbType.NVarChar, 255).Value = comment
        ' The sign method enum is sent as its number, like the response interpretation.
        SaveCommand.Parameters.Add("@SignMethod", SqlDbType.SmallInt).Value = CInt(signMethod)
        SaveCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
        SaveCommand.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        SaveCommand.CommandType = CommandType.StoredProcedure

        SaveConnection.Open()
        SaveCommand.ExecuteNonQuery()

      Finally
        SaveConnection.Close()
      End Try

      ' Output values stay on the parameter after the connection closes, so reading here, outside
      ' the Try, works. This line is not reached if execution threw.
      Return CBool(SaveCommand.Parameters.Item("@ReturnResult").Value)
    End Function

    ''' <summary>
    ''' Stores the bumped version id against the given flow and document. No result comes back, so a
    ''' failure shows up only as an exception from Open or ExecuteNonQuery.
    ''' </summary>
    Public Overrides Sub SaveBumpedDocumentVersionId(documentFlowId As Integer, documentId As Integer, bumpedDocumentVersionId As Integer)
      Dim SaveConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim SaveCommand As New SqlClient.SqlCommand("DocumentFlowAction_SaveBumpedDocumentVersionId", SaveConnection)

      Try
        SaveCommand.Parameters.Add("@DocumentFlowId", SqlDbType.Int).Value = documentFlowId
        SaveCommand.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
        SaveCommand.Parameters.Add("@BumpedDocumentVersionId", SqlDbType.Int).Value = bumpedDocumentVersionId

        SaveCommand.CommandType = CommandType.StoredProcedure

        SaveConnection.Open()
        SaveCommand.ExecuteNonQuery()

      Finally
        SaveConnection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Asks the procedure whether the flow has an active action. The answer is its return status
    ''' passed through CBool, so any non-zero value means True.
    ''' </summary>
    Public Overrides Function IsActiveExist(documentFlowId As Integer) As Boolean
      Dim SaveConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim SaveCommand As New SqlClient.SqlCommand("DocumentFlowAction_IsActiveExist", SaveConnection)

      Try
        SaveCommand.Parameters.Add("@DocumentFlowId", SqlDbType.Int).Value = documentFlowId
        SaveCommand.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        SaveCommand.CommandType = CommandType.StoredProcedure

        SaveConnection.Open()
        SaveCommand.ExecuteNonQuery()

      Finally
        SaveConnection.Close()
      End Try

      Return CBool(SaveCommand.Parameters.Item("@ReturnResult").Value)
    End Function

    ''' <summary>
    ''' Writes the task id onto the flow's actions for the given user. Here the user id comes from
    ''' the caller, unlike SaveResponse and Withdraw, which use the provider's current user.
    ''' </summary>
    Public Overrides Sub SetTaskIdForActions(documentFlowId As Integer, userId As Integer, taskId As Integer)
      Dim DeleteConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim DeleteCommand As New SqlClient.SqlCommand("DocumentFlowAction_SetTaskIdForActions", DeleteConnection)

      Try
        DeleteCommand.Parameters.Add("@DocumentFlowId", SqlDbType.Int).Value = documentFlowId
        DeleteCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
        DeleteCommand.Parameters.Add("@TaskId", SqlDbType.Int).Value = taskId
        DeleteCommand.CommandType = CommandType.StoredProcedure

        DeleteConnection.Open()
        DeleteCommand.ExecuteNonQuery()

      Finally
        DeleteConnection.Close()
      End Try

    End Sub

    ''' <summary>
    ''' Withdraws one action by its id and sends the current user's id from the provider with it.
    ''' Nothing is returned to show whether a row changed.
    ''' </summary>
    Public Overrides Sub Withdraw(documentFlowActionId As Integer)
      Dim SaveConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim SaveCommand As New SqlClient.SqlCommand("DocumentFlowAction_Withdraw", SaveConnection)

      Try
        SaveCommand.Parameters.Add("@DocumentFlowActionId", SqlDbType.Int).Value = documentFlowActionId
        SaveCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.UserId

        SaveCommand.CommandType = CommandType.StoredProcedure

        SaveConnection.Open()
        SaveCommand.ExecuteNonQuery()

      Finally
        SaveConnection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Only the action id is sent; the procedure decides what notification work follows, and this
    ''' method waits only for the procedure to finish executing.
    ''' </summary>
    Public Overrides Sub ResendEmailNotification(documentFlowActionId As Integer)
      Dim SaveConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim SaveCommand As New SqlClient.SqlCommand("DocumentFlowAction_ResendEmailNotification", SaveConnection)

      Try
        SaveCommand.Parameters.Add("@DocumentFlowActionId", SqlDbType.Int).Value = documentFlowActionId

        SaveCommand.CommandType = CommandType.StoredProcedure

        SaveConnection.Open()
        SaveCommand.ExecuteNonQuery()

      Finally
        SaveConnection.Close()
      End Try
    End Sub

#End Region

#Region " Load "

    ''' <summary>
    ''' Returns the first row the procedure yields for the flow id and
    ''' biggerThanDocumentFlowActionId, or Nothing when there are no rows; any further rows are
    ''' discarded when the reader closes.
    ''' </summary>
    Public Overrides Function LoadActiveByDocumentFlowId(documentFlowId As Integer, biggerThanDocumentFlowActionId As Integer) As Model.DocumentFlowAction
      Dim returnValue As Model.DocumentFlowAction = Nothing
      Dim dr As DocumentFlowActionLoad = Nothing

      Try
        ' The _DR helper hands over an open reader whose connection closes with it, so ownership
        ' passes to dr and the Finally below has to close it. If the helper throws, dr stays
        ' Nothing and the Finally skips the Close.
        dr = New DocumentFlowActionLoad(Me.LoadActiveByDocumentFlowId_DR(documentFlowId, biggerThanDocumentFlowActionId))
        If dr.Read Then
          ' A model object is created only when a row exists, which is what makes Nothing the
          ' empty result.
          returnValue = New Model.DocumentFlowAction(Me.DatabaseProvider)
          FillProperties(returnValue, dr)
        End If

      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try

      Return returnValue
    End Function

    ''' <summary>
    ''' Follows the same single-row pattern, keyed by flow and an explicit user id; it returns
    ''' Nothing if that user has no row for the flow.
    ''' </summary>
    Public Overrides Function LoadByDocumentFlowIdUserId(documentFlowId As Integer, userId As Integer) As Model.DocumentFlowAction
      Dim returnValue As Model.DocumentFlowAction = Nothing
      Dim dr As DocumentFlowActionLoad = Nothing

      Try
        dr = New DocumentFlowActionLoad(Me.LoadByDocumentFlowIdUserId_DR(documentFlowId, userId))
        If dr.Read Then
          returnValue = New Model.DocumentFlowAction(Me.DatabaseProvider)
          FillProperties(returnValue, dr)
        End If

      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try

      Return returnValue
    End Function

    ''' <summary>
    ''' Returns every row as a list, which is empty rather than Nothing when there are no rows. This
    ''' path uses its own wrapper because the procedure returns extra flow type and version name
    ''' columns; the matching FillProperties overload copies those columns but leaves
    ''' SendEmailToActor unset.
    ''' </summary>
    Public Overrides Function LoadActivesListByDocumentId(documentId As Integer, filterByCurrentUserId As Boolean) As GartaNiaObjectList(Of Model.DocumentFlowAction)
      Dim returnList As New GartaNiaObjectList(Of Model.DocumentFlowAction)
      Dim dr As DocumentFlowActionLoadActivesListByDocumentId = Nothing

      Try
        dr = New DocumentFlowActionLoadActivesListByDocumentId(Me.LoadActivesListByDocumentId_DR(documentId, filterByCurrentUserId))
        ' Each Read moves to the next row, and a fresh model object is created per row so list
        ' entries share no state.
        Do While dr.Read
          Dim documentFlowAction As New Model.DocumentFlowAction(Me.DatabaseProvider)

          ' The FillProperties overload is chosen at compile time from the wrapper's type, so this
          ' call reaches the by-document version.
          FillProperties(documentFlowAction, dr)

          returnList.Add(documentFlowAction)
        Loop

      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try

      Return returnList
    End Function

    ''' <summary>
    ''' Lists the actions for a document version; the helper also sends the current user's id, so
    ''' the procedure receives both values.
    ''' </summary>
    Public Overrides Function LoadActivesListByDocumentVersionId(documentVersionId As Integer) As GartaNiaObjectList(Of Model.DocumentFlowAction)
      Dim returnList As New GartaNiaObjectList(Of Model.DocumentFlowAction)
      Dim dr As DocumentFlowActionLoad = Nothing

      Try
        dr = New DocumentFlowActionLoad(Me.LoadActivesListByDocumentVersionId_DR(documentVersionId))
        ' Rows are copied in the order the procedure returns them.
        Do While dr.Read
          Dim documentFlowAction As New Model.DocumentFlowAction(Me.DatabaseProvider)

          FillProperties(documentFlowAction, dr)

          returnList.Add(documentFlowAction)
        Loop

      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try

      Return returnList
    End Function

    ''' <summary>
    ''' Like the other loaders, a failed read passes its exception on to the caller after the
    ''' reader is closed.
    ''' </summary>
    Public Overrides Function LoadByDocumentFlowId(documentFlowId As Integer, recordsForMainDocumentOnly As Boolean) As GartaNiaObjectList(Of Model.DocumentFlowAction)
      Dim dr As DocumentFlowActionLoad = Nothing
      Dim returnList As New GartaNiaObjectList(Of Model.DocumentFlowAction)
      Try
        ' recordsForMainDocumentOnly reaches the procedure as a Bit, with True as 1 and False as
        ' 0.
        dr = New DocumentFlowActionLoad(Me.LoadByDocumentFlowId_DR(documentFlowId, recordsForMainDocumentOnly))
        Do While dr.Read
          Dim obj As New Model.DocumentFlowAction(Me.DatabaseProvider)
          FillProperties(obj, dr)

          returnList.Add(obj)
        Loop
      Catch ex As Exception
        Throw
      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try

      Return returnList
    End Function

    ''' <summary>
    ''' Copies every column of the general wrapper onto the model, SendEmailToActor included. It
    ''' reads the current row, so it is only valid after Read has returned True.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.DocumentFlowAction, dr As DocumentFlowActionLoad)
      ObjectData.DocumentFlowActionId = dr.DocumentFlowActionId
      ObjectData.AssignedToUserId = dr.AssignedToUserId
      ObjectData.AssignedToUserName = dr.AssignedToUserName
      ObjectData.DocumentFlowId = dr.DocumentFlowId
      ObjectData.DocumentId = dr.DocumentId
      ObjectData.DocumentVersionId = dr.DocumentVersionId
      ObjectData.Status = dr.Status
      ObjectData.TaskId = dr.TaskId
      ObjectData.ResponseText = dr.ResponseText
      ' The raw icon bytes are copied as they are; no image conversion happens here.
      ObjectData.ResponseIcon = dr.ResponseIcon
      ObjectData.ResponseInterpretation = dr.ResponseInterpretation
      ObjectData.Comment = dr.Comment
      ObjectData.CompletedDate = dr.CompletedDate
      ObjectData.CompletedByUserId = dr.CompletedByUserId
      ObjectData.CompletedByUserName = dr.CompletedByUserName
      ObjectData.SendEmailToActor = dr.SendEmailToActor
    End Sub

    ''' <summary>
    ''' Overload for the by-document wrapper. It also sets DocumentFlowTypeId, DocumentFlowTypeName
    ''' and DocumentVersionName, which the general wrapper lacks, and has no SendEmailToActor column
    ''' to copy.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.DocumentFlowAction, dr As DocumentFlowActionLoadActivesListByDocumentId)
      ObjectData.DocumentFlowTypeId = dr.DocumentFlowTypeId
      ObjectData.DocumentFlowTypeName = dr.DocumentFlowTypeName
      ObjectData.DocumentVersionName = dr.DocumentVersionName
      ObjectData.DocumentFlowActionId = dr.DocumentFlowActionId
      ObjectData.AssignedToUserId = dr.AssignedToUserId
      ObjectData.AssignedToUserName = dr.AssignedToUserName
      ObjectData.DocumentFlowId = dr.DocumentFlowId
      ObjectData.DocumentId = dr.DocumentId
      ObjectData.DocumentVersionId = dr.DocumentVersionId
      ObjectData.Status = dr.Status
      ObjectData.TaskId = dr.TaskId
      ObjectData.ResponseText = dr.ResponseText
      ObjectData.ResponseIcon = dr.ResponseIcon
      ObjectData.ResponseInterpretation = dr.ResponseInterpretation
      ObjectData.Comment = dr.Comment
      ObjectData.CompletedDate = dr.CompletedDate
      ObjectData.CompletedByUserId = dr.CompletedByUserId
      ObjectData.CompletedByUserName = dr.CompletedByUserName
    End Sub

    ''' <summary>
    ''' Opens the connection itself and returns a live reader. CommandBehavior.CloseConnection ties
    ''' the connection's lifetime to the reader, so the caller must close the reader to release the
    ''' connection.
    ''' </summary>
    Private Function LoadByDocumentFlowIdUserId_DR(documentFlowId As Integer, userId As Integer) As SqlClient.SqlDataReader
      Dim SqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim SqlCommand As New SqlClient.SqlCommand("DocumentFlowAction_LoadByDocumentFlowIdUserId", SqlConnection)

      SqlCommand.Parameters.Add("@DocumentFlowId", SqlDbType.Int).Value = documentFlowId
      SqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = userId

      SqlCommand.CommandType = CommandType.StoredProcedure

      ' Open sits outside the Try: if it fails there is no open connection to close, and the
      ' exception goes straight to the caller.
      SqlConnection.Open()
      Dim DataReader As SqlClient.SqlDataReader
      Try
        DataReader = SqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        SqlConnection.Close()
        Throw
      End Try

      Return DataReader
    End Function

    ''' <summary>
    ''' Uses the same open-and-return-reader pattern, passing the flow id and
    ''' biggerThanDocumentFlowActionId through unchanged.
    ''' </summary>
    Private Function LoadActiveByDocumentFlowId_DR(documentFlowId As Integer, biggerThanDocumentFlowActionId As Integer) As SqlClient.SqlDataReader
      Dim SqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim SqlCommand As New SqlClient.SqlCommand("DocumentFlowAction_LoadActiveByDocumentFlowId", SqlConnection)

      SqlCommand.Parameters.Add("@DocumentFlowId", SqlDbType.Int).Value = documentFlowId
      SqlCommand.Parameters.Add("@BiggerThanDocumentFlowActionId", SqlDbType.Int).Value = biggerThanDocumentFlowActionId

      SqlCommand.CommandType = CommandType.StoredProcedure

      SqlConnection.Open()
      Dim DataReader As SqlClient.SqlDataReader
      Try
        DataReader = SqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        SqlConnection.Close()
        Throw
      End Try

      Return DataReader
    End Function

    ''' <summary>
    ''' Same reader pattern, but the user filter is optional and decided by the caller's flag.
    ''' </summary>
    Private Function LoadActivesListByDocumentId_DR(documentId As Integer, filterByCurrentUserId As Boolean) As SqlClient.SqlDataReader
      Dim SqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim SqlCommand As New SqlClient.SqlCommand("DocumentFlowAction_LoadActiveByDocumentId", SqlConnection)

      SqlCommand.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
      ' When filterByCurrentUserId is False, @UserId is left out entirely rather than sent as
      ' NULL, so the procedure gets whatever it does for an absent @UserId.
      If filterByCurrentUserId Then SqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

      SqlCommand.CommandType = CommandType.StoredProcedure

      SqlConnection.Open()
      Dim DataReader As SqlClient.SqlDataReader
      Try
        DataReader = SqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        SqlConnection.Close()
        Throw
      End Try

      Return DataReader
    End Function

    ''' <summary>
    ''' Always sends the provider's current user id along with the version id.
    ''' </summary>
    Private Function LoadActivesListByDocumentVersionId_DR(documentVersionId As Integer) As SqlClient.SqlDataReader
      Dim SqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim SqlCommand As New SqlClient.SqlCommand("DocumentFlowAction_LoadActiveByDocumentVersionId", SqlConnection)

      SqlCommand.Parameters.Add("@DocumentVersionId", SqlDbType.Int).Value = documentVersionId
      SqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

      SqlCommand.CommandType = CommandType.StoredProcedure

      SqlConnection.Open()
      Dim DataReader As SqlClient.SqlDataReader
      Try
        DataReader = SqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        SqlConnection.Close()
        Throw
      End Try

      Return DataReader
    End Function

    ''' <summary>
    ''' Same pattern; the Boolean is passed through a Bit parameter.
    ''' </summary>
    Private Function LoadByDocumentFlowId_DR(documentFlowId As Integer, recordsForMainDocumentOnly As Boolean) As SqlClient.SqlDataReader
      Dim SqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim SqlCommand As New SqlClient.SqlCommand("DocumentFlowAction_LoadByDocumentFlowId", SqlConnection)

      SqlCommand.Parameters.Add("@DocumentFlowId", SqlDbType.Int).Value = documentFlowId
      SqlCommand.Parameters.Add("@RecordsForMainDocumentOnly", SqlDbType.Bit).Value = recordsForMainDocumentOnly

      SqlCommand.CommandType = CommandType.StoredProcedure

      SqlConnection.Open()
      Dim DataReader As SqlClient.SqlDataReader
      Try
        DataReader = SqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        SqlConnection.Close()
        Throw
      End Try

      Return DataReader
    End Function

    ''' <summary>
    ''' Like LoadByDocumentFlowId, a failed read passes its exception on to the caller.
    ''' </summary>
    Public Overrides Function LoadByListDocumentFlowIds(documentFlowIds As String) As GartaNiaObjectList(Of Model.DocumentFlowAction)
      Dim dr As DocumentFlowActionLoad = Nothing
      Dim returnList As New GartaNiaObjectList(Of Model.DocumentFlowAction)
      Try
        ' An empty result set gives an empty list, not Nothing.
        dr = New DocumentFlowActionLoad(Me.LoadByListDocumentFlowIds_DR(documentFlowIds))
        Do While dr.Read
          Dim obj As New Model.DocumentFlowAction(Me.DatabaseProvider)
          FillProperties(obj, dr)

          returnList.Add(obj)
        Loop
      Catch ex As Exception
        Throw
      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try

      Return returnList
    End Function

    ''' <summary>
    ''' Same reader pattern, with the whole id list carried by a single parameter.
    ''' </summary>
    Private Function LoadByListDocumentFlowIds_DR(documentFlowIds As String) As SqlClient.SqlDataReader
      Dim SqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim SqlCommand As New SqlClient.SqlCommand("DocumentFlowAction_LoadByListDocumentFlowIds", SqlConnection)

      ' No size is set, so SqlClient sizes the parameter from the string's length. How the list is
      ' split into ids is left to the procedure.
      SqlCommand.Parameters.Add("@DocumentFlowIds", SqlDbType.NVarChar).Value = documentFlowIds

      SqlCommand.CommandType = CommandType.StoredProcedure

      SqlConnection.Open()
      Dim DataReader As SqlClient.SqlDataReader
      Try
        DataReader = SqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        SqlConnection.Close()
        Throw
      End Try

      Return DataReader
    End Function

    ''' <summary>
    ''' Builds a map from document version id to path, one entry per row. The flow id comes from the
    ''' caller, and the _DR helper adds the current user's id.
    ''' </summary>
    Public Overrides Function GetDocumentVersionPathList(documentFlowId As Integer) As GartaNiaDictionary(Of Integer, String)
      Dim returnList As New GartaNiaDictionary(Of Integer, String)
      Dim dr As GetDocumentVersionPathListDR = Nothing

      Try
        dr = New GetDocumentVersionPathListDR(Me.GetDocumentVersionPathList_DR(documentFlowId))
        Do While dr.Read
          ' Each row adds one entry keyed by its version id, with the path as the value.
          returnList.Add(dr.DocumentVersionId, dr.Path)
        Loop

      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try

      Return returnList
    End Function

    Private Function GetDocumentVersionPathList_DR(documentFlowId As Integer) As SqlClient.SqlDataReader
      Dim SqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim SqlCommand As New SqlClient.SqlCommand("DocumentFlowAction_GetDocumentVersionPathList", SqlConnection)

      SqlCommand.Parameters.Add("@DocumentFlowId", SqlDbType.Int).Value = documentFlowId
      SqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

      SqlCommand.CommandType = CommandType.StoredProcedure

      SqlConnection.Open()
      Dim DataReader As SqlClient.SqlDataReader
      Try
        DataReader = SqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        SqlConnection.Close()
        Throw
      End Try

      Return DataReader
    End Function

#End Region

#Region " Save MD5 "

    ''' <summary>
    ''' Stores a hash string for a version. The size of 32 matches an MD5 digest written as text: 16
    ''' bytes give 32 hexadecimal digits.
    ''' </summary>
    Public Overrides Sub SaveMD5(documentVersionId As Integer, md5Hash As String)
      Dim SaveConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim SaveCommand As New SqlClient.SqlCommand("DocumentFlowAction_SaveMD5", SaveConnection)

      Try
        SaveCommand.Parameters.Add("@DocumentVersionId", SqlDbType.Int).Value = documentVersionId
        SaveCommand.Parameters.Add("@MD5Hash", SqlDbType.NVarChar, 32).Value = md5Hash

        SaveCommand.CommandType = CommandType.StoredProcedure

        SaveConnection.Open()
        SaveCommand.ExecuteNonQuery()

      Finally
        SaveConnection.Close()
      End Try
    End Sub

#End Region

#Region " Support Classes "

    ''' <summary>
    ''' Typed view over a reader from the general load procedures. Its Integer fields hold column
    ''' positions, not values, and each property reads its column from the current row through the
    ''' base class's GartaNiaDB member.
    ''' </summary>
    Private Class DocumentFlowActionLoad
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Each field is an ordinal, which is why even the text and date columns are declared As
      ''' Integer here.
      ''' </summary>
      Private _DocumentFlowActionId As Integer
      Private _AssignedToUserId As Integer
      Private _AssignedToUserName As Integer
      Private _DocumentFlowId As Integer
      Private _DocumentId As Integer
      Private _DocumentVersionId As Integer
      Private _Status As Integer
      Private _TaskId As Integer
      Private _ResponseText As Integer
      Private _ResponseIcon As Integer
      Private _ResponseInterpretation As Integer
      Private _Comment As Integer
      Private _CompletedDate As Integer
      Private _CompletedByUserId As Integer
      Private _CompletedByUserName As Integer
      Private _SendEmailToActor As Integer

      ''' <summary>
      ''' Looks up each column's position by name so the properties can read by index. The sixteen
      ''' names here are what every procedure read through this wrapper has to return.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _DocumentFlowActionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFlowActionId")
        _AssignedToUserId = GartaNiaDB.SQLDataReader.GetOrdinal("AssignedToUserId")
        _AssignedToUserName = GartaNiaDB.SQLDataReader.GetOrdinal("AssignedToUserName")
        _DocumentFlowId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFlowId")
        _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
        _DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _TaskId = GartaNiaDB.SQLDataReader.GetOrdinal("TaskId")
        _ResponseText = GartaNiaDB.SQLDataReader.GetOrdinal("ResponseText")
        _ResponseIcon = GartaNiaDB.SQLDataReader.GetOrdinal("ResponseIcon")
        _ResponseInterpretation = GartaNiaDB.SQLDataReader.GetOrdinal("ResponseInterpretation")
        _Comment = GartaNiaDB.SQLDataReader.GetOrdinal("Comment")
        _CompletedDate = GartaNiaDB.SQLDataReader.GetOrdinal("CompletedDate")
        _CompletedByUserId = GartaNiaDB.SQLDataReader.GetOrdinal("CompletedByUserId")
        _CompletedByUserName = GartaNiaDB.SQLDataReader.GetOrdinal("CompletedByUserName")
        ' Only this wrapper reads SendEmailToActor; the by-document wrapper does not.
        _SendEmailToActor = GartaNiaDB.SQLDataReader.GetOrdinal("SendEmailToActor")
      End Sub

      ''' <summary>
      ''' Properties read the current row, so they are valid only after Read has returned True.
      ''' </summary>
      Public ReadOnly Property DocumentFlowActionId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentFlowActionId)
        End Get
      End Property

      Public ReadOnly Property AssignedToUserId As Integer
        Get
          Return GartaNiaDB.GetInteger(_AssignedToUserId)
        End Get
      End Property

      Public ReadOnly Property AssignedToUserName As String
        Get
          Return GartaNiaDB.GetString(_AssignedToUserName)
        End Get
      End Property

      Public ReadOnly Property DocumentFlowId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentFlowId)
        End Get
      End Property

      Public ReadOnly Property DocumentId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentId)
        End Get
      End Property

      Public ReadOnly Property DocumentVersionId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentVersionId)
        End Get
      End Property

      ''' <summary>
      ''' GetInteger's result is converted implicitly to the enum, so a stored number with no
      ''' matching name still comes through as that number.
      ''' </summary>
      Public ReadOnly Property Status As Enums.DocumentFlowActionStatus
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property TaskId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TaskId)
        End Get
      End Property

      Public ReadOnly Property ResponseText As String
        Get
          Return GartaNiaDB.GetString(_ResponseText)
        End Get
      End Property

      Public ReadOnly Property ResponseIcon As Byte()
        Get
          Return GartaNiaDB.GetByteArray(_ResponseIcon)
        End Get
      End Property

      Public ReadOnly Property ResponseImage As Image
        Get
          Return Model.Icon.Icon.ConvertByteArrayToImage(GartaNiaDB.GetByteArray(_ResponseIcon))
        End Get
      End Property

      ''' <summary>
      ''' Same implicit integer-to-enum conversion as Status.
      ''' </summary>
      Public ReadOnly Property ResponseInterpretation As Enums.DocumentFlowResponseType
        Get
          Return GartaNiaDB.GetInteger(_ResponseInterpretation)
        End Get
      End Property

      Public ReadOnly Property Comment As String
        Get
          Return GartaNiaDB.GetString(_Comment)
        End Get
      End Property

      Public ReadOnly Property CompletedDate As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_CompletedDate)
        End Get
      End Property

      Public ReadOnly Property CompletedByUserId As Integer
        Get
          Return GartaNiaDB.GetInteger(_CompletedByUserId)
        End Get
      End Property

      Public ReadOnly Property CompletedByUserName As String
        Get
          Return GartaNiaDB.GetString(_CompletedByUserName)
        End Get
      End Property

      ''' <summary>
      ''' A Boolean column that exists only in this wrapper's result sets.
      ''' </summary>
      Public ReadOnly Property SendEmailToActor As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_SendEmailToActor)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Typed view for DocumentFlowAction_LoadActiveByDocumentId. It adds the flow type id, the type
    ''' name and the version name to the general action columns and has no SendEmailToActor.
    ''' </summary>
    Private Class DocumentFlowActionLoadActivesListByDocumentId
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _DocumentFlowTypeId As Integer
      Private _DocumentFlowTypeName As Integer
      Private _DocumentVersionName As Integer
      Private _DocumentFlowActionId As Integer
      Private _AssignedToUserId As Integer
      Private _AssignedToUserName As Integer
      Private _DocumentFlowId As Integer
      Private _DocumentId As Integer
      Private _DocumentVersionId As Integer
      Private _Status As Integer
      Private _TaskId As Integer
      Private _ResponseText As Integer
      Private _ResponseIcon As Integer
      Private _ResponseInterpretation As Integer
      Private _Comment As Integer
      Private _CompletedDate As Integer
      Private _CompletedByUserId As Integer
      Private _CompletedByUserName As Integer

      ''' <summary>
      ''' Resolves eighteen column positions; the first three are the columns the general wrapper
      ''' does not read.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _DocumentFlowTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFlowTypeId")
        _DocumentFlowTypeName = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFlowTypeName")
        _DocumentVersionName = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionName")
        _DocumentFlowActionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFlowActionId")
        _AssignedToUserId = GartaNiaDB.SQLDataReader.GetOrdinal("AssignedToUserId")
        _AssignedToUserName = GartaNiaDB.SQLDataReader.GetOrdinal("AssignedToUserName")
        _DocumentFlowId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFlowId")
        _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
        _DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _TaskId = GartaNiaDB.SQLDataReader.GetOrdinal("TaskId")
        _ResponseText = GartaNiaDB.SQLDataReader.GetOrdinal("ResponseText")
        _ResponseIcon = GartaNiaDB.SQLDataReader.GetOrdinal("ResponseIcon")
        _ResponseInterpretation = GartaNiaDB.SQLDataReader.GetOrdinal("ResponseInterpretation")
        _Comment = GartaNiaDB.SQLDataReader.GetOrdinal("Comment")
        _CompletedDate = GartaNiaDB.SQLDataReader.GetOrdinal("CompletedDate")
        _CompletedByUserId = GartaNiaDB.SQLDataReader.GetOrdinal("CompletedByUserId")
        _CompletedByUserName = GartaNiaDB.SQLDataReader.GetOrdinal("CompletedByUserName")
      End Sub

      Public ReadOnly Property DocumentFlowActionId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentFlowActionId)
        End Get
      End Property

      Public ReadOnly Property AssignedToUserId As Integer
        Get
          Return GartaNiaDB.GetInteger(_AssignedToUserId)
        End Get
      End Property

      Public ReadOnly Property DocumentFlowTypeId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentFlowTypeId)
        End Get
      End Property

      Public ReadOnly Property DocumentFlowTypeName As String
        Get
          Return GartaNiaDB.GetString(_DocumentFlowTypeName)
        End Get
      End Property

      Public ReadOnly Property DocumentVersionName As String
        Get
          Return GartaNiaDB.GetString(_DocumentVersionName)
        End Get
      End Property

      Public ReadOnly Property AssignedToUserName As String
        Get
          Return GartaNiaDB.GetString(_AssignedToUserName)
        End Get
      End Property

      Public ReadOnly Property DocumentFlowId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentFlowId)
        End Get
      End Property

      Public ReadOnly Property DocumentId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentId)
        End Get
      End Property

      Public ReadOnly Property DocumentVersionId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentVersionId)
        End Get
      End Property

      ''' <summary>
      ''' Same implicit integer-to-enum conversion as in the general wrapper.
      ''' </summary>
      Public ReadOnly Property Status As Enums.DocumentFlowActionStatus
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property TaskId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TaskId)
        End Get
      End Property

      Public ReadOnly Property ResponseText As String
        Get
          Return GartaNiaDB.GetString(_ResponseText)
        End Get
      End Property

      Public ReadOnly Property ResponseIcon As Byte()
        Get
          Return GartaNiaDB.GetByteArray(_ResponseIcon)
        End Get
      End Property

      Public ReadOnly Property ResponseImage As Image
        Get
          Return Model.Icon.Icon.ConvertByteArrayToImage(GartaNiaDB.GetByteArray(_ResponseIcon))
        End Get
      End Property

      ''' <summary>
      ''' The stored number becomes the response type enum without a range check.
      ''' </summary>
      Public ReadOnly Property ResponseInterpretation As Enums.DocumentFlowResponseType
        Get
          Return GartaNiaDB.GetInteger(_ResponseInterpretation)
        End Get
      End Property

      Public ReadOnly Property Comment As String
        Get
          Return GartaNiaDB.GetString(_Comment)
        End Get
      End Property

      Public ReadOnly Property CompletedDate As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_CompletedDate)
        End Get
      End Property

      Public ReadOnly Property CompletedByUserId As Integer
        Get
          Return GartaNiaDB.GetInteger(_CompletedByUserId)
        End Get
      End Property

      Public ReadOnly Property CompletedByUserName As String
        Get
          Return GartaNiaDB.GetString(_CompletedByUserName)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Two-column view used for the version path map, with DocumentVersionId as the key and Path as
    ''' the value.
    ''' </summary>
    Private Class GetDocumentVersionPathListDR
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(datareader As SqlClient.SqlDataReader)
        MyBase.New(datareader)
      End Sub

      Private _DocumentVersionId As Integer
      Private _Path As Integer

      ''' <summary>
      ''' Resolves both positions by name, so the result set must contain columns named
      ''' DocumentVersionId and Path.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
        _Path = GartaNiaDB.SQLDataReader.GetOrdinal("Path")
      End Sub

      Public ReadOnly Property DocumentVersionId As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentVersionId)
        End Get
      End Property

      Public ReadOnly Property Path As String
        Get
          Return GartaNiaDB.GetString(_Path)
        End Get
      End Property
    End Class

#End Region

  End Class
End Namespace
