' Saves and loads e-mail messages through SQL Server stored procedures for the database provider.
' Save and the two scheduled-message calls each open their own connection, run one procedure and
' close it in Finally. The three loaders work differently: a private _DR helper returns an open
' SqlDataReader, and the loader wraps it in the nested EmailMessageLoadAll reader. All three
' loaders map rows through the same FillProperties, so each loading procedure must return the same
' sixteen named columns.
Imports Microsoft.Data.SqlClient
Imports CommonClasses.GartaNiaDB
Imports EmailModel = GartaNia.Fundamentals.Model.Email

Namespace Model.Providers.Database.Email
  Public Class EmailMessage
    Inherits Providers.Email.EmailMessage

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Narrows the inherited Provider back to the database Provider type the constructor accepts,
    ''' which exposes ConnectionString. The CType throws InvalidCastException if the inherited value
    ''' holds any other provider type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get

        Return CType(Provider, Provider)

      End Get
    End Property

    Public Overrides Function Save(ByVal emailMessage As EmailModel.EmailMessage) As Integer

      Dim myConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As New SqlCommand("EmailMessage_Save", myConnection)

      Dim result As Integer = 0

      Try

        ' SqlClient binds stored-procedure parameters by name, so the position of the @ReturnId
        ' return-value parameter among the inputs does not matter.
        With myCommand.Parameters
          .Add("@EmailMessageId", SqlDbType.Int).Value = emailMessage.EmailMessageId
          ' The Caller enum goes out as TinyInt, so its numeric values must fit that type or
          ' execution fails.
          .Add("@CallerId", SqlDbType.TinyInt).Value = emailMessage.CallerId
          .Add("@To", SqlDbType.NVarChar, 255).Value = emailMessage.To
          .Add("@Subject", SqlDbType.NVarChar, 255).Value = emailMessage.Subject
          ' Body, LastError and Details are NVarChar without a size, so SqlClient sizes each of
          ' these parameters from the value it holds.
          .Add("@Body", SqlDbType.NVarChar).Value = emailMessage.Body
          .Add("@LastAttemptDate", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(emailMessage.LastAttemptDate)
          .Add("@Sent", SqlDbType.Bit).Value = emailMessage.Sent
          .Add("@LastError", SqlDbType.NVarChar).Value = emailMessage.LastError
          .Add("@ErrorCount", SqlDbType.SmallInt).Value = emailMessage.ErrorCount
          .Add("@Priority", SqlDbType.SmallInt).Value = emailMessage.Priority
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
          .Add("@IsBodyHtml", SqlDbType.Bit).Value = emailMessage.IsBodyHtml
          .Add("@Scheduled", SqlDbType.Bit).Value = emailMessage.Scheduled
          .Add("@ScheduledDate", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(emailMessage.ScheduledDate)
          .Add("@DetailType", SqlDbType.Int).Value = emailMessage.DetailsType
          .Add("@Details", SqlDbType.NVarChar).Value = emailMessage.Details
        End With

        myCommand.CommandType = CommandType.StoredProcedure

        myConnection.Open()
        myCommand.ExecuteNonQuery()
        ' The return-value parameter is filled once ExecuteNonQuery completes, and CInt unboxes
        ' the integer the procedure returned.
        result = CInt(myCommand.Parameters("@ReturnId").Value)

      Catch ex As Exception

        ' Any failure, SqlException included, comes back as a plain Exception with the same
        ' message. Callers that need the SqlException must look at InnerException.
        Throw New Exception(ex.Message, ex)

      Finally

        ' Closing a connection that never opened does nothing, so this Finally also covers a
        ' failure that happens before Open.
        myConnection.Close()

      End Try

      Return result

    End Function

    ''' <summary>
    ''' Returns one model object per row that EmailMessage_LoadAll yields, in the reader's order. An
    ''' empty result gives an empty list, never Nothing.
    ''' </summary>
    Public Overrides Function LoadAll(ascOrder As Boolean, number As Integer) As GartaNiaObjectList(Of EmailModel.EmailMessage)

      Dim myList As GartaNiaObjectList(Of EmailModel.EmailMessage) = New GartaNiaObjectList(Of EmailModel.EmailMessage)

      Dim dr As EmailMessageLoadAll = Nothing
      Try
        ' If the helper throws, dr stays Nothing and the helper has already closed its own
        ' connection. That is why Finally checks for Nothing before closing.
        dr = New EmailMessageLoadAll(EmailMessageLoadAll_DR(ascOrder, number))
        While dr.Read()

          Dim newObject As EmailModel.EmailMessage = New EmailModel.EmailMessage(DatabaseProvider)
          FillProperties(newObject, dr)
          myList.Add(newObject)

        End While
      Finally
        If dr IsNot Nothing Then
          ' This Finally runs whether the loop ends normally or FillProperties throws mid-loop.
          ' The reader underneath was opened with CloseConnection, so its connection stays open
          ' until that reader is closed.
          dr.Close()
        End If
      End Try

      Return myList

    End Function

    ''' <summary>
    ''' Uses the same row-to-object loop as LoadAll, fed by EmailMessage_LoadForSend with
    ''' numberOfItems. The procedure alone decides which rows come back.
    ''' </summary>
    Public Overrides Function LoadForSend(numberOfItems As Integer) As GartaNiaObjectList(Of EmailModel.EmailMessage)

      Dim myList As GartaNiaObjectList(Of EmailModel.EmailMessage) = New GartaNiaObjectList(Of EmailModel.EmailMessage)

      Dim dr As EmailMessageLoadAll = Nothing
      Try
        dr = New EmailMessageLoadAll(EmailMessageLoadForSend_DR(numberOfItems))
        While dr.Read()

          Dim newObject As EmailModel.EmailMessage = New EmailModel.EmailMessage(DatabaseProvider)
          FillProperties(newObject, dr)
          myList.Add(newObject)

        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return myList

    End Function

    ''' <summary>
    ''' The returned reader owns the connection opened here: CommandBehavior.CloseConnection ties
    ''' the connection's life to the reader, so the caller must close the reader. If ExecuteReader
    ''' throws, there is no reader to do that, so the Catch closes the connection and rethrows with
    ''' the original stack.
    ''' </summary>
    Private Function EmailMessageLoadForSend_DR(numberOfItems As Integer) As SqlDataReader
      Dim myConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As SqlCommand = New SqlCommand("EmailMessage_LoadForSend", myConnection)
      myCommand.Parameters.Add("@NumberOfItems", SqlDbType.Int).Value = numberOfItems
      myCommand.CommandType = CommandType.StoredProcedure

      myConnection.Open()
      Try
        Return myCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        myConnection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Follows the same reader-owned connection pattern as EmailMessageLoadForSend_DR. ascOrder is
    ''' sent as a Bit, so True arrives as 1 and False as 0.
    ''' </summary>
    Private Function EmailMessageLoadAll_DR(ascOrder As Boolean, number As Integer) As SqlDataReader

      Dim myConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As SqlCommand = New SqlCommand("EmailMessage_LoadAll", myConnection)
      myCommand.Parameters.Add("@AscOrder", SqlDbType.Bit).Value = ascOrder
      myCommand.Parameters.Add("@Number", SqlDbType.Int).Value = number
      myCommand.CommandType = CommandType.StoredProcedure

      myConnection.Open()

      Try
        Return myCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        myConnection.Close()
        Throw
      End Try

    End Function

    ''' <summary>
    ''' Copies one row onto the model, so the reader must already be positioned by a successful
    ''' Read. DetailType is cast to EmailDetailsType without a range check, so a number with no
    ''' matching enum member is kept as is; for example, 99 stays 99.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As EmailModel.EmailMessage, ByVal dr As EmailMessageLoadAll)

      objectData.EmailMessageId = dr.EmailMessageId
      ' Created is loaded here but Save never sends it, so changing it on the model cannot alter
      ' the stored row through Save.
      objectData.Created = dr.Created
      objectData.CallerId = dr.CallerId
      objectData.To = dr.To
      objectData.Subject = dr.Subject
      objectData.Body = dr.Body
      objectData.LastAttemptDate = dr.LastAttemptDate
      objectData.Sent = dr.Sent
      objectData.LastError = dr.LastError
      objectData.ErrorCount = dr.ErrorCount
      objectData.Priority = dr.Priority
      objectData.IsBodyHtml = dr.IsBodyHtml
      objectData.Scheduled = dr.Scheduled
      objectData.ScheduledDate = dr.ScheduledDate
      objectData.DetailsType = CType(dr.DetailType, EmailModel.EmailMessage.EmailDetailsType)
      objectData.Details = dr.Details

    End Sub

    ''' <summary>
    ''' Third user of the shared loop; it takes no arguments and reads rows from
    ''' EmailMessage_LoadWorkflowEmailsForSend.
    ''' </summary>
    Public Overrides Function LoadWorkflowEmailsForSend() As GartaNiaObjectList(Of EmailModel.EmailMessage)

      Dim myList As GartaNiaObjectList(Of EmailModel.EmailMessage) = New GartaNiaObjectList(Of EmailModel.EmailMessage)

      Dim dr As EmailMessageLoadAll = Nothing
      Try
        dr = New EmailMessageLoadAll(EmailMessageLoadWorkflowEmailsForSend_DR())
        While dr.Read()
          Dim newObject As EmailModel.EmailMessage = New EmailModel.EmailMessage(DatabaseProvider)
          FillProperties(newObject, dr)
          myList.Add(newObject)

        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return myList

    End Function

    Private Function EmailMessageLoadWorkflowEmailsForSend_DR() As SqlDataReader

      Dim myConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As SqlCommand = New SqlCommand("EmailMessage_LoadWorkflowEmailsForSend", myConnection)
      myCommand.CommandType = CommandType.StoredProcedure
      myConnection.Open()
      Try
        Return myCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        myConnection.Close()
        Throw
      End Try

    End Function

    ''' <summary>
    ''' Converts the procedure's integer RETURN value with CBool: 0 gives False, and any other
    ''' value, such as 1 or 5, gives True. The Return sits inside Try, and the Finally still closes
    ''' the connection before control leaves.
    ''' </summary>
    Public Overrides Function ExistScheduledMessages(ByVal callerId As EmailModel.EmailMessage.Caller) As Boolean

      Dim myConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As SqlCommand = New SqlCommand("EmailMessage_ExistScheduledMessages", myConnection)

      Try

        myCommand.Parameters.Add("@CallerId", SqlDbType.TinyInt).Value = callerId
        myCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        myCommand.CommandType = CommandType.StoredProcedure

        myConnection.Open()
        myCommand.ExecuteNonQuery()
        Return CBool(myCommand.Parameters("@ReturnId").Value)

      Catch ex As Exception

        Throw New Exception(ex.Message, ex)

      Finally

        myConnection.Close()

      End Try

    End Function

    ''' <summary>
    ''' Passes only the caller to EmailMessage_MarkScheduledReadyToSend and returns nothing.
    ''' Failures are wrapped in a plain Exception, the same way as in Save.
    ''' </summary>
    Public Overrides Sub MarkScheduledReadyToSend(ByVal callerId As EmailModel.EmailMessage.Caller)

      Dim myConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim myCommand As SqlCommand = New SqlCommand("EmailMessage_MarkScheduledReadyToSend", myConnection)

      Try

        myCommand.Parameters.Add("@CallerId", SqlDbType.TinyInt).Value = callerId
        myCommand.CommandType = CommandType.StoredProcedure

        myConnection.Open()
        myCommand.ExecuteNonQuery()

      Catch ex As Exception

        Throw New Exception(ex.Message, ex)

      Finally

        myConnection.Close()

      End Try

    End Sub

    ''' <summary>
    ''' Typed view over the current SqlDataReader row, shared by all three loaders. Each Integer
    ''' field holds a column ordinal rather than a value, and each property reads the current row
    ''' through its matching ordinal. SqlDataReader.GetOrdinal throws IndexOutOfRangeException when
    ''' a named column is absent, so every loading procedure must return all sixteen columns.
    ''' </summary>
    Private Class EmailMessageLoadAll
      Inherits Provider.StoredProcedureWrapperBase

      Private _EmailMessageId As Integer
      Private _Created As Integer
      Private _CallerId As Integer
      Private _To As Integer
      Private _Subject As Integer
      Private _Body As Integer
      Private _LastAttemptDate As Integer
      Private _Sent As Integer
      Private _LastError As Integer
      Private _ErrorCount As Integer
      Private _Priority As Integer
      Private _IsBodyHtml As Integer
      Private _Scheduled As Integer
      Private _ScheduledDate As Integer
      Private _DetailType As Integer
      Private _Details As Integer

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolving ordinals by name lets the procedures return the columns in any order.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _EmailMessageId = SQLDataReader.GetOrdinal("EmailMessageId")
        _Created = SQLDataReader.GetOrdinal("Created")
        _CallerId = SQLDataReader.GetOrdinal("CallerId")
        _To = SQLDataReader.GetOrdinal("To")
        _Subject = SQLDataReader.GetOrdinal("Subject")
        _Body = SQLDataReader.GetOrdinal("Body")
        _LastAttemptDate = SQLDataReader.GetOrdinal("LastAttemptDate")
        _Sent = SQLDataReader.GetOrdinal("Sent")
        _LastError = SQLDataReader.GetOrdinal("LastError")
        _ErrorCount = SQLDataReader.GetOrdinal("ErrorCount")
        _Priority = SQLDataReader.GetOrdinal("Priority")
        _IsBodyHtml = SQLDataReader.GetOrdinal("IsBodyHtml")
        _Scheduled = SQLDataReader.GetOrdinal("Scheduled")
        _ScheduledDate = SQLDataReader.GetOrdinal("ScheduledDate")
        _DetailType = SQLDataReader.GetOrdinal("DetailType")
        _Details = SQLDataReader.GetOrdinal("Details")
      End Sub

      Public ReadOnly Property EmailMessageId As Integer
        Get
          Return GetInteger(_EmailMessageId)
        End Get
      End Property

      Public ReadOnly Property Created As Date
        Get
          Return GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CallerId As EmailModel.EmailMessage.Caller
        Get
          Return CType(GetInteger(_CallerId), EmailModel.EmailMessage.Caller)
        End Get
      End Property

      Public ReadOnly Property [To] As String
        Get
          Return GetString(_To)
        End Get
      End Property

      Public ReadOnly Property Subject As String
        Get
          Return GetString(_Subject)
        End Get
      End Property

      Public ReadOnly Property Body As String
        Get
          Return GetString(_Body)
        End Get
      End Property

      Public ReadOnly Property LastAttemptDate As Date
        Get
          Return GetDateTime(_LastAttemptDate)
        End Get
      End Property

      Public ReadOnly Property Sent As Boolean
        Get
          Return GetBoolean(_Sent)
        End Get
      End Property

      Public ReadOnly Property LastError As String
        Get
          Return GetString(_LastError)
        End Get
      End Property

      Public ReadOnly Property ErrorCount As Integer
        Get
          Return GetInteger(_ErrorCount)
        End Get
      End Property

      Public ReadOnly Property Priority As Integer
        Get
          Return GetInteger(_Priority)
        End Get
      End Property

      Public ReadOnly Property IsBodyHtml As Boolean
        Get
          Return GetBoolean(_IsBodyHtml)
        End Get
      End Property

      Public ReadOnly Property Scheduled As Boolean
        Get
          Return GetBoolean(_Scheduled)
        End Get
      End Property

      Public ReadOnly Property ScheduledDate As Date
        Get
          Return GetDateTime(_ScheduledDate)
        End Get
      End Property

      ''' <summary>
      ''' Kept as a raw Integer here; FillProperties does the enum cast.
      ''' </summary>
      Public ReadOnly Property DetailType As Integer
        Get
          Return GetInteger(_DetailType)
        End Get
      End Property

      Public ReadOnly Property Details As String
        Get
          Return GetString(_Details)
        End Get
      End Property

    End Class

  End Class
End Namespace
