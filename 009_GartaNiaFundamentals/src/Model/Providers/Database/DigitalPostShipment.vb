' Reads and writes digital post shipment records on SQL Server through stored procedures, as the
' database-backed form of the shipment provider. Each loader gets a reader from a private _DR
' helper that opens its own connection and hands ownership of it to the reader. It wraps that
' reader in a nested class that maps column names to positions, and copies each row into Shipment
' objects through an overloaded FillProperties. Save sends every shipment property as a parameter,
' reads the resulting id from the procedure's return value and writes an audit log.
' MarkShipmentsAsCompleted runs a procedure, then logs, alerts and emails the creator for each
' shipment row it returns.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.DigitalPost

Namespace Model.Providers.Database

  ''' <summary>
  ''' Every method takes its connection string and current user id from the provider passed to the
  ''' constructor, reached through DatabaseProvider.
  ''' </summary>
  Public Class DigitalPostShipment
    Inherits Fundamentals.Model.Providers.DigitalPostShipment


    ''' <summary>
    ''' The base constructor receives the provider, and later calls read it back through the
    ''' inherited Provider property.
    ''' </summary>
    Public Sub New(ByVal provider As Database.Provider)

      MyBase.New(provider)

    End Sub

    ''' <summary>
    ''' Narrows the inherited Provider to the database Provider type so ConnectionString and UserId
    ''' can be read; every method here depends on this cast.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property


    ''' <summary>
    ''' Runs the mark-as-completed procedure and treats each row it returns as a shipment to report
    ''' on: a document log entry, a desktop system alert and, when possible, an email to the
    ''' shipment's creator. Failures in each of those three steps are caught and logged separately,
    ''' so one failed notification does not stop the others or the loop. Any other failure ends the
    ''' whole run and is rethrown wrapped with the method name.
    ''' </summary>
    Public Overrides Sub MarkShipmentsAsCompleted(Optional ByVal shipmentId As Integer = 0)

      ' This connection is closed only in the Finally below, which also ends the reader, since the
      ' reader is not opened with CloseConnection.
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)

      ' These locals hold the current row's values and are overwritten on every Read, so the three
      ' notification steps all see the same row.
      Dim dataReader As SqlDataReader
      Dim dataReaderId As Integer
      Dim dataReaderCreatedBy As Integer
      Dim dataReaderTitle As String
      Dim dataReaderStatus As Shipment.StatusEnum
      Dim dataReaderDocumentId As Integer

      Try

        ' The procedure both updates shipments and returns the affected rows, so ExecuteReader is
        ' used rather than ExecuteNonQuery.
        Dim cmd As New SqlCommand("DigitalPostShipment_MarkAsCompleted", cn)
        cmd.CommandType = CommandType.StoredProcedure
        ' When the caller omits the argument, 0 is sent as @ShipmentId; how the procedure treats 0
        ' is decided on the server.
        cmd.Parameters.Add("@ShipmentId", SqlDbType.Int).Value = shipmentId

        cn.Open()

        dataReader = cmd.ExecuteReader()

        ' An empty result set skips the loop entirely, so nothing is logged, alerted or emailed.
        Do While dataReader.Read()

          ' Each column is read by name; a missing column or a NULL that cannot be cast throws
          ' here, outside the inner Try blocks, and aborts the run.
          dataReaderId = CType(dataReader("Id"), Integer)
          dataReaderCreatedBy = CType(dataReader("CreatedBy"), Integer)
          dataReaderTitle = CType(dataReader("MessageTitle"), String)
          ' The Status column is converted to Integer and then stored in the enum-typed local,
          ' which drives the label and image choices below.
          dataReaderStatus = CType(dataReader("Status"), Integer)
          dataReaderDocumentId = CType(dataReader("DocumentId"), Integer)

          ' Logging failures are recorded through LogFromServer and swallowed so the alert and
          ' email for this row still go out.
          Try
            Dim logData As String = String.Empty
            ' Builds the log payload from an empty string with a single "Shipment Id" entry
            ' holding the row id.
            logData = GartaNia.Fundamentals.Model.Log.LogEntry.GetLogEntryDataString(logData, "Shipment Id", "", dataReaderId.ToString())

            ' The provider's current user is the fallback author; it is replaced by the shipment's
            ' CreatedBy only when the shipment reloads.
            Dim userId = Me.DatabaseProvider.UserId

            ' Reloads the full shipment by id through the shared Shipment loader, which opens a
            ' second connection while this reader is still open.
            Dim loadedShipment = DigitalPost.Shipment.LoadById(Me.DatabaseProvider, dataReaderId)
            If loadedShipment IsNot Nothing Then
              userId = loadedShipment.CreatedBy
            End If

            ' The entry is recorded against the document, not the shipment, using DocumentId from
            ' the row and the SentToDigitalMail action.
            GartaNia.Fundamentals.Model.Log.LogEntry.Log(Me.DatabaseProvider, dataReaderDocumentId, Enums.TableId.Document, userId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.SentToDigitalMail, "", logData, 0)
          Catch ex As Exception
            GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(Me.DatabaseProvider, ex, True)
          End Try

          ' Loaded outside any Try, so an exception here ends the whole loop and reaches the outer
          ' Catch; the alert below reads user.Language.
          Dim user = GartaNia.Fundamentals.Model.Users.User.LoadById(Me.DatabaseProvider, dataReaderCreatedBy, False, False)

          ' A new alert is created for each row before its properties are set and saved in the Try
          ' that follows.
          Dim systemAlert As GartaNia.Fundamentals.Model.Alert.SystemAlert = GartaNia.Fundamentals.Model.Alert.SystemAlert.Create(Me.DatabaseProvider)

          Try
            With systemAlert
              Dim alertDescription As String
              ' Completed and CompletedWithErrors pick different label keys and images; the
              ' shipment title is passed to GetLabel with the label key.
              If dataReaderStatus = Shipment.StatusEnum.Completed Then
                alertDescription = Label.GetLabel("@General_DigitalMailShipmentCompleted", user.Language, dataReaderTitle)
                .SetImage(Enums.Images.ShipmentCompleted)
              ElseIf dataReaderStatus = Shipment.StatusEnum.CompletedWithErrors Then
                alertDescription = Label.GetLabel("@General_DigitalMailShipmentCompletedWithErrors", user.Language, dataReaderTitle)
                .SetImage(Enums.Images.ShipmentCompletedWithErrors)
              End If
              ' The same localized text is passed as both the first and second argument, with the
              ' general alert image.
              .SetAlert(alertDescription, alertDescription, Enums.Images.AlertGeneral)
              ' EventUserId is a fixed value here, while UserId targets the alert at the
              ' shipment's creator.
              .EventUserId = -2
              .UserId = dataReaderCreatedBy
              .DeskTopAlert = True
              ' All three times come from separate UtcNow reads; for an alert raised at noon UTC
              ' on one day, Expire falls at noon UTC five days later.
              .ShowTime = DateTime.UtcNow
              .Occurred = DateTime.UtcNow
              .Expire = DateTime.UtcNow.AddDays(5)
              ' Node type Shipment plus the row id ties the alert to this shipment record.
              .EventNodeType = Enums.NodeType.Shipment
              .EventRecordId = dataReaderId
              .Save()
            End With
          Catch ex As Exception
            GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(Me.DatabaseProvider, ex, True)
          End Try

          Try
            ' An email is queued only when the creator loaded, is not disabled and has a primary
            ' email address; otherwise the row gets the log and alert only.
            If user IsNot Nothing AndAlso user.Disabled = False AndAlso user.PrimaryEmailAddress IsNot Nothing Then
              Dim emailMessage = Global.GartaNia.Fundamentals.Model.Email.EmailMessage.Create(Me.DatabaseProvider)
              emailMessage.CallerId = Global.GartaNia.Fundamentals.Model.Email.EmailMessage.Caller.DigitalPost
              ' Sets the DigitalPost caller and a fixed priority of 40 before the recipient and
              ' text are chosen.
              emailMessage.Priority = 40
              emailMessage.To = user.PrimaryEmailAddress.Address
              ' Subject and body follow the same status split as the alert, and the body reuses
              ' the alert's label key and title argument.
              If dataReaderStatus = Shipment.StatusEnum.Completed Then

                emailMessage.Subject = Label.GetLabel("@General_GartaNiaDigitalMailNotification", user.Language)
                emailMessage.Body = Label.GetLabel("@General_DigitalMailShipmentCompleted", user.Language, dataReaderTitle)

              ElseIf dataReaderStatus = Shipment.StatusEnum.CompletedWithErrors Then

                emailMessage.Subject = Label.GetLabel("@General_GartaNiaDigitalMailNotificationError", user.Language)
                emailMessage.Body = Label.GetLabel("@General_DigitalMailShipmentCompletedWithErrors", user.Language, dataReaderTitle)

              End If
              ' Sent as plain text, because the body is the label text with no HTML markup added.
              emailMessage.IsBodyHtml = False
              ' Save queues the message through the email model rather than sending it from here.
              emailMessage.Save()
            End If
          Catch ex As Exception
            GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(Me.DatabaseProvider, ex, True)
          End Try

        Loop


      Catch ex As Exception
        ' Wraps connection, command and row-read failures with the method name, keeping the
        ' original as InnerException.
        Throw New Exception("DataBase provider DigitalPostShipment.MarkShipmentsAsCompleted", ex)
      Finally
        ' Closing the connection also ends the open reader, whether the loop finished or threw.
        cn.Close()
      End Try

    End Sub

    ''' <summary>
    ''' Inserts or updates one shipment through a single procedure and returns the id the procedure
    ''' reports, then writes a Create or Edit log entry for it.
    ''' </summary>
    Public Overrides Function Save(ByVal shipment As Shipment, ByVal syncMessages As Boolean) As Integer

      ' The connection is opened only after all parameters are built, and closed in the Finally
      ' whether the save succeeds or fails.
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("DigitalPostShipment_Save", cn)

      ' This stays 0 until the returned id is read. If anything in the Try throws, the cause is
      ' passed to the caller wrapped with the method name.
      Dim shipmentId = 0
      ' The log action is decided from IsNewObject before the save runs: Create for a new object,
      ' Edit otherwise.
      Dim logAction As DigitalPost.Log.LogActionEnum
      If shipment.IsNewObject Then
        logAction = DigitalPost.Log.LogActionEnum.Create
      Else
        logAction = DigitalPost.Log.LogActionEnum.Edit
      End If

      Try

        With shipment

          ' The shipment's current Id is always sent, so the procedure, not this code, decides
          ' between insert and update.
          cmd.Parameters.Add("@Id", SqlDbType.Int).Value = .Id
          cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = .DocumentId
          ' Dates pass through CorrectDateForSql before they reach the DateTime parameter.
          cmd.Parameters.Add("@Created", SqlDbType.DateTime).Value = Functions.DateTime.CorrectDateForSql(.Created)
          cmd.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = .CreatedBy
          ' Enum values are converted to Integer and sent as TinyInt, so every value stored must
          ' fit that column type.
          cmd.Parameters.Add("@Status", SqlDbType.TinyInt).Value = CInt(.Status)
          cmd.Parameters.Add("@ShipmentType", SqlDbType.TinyInt).Value = CInt(.ShipmentType)
          cmd.Parameters.Add("@DocumentStatusIdOnFinished", SqlDbType.Int).Value = .DocumentStatusIdOnFinished
          cmd.Parameters.Add("@SenderSystemId", SqlDbType.Int).Value = .SenderSystemId
          cmd.Parameters.Add("@MessageTitle", SqlDbType.NVarChar).Value = .MessageTitle
          cmd.Parameters.Add("@AcceptAnswer", SqlDbType.Bit).Value = .AcceptAnswer
          ' SendToCCRecipientMode goes out as SmallInt and comes back in the loaders through a
          ' cast to SendToGuardiansOption.
          cmd.Parameters.Add("@SendToCCRecipient", SqlDbType.SmallInt).Value = .SendToCCRecipientMode
          cmd.Parameters.Add("@ArchiveDocuments", SqlDbType.Bit).Value = .ArchiveDocuments
          cmd.Parameters.Add("@ContactListId", SqlDbType.Int).Value = .ContactListId
          cmd.Parameters.Add("@CaseMappingId", SqlDbType.Int).Value = .CaseMappingId
          ' FolderName is the only string parameter with a fixed size of 255; the others take
          ' their size from the value.
          cmd.Parameters.Add("@FolderName", SqlDbType.NVarChar, 255).Value = .FolderName
          ' A DeliverOn equal to the default DateTime means no delivery date and is stored as
          ' NULL; any other value is corrected and sent.
          If .DeliverOn = New DateTime() Then
            cmd.Parameters.Add("@DeliverOn", SqlDbType.DateTime).Value = DBNull.Value
          Else
            cmd.Parameters.Add("@DeliverOn", SqlDbType.DateTime).Value = Functions.DateTime.CorrectDateForSql(.DeliverOn)
          End If
          cmd.Parameters.Add("@DistributionOutputAction", SqlDbType.TinyInt).Value = CInt(.DistributionOutputAction)
          cmd.Parameters.Add("@DocumentVersionId", SqlDbType.Int).Value = .DocumentVersionId
          cmd.Parameters.Add("@DocumentRegistrationId", SqlDbType.Int).Value = .DocumentRegistrationId
          cmd.Parameters.Add("@CommonReportId", SqlDbType.Int).Value = .CommonReportId
          cmd.Parameters.Add("@PrintedReportId", SqlDbType.Int).Value = .PrintedReportId
          cmd.Parameters.Add("@ErrorReportId", SqlDbType.Int).Value = .ErrorReportId
          cmd.Parameters.Add("@LastError", SqlDbType.NVarChar).Value = .LastError
          cmd.Parameters.Add("@Options", SqlDbType.Int).Value = CInt(.Options)
          cmd.Parameters.Add("@UsePdfUa", SqlDbType.Bit).Value = .UsePdfUa

          ' Declares a ReturnValue parameter so the procedure's RETURN value, the shipment id, can
          ' be read after execution.
          cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        cmd.CommandType = CommandType.StoredProcedure

        cn.Open()
        cmd.ExecuteNonQuery()

        ' Read only after ExecuteNonQuery, because return values are filled in when the command
        ' completes.
        shipmentId = CType(cmd.Parameters("@ReturnId").Value, Integer)

        ' The audit log is written inside the Try after the row is saved, so a logging failure is
        ' rethrown wrapped even though the shipment row is already stored.
        DigitalPost.Log.Save(Me.DatabaseProvider, DigitalPost.Log.ObjectTypeEnum.Shipment, shipmentId, logAction)

      Catch ex As Exception
        ' Any failure is rethrown wrapped, so on error the caller gets an exception rather than a
        ' 0 id.
        Throw New Exception("DataBase provider DigitalPostShipment.Save", ex)
      Finally
        cn.Close()
      End Try

      Return shipmentId

    End Function

    ''' <summary>
    ''' Loads the message counters for one shipment and returns them serialized as a string.
    ''' </summary>
    Public Overrides Function LoadSummary(ByVal shipmentId As Integer) As String

      ' Starts as Nothing and is filled only when the procedure returns a row.
      Dim __objectData As Shipment.Summary = Nothing

      Dim dataReader As DigitalPostShipment_LoadSummary = Nothing
      Try
        ' The helper opens the connection and returns a reader that owns it; the wrapper gives
        ' named access to its columns.
        dataReader = New DigitalPostShipment_LoadSummary(DigitalPostShipment_LoadSummary_DR(shipmentId))

        ' Only the first row is read; any further rows are ignored.
        If dataReader.Read Then
          FillProperties(__objectData, dataReader)
        End If
      Finally
        If dataReader IsNot Nothing Then
          ' Closing the wrapper in Finally closes the reader, which releases the connection opened
          ' by the helper.
          dataReader.Close()
        End If
      End Try
      Return __objectData.Serialize()

    End Function

    ''' <summary>
    ''' Opens a connection and returns a reader for the summary procedure; the caller must close the
    ''' reader to release the connection.
    ''' </summary>
    Private Function DigitalPostShipment_LoadSummary_DR(ByVal shipmentId As Integer) As SqlDataReader

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("DigitalPostShipment_LoadSummary", cn)

      cmd.Parameters.Add("@Id", SqlDbType.Int).Value = shipmentId

      cmd.CommandType = CommandType.StoredProcedure

      ' The connection is opened before the Try, so a failed open throws straight to the caller
      ' with nothing left open.
      cn.Open()

      Try
        ' CloseConnection ties the connection's lifetime to the reader, which is how ownership
        ' passes to the caller.
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        ' If the command fails, no reader exists to close the connection, so it is closed here and
        ' the original exception is rethrown unchanged.
        cn.Close()
        Throw
      End Try

    End Function

    ''' <summary>
    ''' ByRef lets the assignments reach the caller's variable even if Summary is a value type,
    ''' where ByVal would fill only a copy.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As Shipment.Summary, ByVal dr As DigitalPostShipment_LoadSummary)
      With dr
        objectData.PreparedMessages = .PreparedMessages
        objectData.SentMessages = .SentMessages
        objectData.FailedMessages = .FailedMessages
        objectData.BusinessReceiptsReceived = .BusinessReceiptsReceived
      End With
    End Sub




    ''' <summary>
    ''' Returns every shipment the status procedure yields as a list, which is empty when no rows
    ''' match.
    ''' </summary>
    Public Overrides Function LoadByStatus(ByVal status As Shipment.StatusEnum) As GartaNiaObjectList(Of Shipment)

      Dim __List As New GartaNiaObjectList(Of Shipment)

      Dim dataReader As DigitalPostShipment_LoadByStatus = Nothing
      Try
        ' Uses the status wrapper, whose column set differs from the one used by the id, document
        ' and search loaders.
        dataReader = New DigitalPostShipment_LoadByStatus(DigitalPostShipment_LoadByStatus_DR(status))

        While dataReader.Read
          ' List loaders construct shipments with New, while the single-row loaders use
          ' Shipment.Create.
          Dim __object As New Shipment(Me.DatabaseProvider)
          FillProperties(__object, dataReader)
          __List.Add(__object)
        End While
      Finally
        If dataReader IsNot Nothing Then
          dataReader.Close()
        End If
      End Try
      Return __List

    End Function

    ''' <summary>
    ''' Opens a connection and returns a reader that owns it via CloseConnection; the caller must
    ''' close the reader.
    ''' </summary>
    Private Function DigitalPostShipment_LoadByStatus_DR(ByVal status As Shipment.StatusEnum) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)

      Dim cmd As New SqlCommand("DigitalPostShipment_LoadByStatus", cn)

      ' The enum is stored in a TinyInt parameter, matching how Save writes Status.
      cmd.Parameters.Add("@Status", SqlDbType.TinyInt).Value = status
      cmd.CommandType = CommandType.StoredProcedure

      cn.Open()

      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Fills the shipment from a status row; DocumentTitle, HasAttachments and UsePdfUa are not set
    ''' here, so they keep the values Shipment starts with.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As Shipment, ByVal dr As DigitalPostShipment_LoadByStatus)

      With dr
        objectData.Id = .Id
        objectData.DocumentId = .DocumentId
        objectData.Created = .Created
        objectData.CreatedBy = .CreatedBy
        objectData.Status = .Status
        objectData.ShipmentType = .ShipmentType
        objectData.DocumentStatusIdOnFinished = .DocumentStatusIdOnFinished
        objectData.SenderSystemId = .SenderSystemId
        objectData.MessageTitle = .MessageTitle
        objectData.AcceptAnswer = .AcceptAnswer
        ' The stored integer is cast back to SendToGuardiansOption, mirroring the SmallInt written
        ' by Save.
        objectData.SendToCCRecipientMode = CType(.SendToCCRecipient, Shipment.SendToGuardiansOption)
        objectData.ArchiveDocuments = .ArchiveDocuments
        ' The wrapper's AddressListId reads the ContactListId column, so this restores
        ' ContactListId as saved.
        objectData.ContactListId = .AddressListId
        objectData.CaseMappingId = .CaseMappingId
        objectData.DocumentRegistrationId = .DocumentRegistrationId
        objectData.FolderName = .FolderName
        objectData.DeliverOn = .DeliverOn
        objectData.DistributionOutputAction = .DistributionOutputAction
        objectData.DocumentVersionId = .DocumentVersionId
        objectData.CommonReportId = .CommonReportId
        objectData.PrintedReportId = .PrintedReportId
        objectData.ErrorReportId = .ErrorReportId
        objectData.LastError = .LastError
        objectData.Options = .Options
      End With

    End Sub


    ''' <summary>
    ''' Runs the search procedure with the query's filters and returns all matching shipments as a
    ''' list.
    ''' </summary>
    Public Overrides Function LoadBySearchQuery(ByVal searchQuery As GartaNia.Fundamentals.Model.DigitalPost.SearchQuery) As GartaNiaObjectList(Of Shipment)

      Dim __List As New GartaNiaObjectList(Of Shipment)

      Dim dataReader As DigitalPostShipment_Load = Nothing
      Try
        ' Shares the full Load wrapper with LoadById and LoadByDocumentId, so the search procedure
        ' must return the same columns as those.
        dataReader = New DigitalPostShipment_Load(DigitalPostShipment_LoadBySearchQuery_DR(searchQuery))

        While dataReader.Read
          Dim __object As New Shipment(Me.DatabaseProvider)
          FillProperties(__object, dataReader)
          __List.Add(__object)
        End While
      Finally
        If dataReader IsNot Nothing Then
          dataReader.Close()
        End If
      End Try
      Return __List

    End Function

    ''' <summary>
    ''' Builds the search command from the query and the provider's user, then returns a reader that
    ''' owns the connection.
    ''' </summary>
    Private Function DigitalPostShipment_LoadBySearchQuery_DR(ByVal searchQuery As GartaNia.Fundamentals.Model.DigitalPost.SearchQuery) As SqlDataReader

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("DigitalPostShipment_LoadBySearchQuery", cn)

      ' All four date bounds are converted with CorrectDateToDBDate before being sent.
      cmd.Parameters.Add("@StartedDateFrom", SqlDbType.DateTime).Value = GartaNia.Fundamentals.General.CorrectDateToDBDate(searchQuery.StartedDateFrom)
      cmd.Parameters.Add("@StartedDateTo", SqlDbType.DateTime).Value = GartaNia.Fundamentals.General.CorrectDateToDBDate(searchQuery.StartedDateTo)
      cmd.Parameters.Add("@DeliveryDateFrom", SqlDbType.DateTime).Value = GartaNia.Fundamentals.General.CorrectDateToDBDate(searchQuery.DeliveryDateFrom)
      cmd.Parameters.Add("@DeliveryDateTo", SqlDbType.DateTime).Value = GartaNia.Fundamentals.General.CorrectDateToDBDate(searchQuery.DeliveryDateTo)
      ' The creator filter is sent as one text list of up to 500 characters rather than as
      ' separate parameters.
      cmd.Parameters.Add("@CreatedByUserIdList", SqlDbType.NVarChar, 500).Value = searchQuery.SearchUserIdList
      ' The current user comes from the provider, not the query, so the same query can give
      ' different results per user.
      cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      cmd.Parameters.Add("@ShipmentStatusId", SqlDbType.Int).Value = searchQuery.ShipmentStatusId


      cmd.CommandType = CommandType.StoredProcedure


      cn.Open()

      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)

    End Function

    ''' <summary>
    ''' Fills every property the full Load wrapper exposes, including DocumentTitle, HasAttachments
    ''' and UsePdfUa, which the status loader leaves out.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As Shipment, ByVal dr As DigitalPostShipment_Load)

      With dr
        objectData.Id = .Id
        objectData.DocumentId = .DocumentId
        objectData.DocumentTitle = .DocumentTitle
        objectData.Created = .Created
        objectData.CreatedBy = .CreatedBy
        objectData.Status = .Status
        objectData.ShipmentType = .ShipmentType
        objectData.DocumentStatusIdOnFinished = .DocumentStatusIdOnFinished
        objectData.SenderSystemId = .SenderSystemId
        objectData.MessageTitle = .MessageTitle
        objectData.AcceptAnswer = .AcceptAnswer
        ' The stored integer is cast back to SendToGuardiansOption, matching the SmallInt Save
        ' writes.
        objectData.SendToCCRecipientMode = CType(.SendToCCRecipient, Shipment.SendToGuardiansOption)
        objectData.ArchiveDocuments = .ArchiveDocuments
        ' The ContactListId column is read through the wrapper's AddressListId property.
        objectData.ContactListId = .AddressListId
        objectData.CaseMappingId = .CaseMappingId
        objectData.DocumentRegistrationId = .DocumentRegistrationId
        objectData.FolderName = .FolderName
        objectData.DeliverOn = .DeliverOn
        objectData.DistributionOutputAction = .DistributionOutputAction
        objectData.DocumentVersionId = .DocumentVersionId
        objectData.CommonReportId = .CommonReportId
        objectData.PrintedReportId = .PrintedReportId
        objectData.ErrorReportId = .ErrorReportId
        objectData.LastError = .LastError
        objectData.HasAttachments = .HasAttachments
        objectData.Options = .Options
        objectData.UsePdfUa = .UsePdfUa
      End With

    End Sub

    ''' <summary>
    ''' Returns the shipment with this id, or Nothing when the procedure returns no row.
    ''' </summary>
    Public Overrides Function LoadById(ByVal id As Integer) As Shipment

      Dim __object As Shipment = Nothing

      Dim dataReader As DigitalPostShipment_Load = Nothing
      Try
        dataReader = New DigitalPostShipment_Load(DigitalPostShipment_LoadById_DR(id))

        ' Only the first row is used; a shipment object is created only when a row exists, so the
        ' caller must check for Nothing.
        If dataReader.Read Then
          __object = Shipment.Create(Me.DatabaseProvider)
          FillProperties(__object, dataReader)
        End If
      Finally
        If dataReader IsNot Nothing Then
          dataReader.Close()
        End If
      End Try
      Return __object

    End Function

    ''' <summary>
    ''' Returns the first shipment the procedure returns for the document and options, or Nothing
    ''' when there is none.
    ''' </summary>
    Public Overrides Function LoadByDocumentId(ByVal id As Integer, ByVal options As Shipment.OptionsEnum) As Shipment

      Dim __object As Shipment = Nothing

      Dim dataReader As DigitalPostShipment_Load = Nothing
      Try
        ' The options are passed on to the procedure, which decides which shipment of the document
        ' is returned.
        dataReader = New DigitalPostShipment_Load(DigitalPostShipment_LoadByDocumentId_DR(id, options))

        If dataReader.Read Then
          __object = Shipment.Create(Me.DatabaseProvider)
          FillProperties(__object, dataReader)
        End If
      Finally
        If dataReader IsNot Nothing Then
          dataReader.Close()
        End If
      End Try
      Return __object

    End Function


    ''' <summary>
    ''' Opens a connection and returns a reader for one shipment id; closing the reader releases the
    ''' connection.
    ''' </summary>
    Private Function DigitalPostShipment_LoadById_DR(ByVal id As Integer) As SqlDataReader

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("DigitalPostShipment_LoadById", cn)

      cmd.Parameters.Add("@Id", SqlDbType.Int).Value = id


      cmd.CommandType = CommandType.StoredProcedure


      cn.Open()

      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)

    End Function

    ''' <summary>
    ''' Opens a connection and returns a reader for a document's shipment; closing the reader
    ''' releases the connection.
    ''' </summary>
    Private Function DigitalPostShipment_LoadByDocumentId_DR(ByVal documentId As Integer, ByVal options As Shipment.OptionsEnum) As SqlDataReader

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("DigitalPostShipment_LoadByDocumentId", cn)

      cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
      ' The options enum is sent as its Integer value.
      cmd.Parameters.Add("@Options", SqlDbType.Int).Value = CInt(options)

      cmd.CommandType = CommandType.StoredProcedure


      cn.Open()

      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)

    End Function

    ''' <summary>
    ''' Maps the four counter columns of the summary procedure to positions and reads them as
    ''' integers through the base class getters.
    ''' </summary>
    Private Class DigitalPostShipment_LoadSummary
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Each field holds a column position, not a counter value; the properties read the current
      ''' row at that position.
      ''' </summary>
      Private _PreparedMessages As Integer
      Private _SentMessages As Integer
      Private _FailedMessages As Integer
      Private _BusinessReceiptsReceived As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' GetOrdinal on SqlDataReader throws when a column name is absent, so the procedure must
      ''' return all four names.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()

        _PreparedMessages = SQLDataReader.GetOrdinal("PreparedMessages")
        _SentMessages = SQLDataReader.GetOrdinal("SentMessages")
        _FailedMessages = SQLDataReader.GetOrdinal("FailedMessages")
        _BusinessReceiptsReceived = SQLDataReader.GetOrdinal("BusinessReceiptsReceived")

      End Sub

      ''' <summary>
      ''' Reads the current row's value at the stored position through the base GetInteger.
      ''' </summary>
      Public ReadOnly Property PreparedMessages As Integer
        Get
          Return GetInteger(_PreparedMessages)
        End Get
      End Property

      Public ReadOnly Property SentMessages As Integer
        Get
          Return GetInteger(_SentMessages)
        End Get
      End Property

      Public ReadOnly Property FailedMessages As Integer
        Get
          Return GetInteger(_FailedMessages)
        End Get
      End Property

      Public ReadOnly Property BusinessReceiptsReceived As Integer
        Get
          Return GetInteger(_BusinessReceiptsReceived)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Maps the status procedure's columns to positions; every column named below must be in the
    ''' result set, even ones no FillProperties reads.
    ''' </summary>
    Private Class DigitalPostShipment_LoadByStatus
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Each field is a column position in the result set, filled by GetOrdinal and then passed to
      ''' the base getters.
      ''' </summary>
      Private _Id As Integer
      Private _DocumentId As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _Status As Integer
      Private _ShipmentType As Integer
      Private _DocumentStatusIdOnFinished As Integer
      Private _SenderSystemId As Integer
      Private _MessageTitle As Integer
      Private _AcceptAnswer As Integer
      Private _SendToCCRecipient As Integer
      Private _ArchiveDocuments As Integer
      Private _AddressListId As Integer
      Private _CaseMappingId As Integer
      Private _DocumentRegistrationId As Integer
      Private _FolderName As Integer
      Private _DeliverOn As Integer
      Private _DistributionOutputAction As Integer
      Private _DocumentVersionId As Integer
      Private _AttachmentVersionIds As Integer
      Private _AttachmentPDFVersionIds As Integer
      Private _AttachmentDocumentIds As Integer
      Private _AttachmentPDFDocumentIds As Integer
      Private _CommonReportId As Integer
      Private _ErrorReportId As Integer
      Private _PrintedReportId As Integer
      Private _LastError As Integer
      Private _Options As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves each column name to its position; a name missing from the procedure's result set
      ''' makes SqlDataReader.GetOrdinal throw.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()

        _Id = SQLDataReader.GetOrdinal("Id")
        _DocumentId = SQLDataReader.GetOrdinal("DocumentId")
        _Created = SQLDataReader.GetOrdinal("Created")
        _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
        _Status = SQLDataReader.GetOrdinal("Status")
        _ShipmentType = SQLDataReader.GetOrdinal("ShipmentType")
        _DocumentStatusIdOnFinished = SQLDataReader.GetOrdinal("DocumentStatusIdOnFinished")
        _SenderSystemId = SQLDataReader.GetOrdinal("SenderSystemId")
        _MessageTitle = SQLDataReader.GetOrdinal("MessageTitle")
        _AcceptAnswer = SQLDataReader.GetOrdinal("AcceptAnswer")
        _SendToCCRecipient = SQLDataReader.GetOrdinal("SendToCCRecipient")
        _ArchiveDocuments = SQLDataReader.GetOrdinal("ArchiveDocuments")
        ' The field named AddressListId holds the position of the ContactListId column.
        _AddressListId = SQLDataReader.GetOrdinal("ContactListId")
        _CaseMappingId = SQLDataReader.GetOrdinal("CaseMappingId")
        _DocumentRegistrationId = SQLDataReader.GetOrdinal("DocumentRegistrationId")
        _FolderName = SQLDataReader.GetOrdinal("FolderName")
        _DeliverOn = SQLDataReader.GetOrdinal("DeliverOn")
        _DistributionOutputAction = SQLDataReader.GetOrdinal("DistributionOutputAction")
        _DocumentVersionId = SQLDataReader.GetOrdinal("DocumentVersionId")
        ' The four attachment id columns are read as strings, and none of the FillProperties
        ' overloads copies them into a shipment.
        _AttachmentVersionIds = SQLDataReader.GetOrdinal("AttachmentVersionIds")
        _AttachmentPDFVersionIds = SQLDataReader.GetOrdinal("AttachmentPDFVersionIds")
        _AttachmentDocumentIds = SQLDataReader.GetOrdinal("AttachmentDocumentIds")
        _AttachmentPDFDocumentIds = SQLDataReader.GetOrdinal("AttachmentPDFDocumentIds")
        _CommonReportId = SQLDataReader.GetOrdinal("CommonReportId")
        _PrintedReportId = SQLDataReader.GetOrdinal("PrintedReportId")
        _ErrorReportId = SQLDataReader.GetOrdinal("ErrorReportId")
        _LastError = SQLDataReader.GetOrdinal("LastError")
        _Options = SQLDataReader.GetOrdinal("Options")

      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property DocumentId As Integer
        Get
          Return GetInteger(_DocumentId)
        End Get
      End Property

      Public ReadOnly Property Created As DateTime
        Get
          Return GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GetInteger(_CreatedBy)
        End Get
      End Property

      ''' <summary>
      ''' The stored integer is cast to StatusEnum without a range check, so an unknown value passes
      ''' through as that number.
      ''' </summary>
      Public ReadOnly Property Status As Shipment.StatusEnum
        Get
          Return CType(GetInteger(_Status), Shipment.StatusEnum)
        End Get
      End Property

      Public ReadOnly Property ShipmentType As Shipment.ShipmentTypeEnum
        Get
          Return CType(GetInteger(_ShipmentType), Shipment.ShipmentTypeEnum)
        End Get
      End Property

      Public ReadOnly Property DocumentStatusIdOnFinished As Integer
        Get
          Return GetInteger(_DocumentStatusIdOnFinished)
        End Get
      End Property

      Public ReadOnly Property SenderSystemId As Integer
        Get
          Return GetInteger(_SenderSystemId)
        End Get
      End Property

      Public ReadOnly Property MessageTitle As String
        Get
          Return GetString(_MessageTitle)
        End Get
      End Property

      Public ReadOnly Property AcceptAnswer As Boolean
        Get
          Return GetBoolean(_AcceptAnswer)
        End Get
      End Property

      Public ReadOnly Property SendToCCRecipient As Integer
        Get
          Return GetInteger(_SendToCCRecipient)
        End Get
      End Property

      Public ReadOnly Property ArchiveDocuments As Boolean
        Get
          Return GetBoolean(_ArchiveDocuments)
        End Get
      End Property

      Public ReadOnly Property AddressListId As Integer
        Get
          Return GetInteger(_AddressListId)
        End Get
      End Property

      Public ReadOnly Property CaseMappingId As Integer
        Get
          Return GetInteger(_CaseMappingId)
        End Get
      End Property

      Public ReadOnly Property DocumentRegistrationId As Integer
        Get
          Return GetInteger(_DocumentRegistrationId)
        End Get
      End Property

      Public ReadOnly Property FolderName As String
        Get
          Return GetString(_FolderName)
        End Get
      End Property

      Public ReadOnly Property DeliverOn As DateTime
        Get
          Return GetDateTime(_DeliverOn)
        End Get
      End Property

      Public ReadOnly Property DistributionOutputAction As Shipment.DistributionOutputActionEnum
        Get
          Return CType(GetInteger(_DistributionOutputAction), Shipment.DistributionOutputActionEnum)
        End Get
      End Property

      Public ReadOnly Property DocumentVersionId As Integer
        Get
          Return GetInteger(_DocumentVersionId)
        End Get
      End Property

      Public ReadOnly Property AttachmentVersionIds As String
        Get
          Return GetString(_AttachmentVersionIds)
        End Get
      End Property

      Public ReadOnly Property AttachmentPDFVersionIds As String
        Get
          Return GetString(_AttachmentPDFVersionIds)
        End Get
      End Property

      Public ReadOnly Property AttachmentDocumentIds As String
        Get
          Return GetString(_AttachmentDocumentIds)
        End Get
      End Property

      Public ReadOnly Property AttachmentPDFDocumentIds As String
        Get
          Return GetString(_AttachmentPDFDocumentIds)
        End Get
      End Property

      Public ReadOnly Property CommonReportId As Integer
        Get
          Return GetInteger(_CommonReportId)
        End Get
      End Property

      Public ReadOnly Property PrintedReportId As Integer
        Get
          Return GetInteger(_PrintedReportId)
        End Get
      End Property

      Public ReadOnly Property ErrorReportId As Integer
        Get
          Return GetInteger(_ErrorReportId)
        End Get
      End Property

      Public ReadOnly Property LastError As String
        Get
          Return GetString(_LastError)
        End Get
      End Property

      Public ReadOnly Property Options As Shipment.OptionsEnum
        Get
          Return CType(GetInteger(_Options), Shipment.OptionsEnum)
        End Get
      End Property

    End Class


    ''' <summary>
    ''' Maps the columns shared by the id, document and search procedures; it adds DocumentTitle,
    ''' HasAttachments and UsePdfUa to the status set.
    ''' </summary>
    Private Class DigitalPostShipment_Load
      Inherits Provider.StoredProcedureWrapperBase

      Private _Id As Integer
      Private _DocumentId As Integer
      Private _DocumentTitle As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _Status As Integer
      Private _ShipmentType As Integer
      Private _DocumentStatusIdOnFinished As Integer
      Private _SenderSystemId As Integer
      Private _MessageTitle As Integer
      Private _AcceptAnswer As Integer
      Private _SendToCCRecipient As Integer
      Private _ArchiveDocuments As Integer
      Private _AddressListId As Integer
      Private _CaseMappingId As Integer
      Private _DocumentRegistrationId As Integer
      Private _FolderName As Integer
      Private _DeliverOn As Integer
      Private _DistributionOutputAction As Integer
      Private _DocumentVersionId As Integer
      Private _AttachmentVersionIds As Integer
      Private _AttachmentPDFVersionIds As Integer
      Private _AttachmentDocumentIds As Integer
      Private _AttachmentPDFDocumentIds As Integer
      Private _CommonReportId As Integer
      Private _ErrorReportId As Integer
      Private _PrintedReportId As Integer
      Private _LastError As Integer
      ''' <summary>
      ''' HasAttachments and UsePdfUa are read as booleans through GetBoolean like the other bit
      ''' columns.
      ''' </summary>
      Private _HasAttachments As Integer
      Private _Options As Integer
      Private _UsePdfUa As Integer


      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Every name below must be returned by all three procedures that use this wrapper, since a
      ''' missing column makes GetOrdinal throw.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()

        _Id = SQLDataReader.GetOrdinal("Id")
        _DocumentId = SQLDataReader.GetOrdinal("DocumentId")
        _DocumentTitle = SQLDataReader.GetOrdinal("DocumentTitle")
        _Created = SQLDataReader.GetOrdinal("Created")
        _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
        _Status = SQLDataReader.GetOrdinal("Status")
        _ShipmentType = SQLDataReader.GetOrdinal("ShipmentType")
        _DocumentStatusIdOnFinished = SQLDataReader.GetOrdinal("DocumentStatusIdOnFinished")
        _SenderSystemId = SQLDataReader.GetOrdinal("SenderSystemId")
        _MessageTitle = SQLDataReader.GetOrdinal("MessageTitle")
        _AcceptAnswer = SQLDataReader.GetOrdinal("AcceptAnswer")
        _SendToCCRecipient = SQLDataReader.GetOrdinal("SendToCCRecipient")
        _ArchiveDocuments = SQLDataReader.GetOrdinal("ArchiveDocuments")
        ' As in the status wrapper, AddressListId holds the position of the ContactListId column.
        _AddressListId = SQLDataReader.GetOrdinal("ContactListId")
        _CaseMappingId = SQLDataReader.GetOrdinal("CaseMappingId")
        _DocumentRegistrationId = SQLDataReader.GetOrdinal("DocumentRegistrationId")
        _FolderName = SQLDataReader.GetOrdinal("FolderName")
        _DeliverOn = SQLDataReader.GetOrdinal("DeliverOn")
        _DistributionOutputAction = SQLDataReader.GetOrdinal("DistributionOutputAction")
        _DocumentVersionId = SQLDataReader.GetOrdinal("DocumentVersionId")
        _AttachmentVersionIds = SQLDataReader.GetOrdinal("AttachmentVersionIds")
        _AttachmentPDFVersionIds = SQLDataReader.GetOrdinal("AttachmentPDFVersionIds")
        _AttachmentDocumentIds = SQLDataReader.GetOrdinal("AttachmentDocumentIds")
        _AttachmentPDFDocumentIds = SQLDataReader.GetOrdinal("AttachmentPDFDocumentIds")
        _CommonReportId = SQLDataReader.GetOrdinal("CommonReportId")
        _PrintedReportId = SQLDataReader.GetOrdinal("PrintedReportId")
        _ErrorReportId = SQLDataReader.GetOrdinal("ErrorReportId")
        _LastError = SQLDataReader.GetOrdinal("LastError")
        _HasAttachments = SQLDataReader.GetOrdinal("HasAttachments")
        _Options = SQLDataReader.GetOrdinal("Options")
        _UsePdfUa = SQLDataReader.GetOrdinal("UsePdfUa")

      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property DocumentId As Integer
        Get
          Return GetInteger(_DocumentId)
        End Get
      End Property

      Public ReadOnly Property DocumentTitle As String
        Get
          Return GetString(_DocumentTitle)
        End Get
      End Property

      Public ReadOnly Property Created As DateTime
        Get
          Return GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property Status As Shipment.StatusEnum
        Get
          Return CType(GetInteger(_Status), Shipment.StatusEnum)
        End Get
      End Property

      Public ReadOnly Property ShipmentType As Shipment.ShipmentTypeEnum
        Get
          Return CType(GetInteger(_ShipmentType), Shipment.ShipmentTypeEnum)
        End Get
      End Property

      Public ReadOnly Property DocumentStatusIdOnFinished As Integer
        Get
          Return GetInteger(_DocumentStatusIdOnFinished)
        End Get
      End Property

      Public ReadOnly Property SenderSystemId As Integer
        Get
          Return GetInteger(_SenderSystemId)
        End Get
      End Property

      Public ReadOnly Property MessageTitle As String
        Get
          Return GetString(_MessageTitle)
        End Get
      End Property

      Public ReadOnly Property AcceptAnswer As Boolean
        Get
          Return GetBoolean(_AcceptAnswer)
        End Get
      End Property

      Public ReadOnly Property SendToCCRecipient As Integer
        Get
          Return GetInteger(_SendToCCRecipient)
        End Get
      End Property

      Public ReadOnly Property ArchiveDocuments As Boolean
        Get
          Return GetBoolean(_ArchiveDocuments)
        End Get
      End Property

      Public ReadOnly Property AddressListId As Integer
        Get
          Return GetInteger(_AddressListId)
        End Get
      End Property

      Public ReadOnly Property CaseMappingId As Integer
        Get
          Return GetInteger(_CaseMappingId)
        End Get
      End Property

      Public ReadOnly Property DocumentRegistrationId As Integer
        Get
          Return GetInteger(_DocumentRegistrationId)
        End Get
      End Property

      Public ReadOnly Property FolderName As String
        Get
          Return GetString(_FolderName)
        End Get
      End Property

      Public ReadOnly Property DeliverOn As DateTime
        Get
          Return GetDateTime(_DeliverOn)
        End Get
      End Property

      Public ReadOnly Property DistributionOutputAction As Shipment.DistributionOutputActionEnum
        Get
          Return CType(GetInteger(_DistributionOutputAction), Shipment.DistributionOutputActionEnum)
        End Get
      End Property

      Public ReadOnly Property DocumentVersionId As Integer
        Get
          Return GetInteger(_DocumentVersionId)
        End Get
      End Property

      Public ReadOnly Property AttachmentVersionIds As String
        Get
          Return GetString(_AttachmentVersionIds)
        End Get
      End Property

      Public ReadOnly Property AttachmentPDFVersionIds As String
        Get
          Return GetString(_AttachmentPDFVersionIds)
        End Get
      End Property

      Public ReadOnly Property AttachmentDocumentIds As String
        Get
          Return GetString(_AttachmentDocumentIds)
        End Get
      End Property

      Public ReadOnly Property AttachmentPDFDocumentIds As String
        Get
          Return GetString(_AttachmentPDFDocumentIds)
        End Get
      End Property

      Public ReadOnly Property CommonReportId As Integer
        Get
          Return GetInteger(_CommonReportId)
        End Get
      End Property

      Public ReadOnly Property PrintedReportId As Integer
        Get
          Return GetInteger(_PrintedReportId)
        End Get
      End Property

      Public ReadOnly Property ErrorReportId As Integer
        Get
          Return GetInteger(_ErrorReportId)
        End Get
      End Property

      Public ReadOnly Property LastError As String
        Get
          Return GetString(_LastError)
        End Get
      End Property

      ''' <summary>
      ''' Read from a column the procedure returns; Save sends no matching parameter, so the value
      ''' comes from the server.
      ''' </summary>
      Public ReadOnly Property HasAttachments As Boolean
        Get
          Return GetBoolean(_HasAttachments)
        End Get
      End Property

      Public ReadOnly Property Options As Shipment.OptionsEnum
        Get
          Return CType(GetInteger(_Options), Shipment.OptionsEnum)
        End Get
      End Property

      ''' <summary>
      ''' UsePdfUa is written by Save and restored here, and is not read by the status wrapper.
      ''' </summary>
      Public ReadOnly Property UsePdfUa As Boolean
        Get
          Return GetBoolean(_UsePdfUa)
        End Get
      End Property
    End Class

  End Class

End Namespace
