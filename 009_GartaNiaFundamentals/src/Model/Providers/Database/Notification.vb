' Loads, saves, deletes, moves, disables and reassigns notification records in SQL Server through
' stored procedures, and builds notification objects whose concrete class follows the row's Type
' value. Each load that returns notifications runs the same chain: a private _DR helper adds the
' parameters and returns a reader opened with CommandBehavior.CloseConnection, a private
' column-map class wraps that reader and resolves column positions by name, and the FillProperties
' overload matching that wrapper copies the current row onto the object. The fills may also call
' the UserInformation, File, Document and DocumentFlow loaders while the reader is still open.
' Save sends the object to Notification_Save, takes the new id from the procedure's return value,
' and only then stores parts and conversation items against that id.
Imports Microsoft.Data.SqlClient
Imports SigningEnums

Namespace Model.Providers.Database
  ''' <summary>
  ''' SQL Server data access for notifications. Each call opens its own connection from the
  ''' provider's connection string and runs one stored procedure. Nested data such as users, files,
  ''' documents, parts, conversations and document flows is loaded through other providers.
  ''' </summary>
  Public Class Notification
    Inherits Model.Providers.Notification

    ''' <summary>
    ''' Hands the provider to the base class. Everything later in this class reads it back through
    ''' Me.Provider or the DatabaseProvider property below, so the provider given here supplies the
    ''' connection string and the user id for every call.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Returns the base class's Provider unchanged. The methods use it and Me.Provider
    ''' interchangeably: for the connection string, for the current user id, and as the argument for
    ''' notification constructors and Create, so both names always mean the same provider object.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
      Get
        Return Me.Provider
      End Get
    End Property

    Public Overrides Function SendEmailReminder(reminderType As Model.Notification.Notification.ReminderEmailType,
                                                notificationId As Integer,
                                                createdById As Integer, assignedToId As Integer,
                                                webServer As String) As Boolean
      Throw New Exception("Not implemented method")
    End Function

    ''' <summary>
    ''' Loads notifications through Notification_LoadAllByType and builds one object per row; an
    ''' empty result gives an empty list.
    ''' </summary>
    Public Overrides Function LoadAllByType(ByVal type As Model.Notification.Notification.NotificationType, ByVal filterType As Model.Notification.Notification.FilterType, ByVal tableId As Enums.TableId, ByVal recordId As Integer) As GartaNiaObjectList(Of Model.Notification.Notification)
      ' Built before the query runs, so a procedure that returns no rows yields this list as it
      ' is, and the caller never gets Nothing from this method.
      Dim result As New GartaNiaObjectList(Of Model.Notification.Notification)
      ' Starts as Nothing so the Finally can tell whether a reader was ever created. If the helper
      ' throws while opening the connection or executing the procedure, dr stays Nothing and there
      ' is no reader to close.
      Dim dr As NotificationLoadAllByType = Nothing
      Dim o As Model.Notification.Notification = Nothing

      Try
        ' This overload filters by the current provider user and passes the string "-1" as the
        ' task list id list. The overload below takes both from the caller.
        dr = New NotificationLoadAllByType(NotificationLoadAllByType_DR(type, filterType, tableId, recordId, Me.Provider.UserId, (-1).ToString()))
        ' Each Read moves to the next row, and the column-map properties read from the current
        ' row, so FillProperties has to finish with one row before the loop calls Read again.
        While dr.Read()
          ' Reset for every row, so a row whose type matches no Case cannot be mistaken for the
          ' previous row's object and added a second time.
          o = Nothing
          ' The concrete class follows the row's type. Task and document-flow rows both become
          ' TaskNotification and keep their own type through the constructor argument.
          Select Case dr.Type
            Case Model.Notification.Notification.NotificationType.GeneralNotification
              o = New Model.Notification.GeneralNotification(Me.DatabaseProvider)
            Case Model.Notification.Notification.NotificationType.SubscriptionNotification
              o = New Model.Notification.SubscriptionNotification(Me.DatabaseProvider)
            Case Model.Notification.Notification.NotificationType.TaskNotification, Model.Notification.Notification.NotificationType.DocumentFlowNotification
              ' dr.Type is an Integer that is handed on as the type argument, so a document-flow
              ' row still produces a TaskNotification while later code can tell it apart from a
              ' plain task.
              o = New Model.Notification.TaskNotification(Me.DatabaseProvider, dr.Type)
          End Select
          ' Any other type value, for example an InvoiceApprovalNotification row, ends the whole
          ' load with this exception. Rows already added are lost with the list, because the
          ' Return is never reached, while the Finally still closes the reader.
          If o Is Nothing Then Throw New Exception("Unknown type")
          ' Resolves to the NotificationLoadAllByType overload of FillProperties, chosen at
          ' compile time from the declared type of dr, so the fields set are those that
          ' procedure's column map provides.
          FillProperties(o, dr)
          result.Add(o)
        End While
      Finally
        ' Closing the reader also closes its connection because the helper used
        ' CommandBehavior.CloseConnection. This runs after a normal end of the loop, after the
        ' Unknown type exception and after any failure inside FillProperties.
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return result
    End Function

    ''' <summary>
    ''' Same as the overload above, but with the user id and task list id list chosen by the caller.
    ''' </summary>
    Public Overrides Function LoadAllByType(ByVal type As Model.Notification.Notification.NotificationType, ByVal filterType As Model.Notification.Notification.FilterType, ByVal tableId As Enums.TableId, ByVal recordId As Integer, ByVal userId As Integer, ByVal taskListIdList As String) As GartaNiaObjectList(Of Model.Notification.Notification)
      Dim result As New GartaNiaObjectList(Of Model.Notification.Notification)
      Dim dr As NotificationLoadAllByType = Nothing
      Dim o As Model.Notification.Notification = Nothing

      Try
        ' userId and taskListIdList go to the procedure unchanged; passing Me.Provider.UserId and
        ' the string "-1" gives the same query that the shorter overload sends.
        dr = New NotificationLoadAllByType(NotificationLoadAllByType_DR(type, filterType, tableId, recordId, userId, taskListIdList))
        While dr.Read()
          o = Nothing
          Select Case dr.Type
            Case Model.Notification.Notification.NotificationType.GeneralNotification
              o = New Model.Notification.GeneralNotification(Me.DatabaseProvider)
            Case Model.Notification.Notification.NotificationType.SubscriptionNotification
              o = New Model.Notification.SubscriptionNotification(Me.DatabaseProvider)
            Case Model.Notification.Notification.NotificationType.TaskNotification, Model.Notification.Notification.NotificationType.DocumentFlowNotification
              ' Same type-to-class mapping as the overload above; when a type is added to one
              ' Select, this one needs the same Case or rows of that type stop the load with
              ' Unknown type.
              o = New Model.Notification.TaskNotification(Me.DatabaseProvider, dr.Type)
          End Select
          ' An unmapped type aborts the load here as well, and the Finally below still releases
          ' the reader and its connection.
          If o Is Nothing Then Throw New Exception("Unknown type")
          FillProperties(o, dr)
          result.Add(o)
        End While
      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return result
    End Function

    ''' <summary>
    ''' Finds the task for one workflow instance, event number and assignee. Only the first row is
    ''' read, and with no match the method returns Nothing.
    ''' </summary>
    Public Overrides Function LoadWorkflowTask(ByVal workflowInstanceId As Integer, ByVal eventNumber As Integer, ByVal assignedToId As Integer) As Model.Notification.Notification
      Dim result As Model.Notification.Notification = Nothing
      Dim dr As Notification_LoadWorkflowTask = Nothing

      Try
        ' The three lookup values go to Notification_LoadWorkflowTask through the helper, and the
        ' wrapper gives named access to that procedure's columns.
        dr = New Notification_LoadWorkflowTask(Notification_LoadWorkflowTask_DR(workflowInstanceId, eventNumber, assignedToId))
        If dr.Read() Then
          ' The row's Integer type is the only value read before an object exists; Create needs it
          ' to choose the class before any field can be copied.
          Dim type = dr.Type
          ' Create picks the concrete notification class from the row's type, so the cast in
          ' FillProperties depends on it.
          result = GartaNia.Fundamentals.Model.Notification.Notification.Create(Me.DatabaseProvider, type)
          ' Resolves to the workflow-task overload of FillProperties, which reads only the columns
          ' that Notification_LoadWorkflowTask returns and sets no reference fields.
          FillProperties(result, dr)
        End If
      Finally
        ' Releases the reader and, through CloseConnection, the connection opened by
        ' Notification_LoadWorkflowTask_DR, whether or not a row was found.
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return result
    End Function

    ''' <summary>
    ''' Copies a Notification_LoadWorkflowTask row onto the notification. Unlike the other fill
    ''' methods, it sets no file or document reference fields.
    ''' </summary>
    Private Sub FillProperties(ByVal result As Model.Notification.Notification, ByVal dr As Notification_LoadWorkflowTask)
      ' The notification passed in is changed in place and nothing is returned; inside the With
      ' block each leading dot refers to that same object.
      With result
        .NotificationId = dr.NotificationId
        .Subject = dr.Subject
        ' The row's Name column becomes Text, and Save writes Text back as @Name, so the two names
        ' stand for the same stored value in every fill.
        .Text = dr.Name
        .CustomData = dr.CustomData
        ' CreatedById must be assigned before the -2 check below, because that check reads the
        ' property back from the object rather than from the row.
        .CreatedById = dr.CreatedBy
        .Created = dr.Created
        ' The user object is built from both the id and the name in the row. Each fill makes two
        ' such calls per row, one for the creator and one for the last editor.
        .CreatedBy = Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name)
        ' For creator id -2 the display name comes from the loaded user object instead of the row.
        ' The by-id load does the same, while both list loads always take the row's name.
        If .CreatedById = -2 Then
          .CreatedBy_DisplayName = .CreatedBy.DisplayName
        Else
          .CreatedBy_DisplayName = dr.CreatedBy_Name
        End If

        .LastEdited = dr.LastEdited
        .LastEditedById = dr.LastEditedBy
        ' LastEditedBy_Name keeps the row's name as a string, while LastEditedBy below gets an
        ' object built from the same id and name, so both describe the same user.
        .LastEditedBy_Name = dr.LastEditedBy_Name
        .LastEditedBy = Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name)

        ' TaskListId, FormId, EventNumber and WorkflowInstanceId are sent back by Save as
        ' @taskListId, @formId, @eventNumber and @workflowInstanceId, so a loaded object keeps
        ' them across a save.
        .TaskListId = dr.TaskListId
        .FormId = dr.FormId
        .EventNumber = dr.EventNumber
        ' The column is called InstanceId, but it fills WorkflowInstanceId, the same value
        ' LoadWorkflowTask and DisableWorkflowTasks take as their workflowInstanceId argument.
        .WorkflowInstanceId = dr.InstanceId
      End With
      ' The branch follows the Type that Create gave the object; this method never reads the row's
      ' Type column, so the two have to agree for the cast below to succeed.
      Select Case result.Type
        Case Model.Notification.Notification.NotificationType.GeneralNotification
          With DirectCast(result, Model.Notification.GeneralNotification)
            .GeneralNotificationTypeId = dr.GeneralNotificationTypeId
          End With
        ' An empty Case, so invoice approvals get only the common fields above and skip the
        ' TaskNotification cast in Case Else.
        Case Model.Notification.Notification.NotificationType.InvoiceApprovalNotification

        Case Else
          ' Every type other than General and InvoiceApproval lands here and is cast to
          ' TaskNotification. The object Create built for such a type must therefore be a
          ' TaskNotification, or DirectCast throws InvalidCastException.
          With DirectCast(result, Model.Notification.TaskNotification)
            ' Unlike the by-id and list fills, this one sets neither TaskTypeName nor IsPrivate,
            ' because the workflow-task column map has no such columns.
            .TaskTypeId = dr.TaskTypeId
            .DueDate = dr.DueDate
            .StartDate = dr.StartDate
            .Status = dr.Status
            .Priority = dr.Priority
            .Fulfilled = dr.Fulfilled
            .AssignedToId = dr.AssignedTo
            .FinishDate = dr.FinishDate
            ' TotalWork and ActualWork arrive as Double from the column map, while Save sends them
            ' back as SqlDbType.Decimal parameters.
            .TotalWork = dr.TotalWork
            .ActualWork = dr.ActualWork
            .Companies = dr.Companies
            .Kilometers = dr.Kilometers
            .PaymentInformation = dr.PaymentInformation
          End With
      End Select
    End Sub

    Private Function Notification_LoadWorkflowTask_DR(ByVal workflowInstanceId As Integer, ByVal eventNumber As Integer, ByVal assignedToId As Integer) As SqlDataReader
      Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("Notification_LoadWorkflowTask", connection)
      command.Parameters.Add("@WorkflowInstanceId", SqlDbType.Int).Value = workflowInstanceId
      command.Parameters.Add("@EventNumber", SqlDbType.Int).Value = eventNumber
      command.Parameters.Add("@AssignedUserId", SqlDbType.Int).Value = assignedToId
      ' The added parameters reach the procedure as its arguments because CommandType is
      ' StoredProcedure; the name alone would otherwise be sent as a text batch.
      command.CommandType = CommandType.StoredProcedure
      ' Opening here, before ExecuteReader, means a connection failure throws out of this helper,
      ' so the caller's dr is still Nothing and its Finally skips the Close.
      connection.Open()
      ' The connection stays open after this returns. CommandBehavior.CloseConnection closes it
      ' only when the reader is closed, so every caller must close the reader in a Finally block.
      Return command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Returns Nothing when no row matches. Parts are loaded only for TaskNotification, not for
    ''' document flow, and only when isLoadParts is set. Conversations load for any type when
    ''' requested.
    ''' </summary>
    Public Overrides Function LoadById(notificationId As Integer, isLoadParts As Boolean, Optional logAction As Boolean = False, Optional loadConversations As Boolean = False) As Model.Notification.Notification
      Dim object_ As Model.Notification.Notification = Nothing
      Dim dr As NotificationLoadById = Nothing
      Try
        ' Notification_SelectById is queried by id alone; no user id is among the parameters of
        ' this call.
        dr = New NotificationLoadById(NotificationLoadById_DR(notificationId))
        If dr.Read() Then
          ' The row's Integer type is converted to the enum once and used twice: by Create to pick
          ' the class, and below to decide whether parts are loaded.
          Dim type As Model.Notification.Notification.NotificationType = dr.Type
          ' The by-id fill casts Task and DocumentFlow objects to TaskNotification and General
          ' objects to GeneralNotification, so Create has to return those classes for these types
          ' or DirectCast throws.
          object_ = Model.Notification.Notification.Create(Me.DatabaseProvider, type)
          ' The fill may load user information, a File, a Document or a DocumentFlow while this
          ' reader is still open, so the connection stays in use until all of these have returned.
          FillProperties(object_, dr)
          If isLoadParts Then
            If type = Model.Notification.Notification.NotificationType.TaskNotification Then
              ' Keyed by the notification id read from the row and TableId.Notifications; without
              ' isLoadParts the PartList is not touched at all.
              object_.PartList = Me.Provider.Part.LoadByParent(object_.NotificationId, Enums.TableId.Notifications)
            End If
          End If
          If loadConversations Then
            ' Uses the same parent key as the parts. Save stores ConversationItems under that same
            ' notification id and table id, so loaded items go back to the same parent.
            object_.ConversationItems = Me.Provider.ConversationV2.LoadByParent(object_.NotificationId, Enums.TableId.Notifications)
          End If
        End If
      Finally
        ' Runs after the nested part and conversation loads, so the reader's connection is
        ' released only once the whole object has been built.
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return object_
    End Function

    ''' <summary>
    ''' Fills one Notification_SelectById row, including the referenced file or document through
    ''' separate loads.
    ''' </summary>
    Private Sub FillProperties(ByVal result As Model.Notification.Notification, ByVal dr As NotificationLoadById)
      With result
        .NotificationId = dr.NotificationId
        .Subject = dr.Subject
        .Text = dr.Name
        .CustomData = dr.CustomData
        .CreatedById = dr.CreatedBy
        .Created = dr.Created
        ' Same creator handling as the workflow-task fill: the object is built from the row's id
        ' and name, and for id -2 its DisplayName is used instead of the row's name.
        .CreatedBy = Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name)
        If .CreatedById = -2 Then
          .CreatedBy_DisplayName = .CreatedBy.DisplayName
        Else
          .CreatedBy_DisplayName = dr.CreatedBy_Name
        End If

        .LastEdited = dr.LastEdited
        .LastEditedById = dr.LastEditedBy
        .LastEditedBy_Name = dr.LastEditedBy_Name
        .LastEditedBy = Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name)

        .TaskListId = dr.TaskListId
        .FormId = dr.FormId
        .EventNumber = dr.EventNumber
        .WorkflowInstanceId = dr.InstanceId
        ' ReferenceTableId and ReferenceDocumentFileId are assigned only for positive row values,
        ' so a zero leaves whatever the object already held.
        If dr.tableId > 0 Then .ReferenceTableId = dr.tableId
        ' ReferenceId is set here and again in every branch of the Select below, each time to
        ' recordId, so whichever branch runs it ends up equal to the row's recordId.
        .ReferenceId = dr.recordId
        If dr.documentFileId > 0 Then
          .ReferenceDocumentFileId = dr.documentFileId
        End If
        ' Only whether the link string is empty is kept; the link text itself is not stored on the
        ' notification.
        .ReferenceDocumentIsLinked = Not String.IsNullOrEmpty(dr.ReferenceDocumentLink)
        ' Unlike the list fills, this one takes the agenda item id from the row before any
        ' document is loaded.
        .ReferenceAgendaItemId = dr.DocumentAgendaItemId
        ' When the row reports an agenda item, ReferenceDocument is loaded from recordId. The
        ' Documents branch below overwrites it and ReferenceAgendaItemId from its own load.
        If .ReferenceAgendaItemId > 0 Then .ReferenceDocument(False) = Me.Provider.Document.LoadById(dr.recordId, False)
        ' dr.tableId is an Integer compared against Enums.TableId members; 0, and any table other
        ' than Files or Documents, falls to Case Else.
        Select Case dr.tableId
          Case Enums.TableId.Files
            ' A missing file leaves title, number and image as they were; only ReferenceId is set.
            Dim file As Model.File = Me.Provider.File.LoadById(dr.recordId, False)
            If Not file Is Nothing Then
              ' In this fill a found file supplies only title, number and image; its lock, link
              ' and signing values are not copied onto the notification.
              .ReferenceTitle = file.Title
              .ReferenceNumber = file.Number
              .ReferenceImage = file.Image
            End If
            .ReferenceId = dr.recordId
          Case Enums.TableId.Documents
            Dim document As Model.Document = Me.Provider.Document.LoadById(dr.recordId, False)
            If Not document Is Nothing Then
              .ReferenceTitle = document.Title
              .ReferenceNumber = document.Number
              .ReferenceImage = document.Image
              .ReferenceDocumentIsLocked = document.Locked
              .ReferenceLink = document.Link
              .ReferenceLinkType = document.LinkType
              .ReferenceAgendaItemId = document.AgendaItemId
              ' Here ReferenceDocument is set for every found document, whatever its agenda item
              ' id, whereas the by-list fill attaches it only when AgendaItemId is above 0.
              .ReferenceDocument(False) = document
            End If
            .ReferenceId = dr.recordId
          ' Rows not linked to a file or document get an empty title and number, image 0 and
          ' ReferenceCertifiedBySigning -1.
          Case Else
            .ReferenceTitle = ""
            .ReferenceNumber = ""
            .ReferenceImage = 0
            .ReferenceId = dr.recordId
            ' Unlike both list fills, this branch does not reset ReferenceStatus for unreferenced
            ' rows.
            result.ReferenceCertifiedBySigning = -1
        End Select
      End With
      ' Decided by the type Create gave the object, not by a type column read in this method, so
      ' this Select and the cast inside it depend on Create's choice.
      Select Case result.Type
        Case Model.Notification.Notification.NotificationType.GeneralNotification
          With DirectCast(result, Model.Notification.GeneralNotification)
            .GeneralNotificationTypeId = dr.GeneralNotificationTypeId
          End With
        ' Both types are cast to TaskNotification, so an object of either type that is not a
        ' TaskNotification makes DirectCast throw InvalidCastException.
        Case Model.Notification.Notification.NotificationType.TaskNotification, Model.Notification.Notification.NotificationType.DocumentFlowNotification
          With DirectCast(result, Model.Notification.TaskNotification)
            .TaskTypeId = dr.TaskTypeId
            ' TaskTypeName is only read; Save has no @TaskTypeName parameter, so this value is
            ' never written back through this class.
            .TaskTypeName = dr.TaskTypeName
            .DueDate = dr.DueDate
            .StartDate = dr.StartDate
            .Status = dr.Status
            .Priority = dr.Priority
            .Fulfilled = dr.Fulfilled
            .AssignedToId = dr.AssignedTo
            .FinishDate = dr.FinishDate
            .TotalWork = dr.TotalWork
            .ActualWork = dr.ActualWork
            .Companies = dr.Companies
            .Kilometers = dr.Kilometers
            .PaymentInformation = dr.PaymentInformation
            ' Disabled is copied from the row here; Save sends no parameter for it, so disabling
            ' goes through DisableWorkflowTasks instead.
            .Disabled = dr.Disabled
            ' IsPrivate read here is written back by Save as @IsPrivate for task and document-flow
            ' types.
            .IsPrivate = dr.IsPrivate()
            ' Document flows come from a further query per notification.
            If result.Type = Model.Notification.Notification.NotificationType.DocumentFlowNotification Then
              .DocumentFlow = Model.DocumentFlow.LoadByNotificationId(Me.DatabaseProvider, .NotificationId)
            End If
          End With
        ' Empty, so invoice approvals keep only the common and reference fields set above.
        Case Model.Notification.Notification.NotificationType.InvoiceApprovalNotification

      End Select
    End Sub

    Private Function NotificationLoadById_DR(ByVal notificationId As Integer) As SqlDataReader
      Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("Notification_SelectById", connection)
      command.Parameters.Add("@NotificationId", SqlDbType.Int).Value = notificationId
      command.CommandType = CommandType.StoredProcedure
      connection.Open()
      Return command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Fills one Notification_LoadAllByType row. Each row that references a file or document
    ''' triggers its own File or Document load, so a list of 20 such rows makes 20 extra round
    ''' trips.
    ''' </summary>
    Private Sub FillProperties(ByVal result As Model.Notification.Notification, ByVal dr As NotificationLoadAllByType)
      With result
        .NotificationId = dr.NotificationId
        .Subject = dr.Subject
        .Text = dr.Name
        .CustomData = dr.CustomData
        .CreatedById = dr.CreatedBy
        .Created = dr.Created
        .CreatedBy_DisplayName = dr.CreatedBy_Name
        ' In this fill CreatedBy_DisplayName is assigned before the user object is built and is
        ' not revisited afterwards.
        .CreatedBy = Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name)
        .LastEdited = dr.LastEdited
        .LastEditedById = dr.LastEditedBy
        .LastEditedBy_Name = dr.LastEditedBy_Name
        .LastEditedBy = Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
        .TaskListId = dr.TaskListId
        .FormId = dr.FormId
        .EventNumber = dr.EventNumber
        .WorkflowInstanceId = dr.InstanceId
        ' As in the by-id fill, a tableId of 0 or less leaves ReferenceTableId unchanged, and a
        ' documentFileId of 0 or less leaves ReferenceDocumentFileId unchanged.
        If dr.tableId > 0 Then .ReferenceTableId = dr.tableId
        .ReferenceId = dr.recordId
        If dr.documentFileId > 0 Then .ReferenceDocumentFileId = dr.documentFileId
        .ReferenceDocumentIsLinked = Not String.IsNullOrEmpty(dr.ReferenceDocumentLink)
      End With

      ' Runs after the With block, so reference fields set there, such as ReferenceId, can be
      ' replaced by the branch chosen here.
      Select Case dr.tableId
        Case Enums.TableId.Files
          Dim file As Model.File = Me.Provider.File.LoadById(dr.recordId, False)
          If Not file Is Nothing Then
            result.ReferenceTitle = file.Title
            result.ReferenceNumber = file.Number
            result.ReferenceImage = file.Image

            ' ReferenceFileLocked and ReferenceFileHasWebPage come only from a found file; a
            ' document row or a missing file leaves both unchanged.
            result.ReferenceFileLocked = file.Locked
            result.ReferenceFileHasWebPage = file.HasWebPage
          End If
          result.ReferenceId = dr.recordId
        ' In this fill only the Documents branch sets ReferenceCertifiedBySigning from the record;
        ' a found file leaves it unchanged.
        Case Enums.TableId.Documents
          ' A found document here sets lock, link, agenda item id and signing fields, and
          ' ReferenceDocument is attached whatever its agenda item id.
          Dim document As Model.Document = Me.Provider.Document.LoadById(dr.recordId, False)
          If Not document Is Nothing Then
            result.ReferenceTitle = document.Title
            result.ReferenceNumber = document.Number
            result.ReferenceImage = document.Image
            result.ReferenceDocumentIsLocked = document.Locked
            result.ReferenceLink = document.Link
            result.ReferenceLinkType = document.LinkType
            result.ReferenceAgendaItemId = document.AgendaItemId
            result.ReferenceDocument(False) = document
            result.ReferenceCertifiedBySigning = document.CertifiedBySigning()
          End If
          result.ReferenceId = dr.recordId
        ' Unreferenced rows also reset ReferenceStatus to 0 here.
        Case Else
          result.ReferenceTitle = ""
          result.ReferenceNumber = ""
          result.ReferenceImage = 0
          result.ReferenceId = dr.recordId
          result.ReferenceStatus = 0
          ' After this Select, ReferenceCertifiedBySigning holds the value from a found document,
          ' the earlier value for a file or a missing document, or -1 for any other table.
          result.ReferenceCertifiedBySigning = -1
      End Select
      ' The Type here is the one the constructor received from dr.Type in LoadAllByType; this fill
      ' never reads dr.Type itself.
      Select Case result.Type
        Case Model.Notification.Notification.NotificationType.GeneralNotification
          With DirectCast(result, Model.Notification.GeneralNotification)
            .GeneralNotificationTypeId = dr.GeneralNotificationTypeId
          End With
        Case Model.Notification.Notification.NotificationType.TaskNotification, Model.Notification.Notification.NotificationType.DocumentFlowNotification
          With DirectCast(result, Model.Notification.TaskNotification)
            .TaskTypeId = dr.TaskTypeId
            .TaskTypeName = dr.TaskTypeName
            .DueDate = dr.DueDate
            .StartDate = dr.StartDate
            .Status = dr.Status
            .Priority = dr.Priority
            .Fulfilled = dr.Fulfilled
            .AssignedToId = dr.AssignedTo
            .FinishDate = dr.FinishDate
            .TotalWork = dr.TotalWork
            .ActualWork = dr.ActualWork
            .Companies = dr.Companies
            .Kilometers = dr.Kilometers
            .PaymentInformation = dr.PaymentInformation
            ' HasNotes is a column of the two list procedures only, so objects from LoadById or
            ' LoadWorkflowTask keep whatever HasNotes they started with.
            .HasNotes = dr.HasNotes
            .IsPrivate = dr.IsPrivate()
            ' DocumentFlowTypeId is read only in this fill; Save sends it back as
            ' @DocumentFlowTypeId for task and document-flow types.
            .DocumentFlowTypeId = dr.DocumentFlowTypeId

            If result.Type = Model.Notification.Notification.NotificationType.DocumentFlowNotification Then
              ' One DocumentFlow load per document-flow row, so a list with 5 such rows makes 5
              ' loads on top of any File or Document loads.
              .DocumentFlow = Model.DocumentFlow.LoadByNotificationId(Me.DatabaseProvider, .NotificationId)
            End If

            ' Icon ids are copied here only for plain task notifications, whereas the by-list fill
            ' copies them for document-flow rows too.
            If result.Type = Model.Notification.Notification.NotificationType.TaskNotification Then
              .ReferenceFileFileTypeIconId = dr.FileTypeIconId
              .ReferenceFileFileStatusIconId = dr.FileStatusIconId
            End If

          End With
        ' Empty, so invoice approvals get only the common and reference fields.
        Case Model.Notification.Notification.NotificationType.InvoiceApprovalNotification

      End Select
    End Sub

    Public Overrides Function Save(ByVal Notification As Model.Notification.Notification, ByVal discardAnotherUserChanges As Boolean) As Integer
      ' Created before the Try, so the Finally can close the connection whichever step fails,
      ' including building the parameters.
      Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("Notification_Save", connection)
      ' Everything from building parameters to the conversation save runs inside this Try, so a
      ' failure at any step, including one in the part or conversation save after
      ' Notification_Save has run, surfaces as the wrapping Exception from the Catch.
      Try
        With command.Parameters
          ' The current id is sent as it is; for a new object the procedure's return value
          ' replaces it below, and the later checks against 0 depend on that.
          .Add("@NotificationId", SqlDbType.Int).Value = Notification.NotificationId
          .Add("@Subject", SqlDbType.NVarChar, 255).Value = Notification.Subject
          .Add("@Name", SqlDbType.NVarChar, 255).Value = Notification.Text
          ' The enum goes to the procedure as its Integer value; the loads compare that same
          ' number against NotificationType when they read it back.
          .Add("@Type", SqlDbType.Int).Value = Notification.Type
          ' Characters not allowed in XML are stripped before storage, so the stored custom data
          ' can differ from the object's value.
          .Add("@CustomData", SqlDbType.NVarChar).Value = Gartania.StringHelperFunctions.String.RemoveIllegalXMLChars(Notification.CustomData)

          ' Both @CreatedBy and @LastEditedBy are the current provider user, not the CreatedById
          ' or LastEditedById held on the object.
          .Add("@CreatedBy", SqlDbType.Int).Value = Me.Provider.UserId
          ' Non-general notifications send 0, so the parameter is always present.
          If Notification.Type = Model.Notification.Notification.NotificationType.GeneralNotification Then
            ' A General type on an object that is not a GeneralNotification makes this DirectCast
            ' throw InvalidCastException, which the Catch then wraps.
            .Add("@GeneralNotificationTypeId", SqlDbType.Int).Value = DirectCast(Notification, Model.Notification.GeneralNotification).GeneralNotificationTypeId
          Else
            .Add("@GeneralNotificationTypeId", SqlDbType.Int).Value = 0
          End If
          ' The task parameters are sent only for task and document-flow notifications and are
          ' omitted for every other type, so the procedure must give them defaults. A task or
          ' document-flow type on an object that is not a TaskNotification makes DirectCast throw.
          If Notification.Type = Model.Notification.Notification.NotificationType.TaskNotification OrElse Notification.Type = Model.Notification.Notification.NotificationType.DocumentFlowNotification Then
            Dim task As Model.Notification.TaskNotification = DirectCast(Notification, Model.Notification.TaskNotification)
            .Add("@TaskTypeId", SqlDbType.Int).Value = DirectCast(Notification, Model.Notification.TaskNotification).TaskTypeId
            ' DueDate, StartDate and FinishDate go as SqlDbType.DateTime, so each must fall within
            ' SQL Server's datetime range or execution fails; unlike @LastEdited, they are not
            ' checked first.
            .Add("@DueDate", SqlDbType.DateTime).Value = DirectCast(Notification, Model.Notification.TaskNotification).DueDate
            .Add("@StartDate", SqlDbType.DateTime).Value = DirectCast(Notification, Model.Notification.TaskNotification).StartDate
            .Add("@Status ", SqlDbType.Int).Value = DirectCast(Notification, Model.Notification.TaskNotification).Status
            .Add("@Priority", SqlDbType.Int).Value = DirectCast(Notification, Model.Notification.TaskNotification).Priority
            .Add("@Fulfilled", SqlDbType.Int).Value = DirectCast(Notification, Model.Notification.TaskNotification).Fulfilled
            .Add("@AssignedTo", SqlDbType.Int).Value = DirectCast(Notification, Model.Notification.TaskNotification).AssignedToId
            .Add("@FinishDate", SqlDbType.DateTime).Value = DirectCast(Notification, Model.Notification.TaskNotification).FinishDate
            ' TotalWork and ActualWork are sent as Decimal parameters from Double properties, with
            ' no precision or scale set here.
            .Add("@TotalWork", SqlDbType.Decimal).Value = DirectCast(Notification, Model.Notification.TaskNotification).TotalWork
            .Add("@ActualWork", SqlDbType.Decimal).Value = DirectCast(Notification, Model.Notification.TaskNotification).ActualWork
            .Add("@Companies", SqlDbType.NVarChar).Value = DirectCast(Notification, Model.Notification.TaskNotification).Companies
            .Add("@Kilometers", SqlDbType.Int).Value = DirectCast(Notification, Model.Notification.TaskNotification).Kilometers
            .Add("@PaymentInformation", SqlDbType.NVarChar).Value = DirectCast(Notification, Model.Notification.TaskNotification).PaymentInformation
            .Add("@IsPrivate", SqlDbType.Bit).Value = task.IsPrivate
            ' DocumentFlowTypeId is sent for plain task notifications as well as document flows,
            ' whatever value the object holds.
            .Add("@DocumentFlowTypeId", SqlDbType.Int).Value = task.DocumentFlowTypeId
          End If
          ' Goes to the procedure together with @LastEdited below; how concurrent edits by another
          ' user are resolved is decided inside Notification_Save.
          .Add("@DiscardAnotherUserChanges", SqlDbType.Bit).Value = discardAnotherUserChanges
          ' Me.DatabaseProvider.UserId and the Me.Provider.UserId used for @CreatedBy read the
          ' same provider, so both parameters carry the same user.
          .Add("@LastEditedBy", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
          ' @LastEdited is sent only for an existing notification, and only if IsCorrectDBDate
          ' accepts the value; otherwise the parameter is left out.
          If Notification.NotificationId > 0 AndAlso GartaNia.Fundamentals.General.IsCorrectDBDate(Notification.LastEdited) Then
            .Add("@LastEdited", SqlDbType.DateTime).Value = Notification.LastEdited
          End If
          ' These four are sent for every type, matching the four ids each fill reads from its
          ' row.
          .Add("@taskListId", SqlDbType.Int).Value = Notification.TaskListId
          .Add("@formId", SqlDbType.Int).Value = Notification.FormId
          .Add("@eventNumber", SqlDbType.Int).Value = Notification.EventNumber
          .Add("@workflowInstanceId", SqlDbType.Int).Value = Notification.WorkflowInstanceId
          ' Sent only when set, with the parameter sized to 50 characters.
          If Not String.IsNullOrEmpty(Notification.ApplicationName) Then .Add("@ApplicationName", SqlDbType.NVarChar, 50).Value = Notification.ApplicationName
          ' Sent only for a positive id; zero or a negative value leaves the parameter out.
          If Notification.SourceId > 0 Then
            .Add("@SourceId", SqlDbType.Int).Value = Notification.SourceId
          End If

          ' ReturnValue receives the procedure's RETURN code, which is available only after
          ' ExecuteNonQuery completes.
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
          ' Both output parameters are read after execution; @EntryDataId feeds the part save and
          ' the conversation save, @LogEntryId only the conversation save.
          .Add("@EntryDataId", SqlDbType.Int).Direction = ParameterDirection.Output
          .Add("@LogEntryId", SqlDbType.Int).Direction = ParameterDirection.Output
        End With
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        ' No result set is read; everything the procedure reports comes back through the three
        ' direction parameters added above.
        command.ExecuteNonQuery()

        ' The procedure's RETURN value becomes the notification id. For a new row this is the only
        ' place the generated id reaches the object, and the Parts and conversation saves below
        ' use it.
        Notification.NotificationId = command.Parameters("@ReturnId").Value

        ' @EntryDataId must come back non-null, because System.Convert.ToInt32 throws
        ' InvalidCastException on DBNull.
        Dim entryDataId As Integer = System.Convert.ToInt32(command.Parameters("@EntryDataId").Value)

        Dim logEntryId As Integer
        ' A null @LogEntryId leaves logEntryId at 0, and that 0 is passed on to the conversation
        ' save.
        If command.Parameters("@LogEntryId").Value IsNot DBNull.Value Then
          ' Converted only when present, so a missing log entry leaves logEntryId at 0 instead of
          ' throwing.
          logEntryId = System.Convert.ToInt32(command.Parameters("@LogEntryId").Value)
        End If

        ' Parts are saved only once a positive id exists, and they are tied to the entry data row
        ' the procedure reported.
        If Notification.NotificationId > 0 Then
          ' The cast needs Provider.Part to be this database Part class; any other implementation
          ' makes CType throw InvalidCastException, which the Catch wraps. Parts are saved before
          ' the conversation items.
          CType(Me.DatabaseProvider.Part, Global.GartaNia.Fundamentals.Model.Providers.Database.Part).SaveList(Notification, entryDataId, 0, , True)
        End If

        ' This runs after the procedure, so the conversation items are stored against the id it
        ' returned, together with the log and entry data ids from the same save.
        GartaNia.Fundamentals.Model.ConversationV2.Conversation.SaveListForObject(Me.DatabaseProvider, Notification.NotificationId, Enums.TableId.Notifications, Notification.ConversationItems, logEntryId, entryDataId)

      Catch ex As Exception
        ' The original exception is kept as InnerException, and only its message is copied to the
        ' outer one.
        Throw New Exception(ex.Message, ex)
      Finally
        ' Closes the connection on both success and failure.
        connection.Close()
      End Try
      ' Returns the id taken from @ReturnId, the same value already written to the object, so
      ' callers may read either.
      Return Notification.NotificationId
    End Function

    ''' <summary>
    ''' The current user id is sent with the notification id, and the connection is closed even if
    ''' the procedure fails.
    ''' </summary>
    Public Overrides Sub Delete(ByVal notificationId As Integer)
      ' The connection is created before the Try so the Finally can close it even if Open fails.
      Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("Notification_Delete", connection)
      ' No Catch here, so a procedure error reaches the caller as the original exception rather
      ' than the wrapped one Save throws.
      Try
        command.Parameters.Add("@notificationId", SqlDbType.Int).Value = notificationId
        command.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        command.ExecuteNonQuery()
      Finally
        connection.Close()
      End Try
    End Sub

    Public Overrides Sub Move(ByVal moveTaskId As Integer, ByVal moveToId As Integer)
      Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("Notification_Move", connection)
      Try
        command.Parameters.Add("@TaskId", SqlDbType.Int).Value = moveTaskId
        command.Parameters.Add("@MoveToId", SqlDbType.Int).Value = moveToId
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        command.ExecuteNonQuery()
      Finally
        connection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Shared by both LoadAllByType overloads; userId and taskListIdList come from whichever
    ''' overload calls it, and both are sent unchanged.
    ''' </summary>
    Private Function NotificationLoadAllByType_DR(ByVal type As Model.Notification.Notification.NotificationType, ByVal filterType As Model.Notification.Notification.FilterType, ByVal tableId As Enums.TableId, ByVal recordId As Integer, ByVal userId As Integer, ByVal taskListIdList As String) As SqlDataReader
      Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("Notification_LoadAllByType", connection)
      command.Parameters.Add("@type", SqlDbType.Int).Value = type
      command.Parameters.Add("@filterType", SqlDbType.Int).Value = filterType
      command.Parameters.Add("@tableId", SqlDbType.Int).Value = tableId
      command.Parameters.Add("@recordId", SqlDbType.Int).Value = recordId
      command.Parameters.Add("@userId", SqlDbType.Int).Value = userId
      ' The task list ids travel as a single NVarChar string; the procedure receives the caller's
      ' text unchanged, for example "-1" from the shorter overload.
      command.Parameters.Add("@taskListIdList", SqlDbType.NVarChar).Value = taskListIdList
      command.CommandType = CommandType.StoredProcedure
      ' As in the other reader helpers, the connection is opened here and handed over with the
      ' reader, so the caller's Finally must close it.
      connection.Open()
      Return command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    Public Overrides Function SendEmail(ByVal type As Model.Notification.Notification.ReminderEmailType, ByVal createdById As Integer, ByVal assignedToId As Integer, ByVal subject As String, ByVal text As String, ByVal notificationId As Integer, ByVal webServer As String) As Boolean
      Throw New Exception("Not implemented method")
    End Function

    Public Overrides Function LoadAllByList(ByVal taskListId As Integer, ByVal type As Model.Notification.Notification.NotificationType, ByVal filterType As Model.Notification.Notification.FilterType, ByVal tableId As Enums.TableId, ByVal recordId As Integer) As GartaNiaObjectList(Of Model.Notification.Notification)
      ' Built before the query, so an empty result set returns this empty list rather than
      ' Nothing.
      Dim result As New GartaNiaObjectList(Of Model.Notification.Notification)
      Dim dr As NotificationLoadAllByList = Nothing
      Dim o As Model.Notification.Notification = Nothing

      Try
        ' Wraps the Notification_LoadAllByList reader; this method takes no user id, because its
        ' helper filters by the provider's own user.
        dr = New NotificationLoadAllByList(NotificationLoadAllByList_DR(taskListId, type, filterType, tableId, recordId))
        While dr.Read()
          o = Nothing
          Select Case dr.Type
            Case Model.Notification.Notification.NotificationType.GeneralNotification
              o = New Model.Notification.GeneralNotification(Me.DatabaseProvider)
            Case Model.Notification.Notification.NotificationType.SubscriptionNotification
              o = New Model.Notification.SubscriptionNotification(Me.DatabaseProvider)
            Case Model.Notification.Notification.NotificationType.TaskNotification, Model.Notification.Notification.NotificationType.DocumentFlowNotification
              ' Unlike the LoadAllByType loops, no type is passed to this constructor; the fill
              ' copies Type from the row before its type-specific Select.
              o = New Model.Notification.TaskNotification(Me.DatabaseProvider)
          End Select
          ' An unmapped type value, InvoiceApprovalNotification included, stops the list load
          ' here, and the Finally still closes the reader.
          If o Is Nothing Then Throw New Exception("Unknown type")
          ' Resolves to the NotificationLoadAllByList overload, the only fill that reads
          ' TaskListName and ReferenceDocumentType.
          FillProperties(o, dr)
          result.Add(o)
        End While
      Finally
        ' Closes the reader and, through CloseConnection, its connection, also when the Unknown
        ' type exception is thrown.
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return result
    End Function

    ''' <summary>
    ''' Fills one Notification_LoadAllByList row, with the widest reference data: both files and
    ''' documents supply link, grey tone, lock, discarding state, status and signing fields. Each
    ''' referenced row costs one extra File or Document load.
    ''' </summary>
    Private Sub FillProperties(ByVal result As Model.Notification.Notification, ByVal dr As NotificationLoadAllByList)
      With result
        .NotificationId = dr.NotificationId
        .Subject = dr.Subject
        .Text = dr.Name
        ' Type is copied from the row before the Select on result.Type below. That way the branch
        ' taken follows the row's type, whatever the constructor set.
        .Type = dr.Type
        .CustomData = dr.CustomData
        .CreatedById = dr.CreatedBy
        .Created = dr.Created
        .CreatedBy_DisplayName = dr.CreatedBy_Name
        ' Display name and user object both come from the row's name here; this fill has no -2
        ' rule.
        .CreatedBy = Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name)
        .LastEdited = dr.LastEdited
        .LastEditedById = dr.LastEditedBy
        .LastEditedBy_Name = dr.LastEditedBy_Name
        .LastEditedBy = Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
        .TaskListId = dr.TaskListId
        .FormId = dr.FormId
        .EventNumber = dr.EventNumber
        .WorkflowInstanceId = dr.InstanceId
        ' Same rule as the other fills: zero or negative tableId or documentFileId leaves the
        ' current reference values in place.
        If dr.tableId > 0 Then .ReferenceTableId = dr.tableId
        .ReferenceId = dr.recordId
        If dr.documentFileId > 0 Then .ReferenceDocumentFileId = dr.documentFileId
        .ReferenceDocumentIsLinked = Not String.IsNullOrEmpty(dr.ReferenceDocumentLink)
        ' TaskListName and ReferenceDocumentType are columns of this procedure only, so just
        ' LoadAllByList fills them.
        .TaskListName = dr.TaskListName
        .ReferenceDocumentType = dr.ReferenceDocumentType
      End With

      ' A zero or unknown tableId takes Case Else; files and documents each cost one extra load
      ' for this row.
      Select Case dr.tableId
        Case Enums.TableId.Files
          Dim file As Model.File = Me.Provider.File.LoadById(dr.recordId, False)
          If Not file Is Nothing Then
            result.ReferenceTitle = file.Title
            result.ReferenceNumber = file.Number
            result.ReferenceImage = file.Image
            result.ReferenceLink = file.Link
            result.ReferenceLinkType = file.LinkType
            result.ReferenceDocumentIsGrayed = file.ShowIconInGreyTone
            result.ReferenceDocumentIsLocked = file.Locked
            result.ReferenceAutomaticDiscardingState = file.AutomaticDiscardingState
            result.ReferenceStatus = file.Status
            ' A found file sets ReferenceCertifiedBySigning here, whereas in the by-type fill a
            ' file leaves it unchanged.
            result.ReferenceCertifiedBySigning = file.CertifiedBySigning()

            ' ReferenceDocumentIsLocked above and ReferenceFileLocked here both take file.Locked,
            ' so either property reports the file's lock.
            result.ReferenceFileLocked = file.Locked
            result.ReferenceFileHasWebPage = file.HasWebPage
          End If
          result.ReferenceId = dr.recordId
        Case Enums.TableId.Documents
          Dim document As Model.Document = Me.Provider.Document.LoadById(dr.recordId, False)
          If Not document Is Nothing Then
            result.ReferenceTitle = document.Title
            result.ReferenceNumber = document.Number
            result.ReferenceImage = document.Image
            result.ReferenceLink = document.Link
            result.ReferenceLinkType = document.LinkType
            result.ReferenceDocumentIsGrayed = document.ShowIconInGreyTone
            result.ReferenceDocumentIsLocked = document.Locked
            result.ReferenceAutomaticDiscardingState = document.AutomaticDiscardingState
            result.ReferenceStatus = document.Status
            result.ReferenceCertifiedBySigning = document.CertifiedBySigning()
            ' The agenda item id is taken from the document whether or not it is positive; only
            ' attaching the document below depends on it being above 0.
            result.ReferenceAgendaItemId = document.AgendaItemId
            ' ReferenceDocument is attached only when the document has an agenda item; otherwise
            ' it stays as it was.
            If result.ReferenceAgendaItemId > 0 Then result.ReferenceDocument(False) = document
          End If
          result.ReferenceId = dr.recordId
        Case Else
          result.ReferenceTitle = ""
          result.ReferenceNumber = ""
          result.ReferenceImage = 0
          result.ReferenceId = dr.recordId
          result.ReferenceStatus = 0
          result.ReferenceCertifiedBySigning = -1
      End Select
      Select Case result.Type
        Case Model.Notification.Notification.NotificationType.GeneralNotification
          With DirectCast(result, Model.Notification.GeneralNotification)
            .GeneralNotificationTypeId = dr.GeneralNotificationTypeId
          End With
        ' This fill loads no DocumentFlow and sets no DocumentFlowTypeId, so document-flow rows
        ' from LoadAllByList come without either.
        Case Model.Notification.Notification.NotificationType.TaskNotification, Model.Notification.Notification.NotificationType.DocumentFlowNotification
          With DirectCast(result, Model.Notification.TaskNotification)
            .TaskTypeId = dr.TaskTypeId
            .TaskTypeName = dr.TaskTypeName
            .DueDate = dr.DueDate
            .StartDate = dr.StartDate
            .Status = dr.Status
            .Priority = dr.Priority
            .Fulfilled = dr.Fulfilled
            .AssignedToId = dr.AssignedTo
            .FinishDate = dr.FinishDate
            .TotalWork = dr.TotalWork
            .ActualWork = dr.ActualWork
            .Companies = dr.Companies
            .Kilometers = dr.Kilometers
            .PaymentInformation = dr.PaymentInformation
            .HasNotes = dr.HasNotes
            ' IsPrivate from the row; Save sends it back as @IsPrivate.
            .IsPrivate = dr.IsPrivate()

            .ReferenceFileFileTypeIconId = dr.FileTypeIconId
            .ReferenceFileFileStatusIconId = dr.FileStatusIconId

          End With
        ' Empty, so invoice approvals keep only the common and reference fields.
        Case Model.Notification.Notification.NotificationType.InvoiceApprovalNotification

      End Select
    End Sub

    ''' <summary>
    ''' The user filter is always the current provider user; this helper takes no user argument.
    ''' </summary>
    Private Function NotificationLoadAllByList_DR(ByVal taskListId As Integer, ByVal type As Model.Notification.Notification.NotificationType, ByVal filterType As Model.Notification.Notification.FilterType, ByVal tableId As Enums.TableId, ByVal recordId As Integer) As SqlDataReader
      Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("Notification_LoadAllByList", connection)
      ' Here the task list is a single Integer id, while the by-type helper takes a string of ids
      ' instead.
      command.Parameters.Add("@taskListId", SqlDbType.Int).Value = taskListId
      command.Parameters.Add("@type", SqlDbType.Int).Value = type
      command.Parameters.Add("@filterType", SqlDbType.Int).Value = filterType
      command.Parameters.Add("@tableId", SqlDbType.Int).Value = tableId
      command.Parameters.Add("@recordId", SqlDbType.Int).Value = recordId
      ' Taken from the provider at call time, so two calls with different provider users return
      ' different rows for the same arguments.
      command.Parameters.Add("@userId", SqlDbType.Int).Value = Me.Provider.UserId
      command.CommandType = CommandType.StoredProcedure
      connection.Open()
      ' The caller owns the returned reader; closing it releases the connection because of
      ' CloseConnection.
      Return command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Disables the tasks for one workflow instance and event number. Unlike LoadWorkflowTask, no
    ''' assignee is passed.
    ''' </summary>
    Public Overrides Sub DisableWorkflowTasks(workflowInstanceId As Integer, eventNumber As Integer)

      ' Created before the Try so the Finally can always close it; errors propagate to the caller
      ' unwrapped.
      Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("Notification_DisableWorkflowTasks", connection)
      Try
        ' Sent under lower-case parameter names, unlike @WorkflowInstanceId and @EventNumber in
        ' Notification_LoadWorkflowTask_DR.
        command.Parameters.Add("@workflowInstanceId", SqlDbType.Int).Value = workflowInstanceId
        command.Parameters.Add("@eventNumber", SqlDbType.Int).Value = eventNumber
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        command.ExecuteNonQuery()
      Finally
        connection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Returns the distinct user ids from the first column, in first-seen order. Duplicates are
    ''' dropped with List.Contains, a linear scan, so 10 distinct ids cost 0+1+...+9 = 45
    ''' comparisons.
    ''' </summary>
    Public Function LoadInvolvedUserIds() As List(Of Integer)
      Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
      ' CommandType stays Text, and SQL Server runs a batch that is only a procedure name as a
      ' call to that procedure.
      Dim command As New SqlCommand("Notification_LoadInvolvedUserIds", connection)
      ' Starts empty, so a procedure that returns no rows gives an empty list, not Nothing.
      Dim result = New List(Of Integer)()
      Dim reader As SqlDataReader = Nothing
      Try
        ' Opened inside the Try, so a failed Open still reaches the Finally, where the connection
        ' state check skips the Close.
        connection.Open()
        ' Opened without CloseConnection, so the Finally closes the reader and the connection
        ' separately.
        reader = command.ExecuteReader()
        While reader.Read()
          ' Column 0 is converted to Integer, so a null in that column throws.
          Dim userId As Integer = reader(0)
          If Not result.Contains(userId) Then
            result.Add(userId)
          End If
        End While
      Finally
        ' Skips the Close when ExecuteReader was never reached, leaving reader as Nothing, or when
        ' the reader is already closed.
        If reader IsNot Nothing AndAlso Not reader.IsClosed Then
          reader.Close()
        End If
        ' Closed only while open, so after a failed Open nothing further is attempted here.
        If connection.State = ConnectionState.Open Then
          connection.Close()
        End If
      End Try

      Return result

    End Function

    ''' <summary>
    ''' Sends a document id and a user id to Notification_Reassign; no notification id is involved.
    ''' </summary>
    Public Overrides Sub Reassign(documentId As Integer, userId As Integer)
      ' Created before the Try so the Finally can close it even if Open fails; errors reach the
      ' caller unwrapped.
      Dim connection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("Notification_Reassign", connection)
      Try
        command.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
        command.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        command.ExecuteNonQuery()
      Finally
        connection.Close()
      End Try
    End Sub

#Region "Classes / Structures / Enums"

    ''' <summary>
    ''' Column map for Notification_LoadWorkflowTask. It has the by-id columns minus the reference,
    ''' task type name, privacy and agenda item columns.
    ''' </summary>
    Private Class Notification_LoadWorkflowTask
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' These fields hold column ordinals set in GetOrdinal, not row values, which is why all of
      ''' them are Integer whatever the property returns.
      ''' </summary>
      Private _NotificationId, _Subject, _Name, _Type, _GeneralNotificationTypeId As Integer
      ''' <summary>
      ''' Task columns; only the TaskNotification branches of the fills read them.
      ''' </summary>
      Private _TaskTypeId, _DueDate, _StartDate, _Status, _Priority, _Fulfilled, _AssignedTo As Integer
      Private _FinishDate, _TotalWork, _ActualWork As Integer
      Private _Companies, _Kilometers, _PaymentInformation As Integer
      ''' <summary>
      ''' Columns shared by all four column maps, plus Disabled, which this map also resolves.
      ''' </summary>
      Private _Created, _CreatedBy, _CustomData, _CreatedBy_Name, _LastEdited, _LastEditedBy, _LastEditedBy_Name, _TaskListId, _Disabled, _FormId, _EventNumber, _InstanceId As Integer

      ''' <summary>
      ''' The reader is handed to StoredProcedureWrapperBase; every property below reads through
      ''' GartaNiaDB at an ordinal stored by GetOrdinal.
      ''' </summary>
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Column positions are resolved once by name. Every name here must appear in the result set
      ''' of Notification_LoadWorkflowTask, so renaming a column on either side breaks this load.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' Lookup is by name, so the order of columns in the procedure's result set does not
        ' matter, only that each name is present.
        _NotificationId = GartaNiaDB.SQLDataReader.GetOrdinal("NotificationId")
        _Subject = GartaNiaDB.SQLDataReader.GetOrdinal("Subject")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _GeneralNotificationTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("GeneralNotificationTypeId")
        _TaskTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TaskTypeId")
        _DueDate = GartaNiaDB.SQLDataReader.GetOrdinal("DueDate")
        _StartDate = GartaNiaDB.SQLDataReader.GetOrdinal("StartDate")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _Priority = GartaNiaDB.SQLDataReader.GetOrdinal("Priority")
        _Fulfilled = GartaNiaDB.SQLDataReader.GetOrdinal("Fulfilled")
        _AssignedTo = GartaNiaDB.SQLDataReader.GetOrdinal("AssignedTo")
        _FinishDate = GartaNiaDB.SQLDataReader.GetOrdinal("FinishDate")
        _TotalWork = GartaNiaDB.SQLDataReader.GetOrdinal("TotalWork")
        _ActualWork = GartaNiaDB.SQLDataReader.GetOrdinal("ActualWork")
        _Companies = GartaNiaDB.SQLDataReader.GetOrdinal("Companies")
        _Kilometers = GartaNiaDB.SQLDataReader.GetOrdinal("Kilometers")
        _PaymentInformation = GartaNiaDB.SQLDataReader.GetOrdinal("PaymentInformation")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _TaskListId = GartaNiaDB.SQLDataReader.GetOrdinal("TaskListId")
        ' Disabled is resolved here as well, so Notification_LoadWorkflowTask must return that
        ' column too.
        _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
        _FormId = GartaNiaDB.SQLDataReader.GetOrdinal("FormId")
        _EventNumber = GartaNiaDB.SQLDataReader.GetOrdinal("EventNumber")
        ' InstanceId is the column name; the fill copies it into WorkflowInstanceId.
        _InstanceId = GartaNiaDB.SQLDataReader.GetOrdinal("InstanceId")
      End Sub

      ''' <summary>
      ''' Each property reads the current row at the ordinal stored above, so it is meaningful only
      ''' after Read has returned True.
      ''' </summary>
      Public ReadOnly Property NotificationId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NotificationId)
        End Get
      End Property

      Public ReadOnly Property Subject() As String
        Get
          Return GartaNiaDB.GetString(_Subject)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      ''' <summary>
      ''' Returned as Integer; LoadWorkflowTask passes it to Create, so the stored numbers must
      ''' match the NotificationType values.
      ''' </summary>
      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property GeneralNotificationTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_GeneralNotificationTypeId)
        End Get
      End Property

      Public ReadOnly Property TaskTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TaskTypeId)
        End Get
      End Property

      ''' <summary>
      ''' Read as DateTime through GartaNiaDB.GetDateTime, the same getter every date column in
      ''' these maps uses.
      ''' </summary>
      Public ReadOnly Property DueDate() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_DueDate)
        End Get
      End Property

      Public ReadOnly Property StartDate() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_StartDate)
        End Get
      End Property

      Public ReadOnly Property Status() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property Priority() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Priority)
        End Get
      End Property

      Public ReadOnly Property Fulfilled() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Fulfilled)
        End Get
      End Property

      Public ReadOnly Property AssignedTo() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AssignedTo)
        End Get
      End Property

      Public ReadOnly Property FinishDate() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_FinishDate)
        End Get
      End Property

      ''' <summary>
      ''' Read as Double, though Save sends this value as a Decimal parameter.
      ''' </summary>
      Public ReadOnly Property TotalWork() As Double
        Get
          Return GartaNiaDB.GetDouble(_TotalWork)
        End Get
      End Property

      Public ReadOnly Property ActualWork() As Double
        Get
          Return GartaNiaDB.GetDouble(_ActualWork)
        End Get
      End Property

      Public ReadOnly Property Companies() As String
        Get
          Return GartaNiaDB.GetString(_Companies)
        End Get
      End Property

      Public ReadOnly Property Kilometers() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Kilometers)
        End Get
      End Property

      Public ReadOnly Property PaymentInformation() As String
        Get
          Return GartaNiaDB.GetString(_PaymentInformation)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      ''' <summary>
      ''' The creator's id; the fill compares it with -2 to choose where the display name comes
      ''' from.
      ''' </summary>
      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CustomData() As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property TaskListId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TaskListId)
        End Get
      End Property

      ''' <summary>
      ''' Read as Boolean through GartaNiaDB.GetBoolean, like IsPrivate and HasNotes in the other
      ''' maps.
      ''' </summary>
      Public ReadOnly Property Disabled() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Disabled)
        End Get
      End Property

      Public ReadOnly Property FormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FormId)
        End Get
      End Property

      Public ReadOnly Property EventNumber() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EventNumber)
        End Get
      End Property

      ''' <summary>
      ''' Fills WorkflowInstanceId on the notification.
      ''' </summary>
      Public ReadOnly Property InstanceId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_InstanceId)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Column map for Notification_SelectById. It adds the reference, task type name, privacy and
    ''' agenda item columns to the workflow task set.
    ''' </summary>
    Private Class NotificationLoadById
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Shared columns, the same set the workflow-task map resolves.
      ''' </summary>
      Private _NotificationId, _Subject, _Name, _Type, _GeneralNotificationTypeId As Integer
      Private _TaskTypeId, _DueDate, _StartDate, _Status, _Priority, _Fulfilled, _AssignedTo As Integer
      Private _FinishDate, _TotalWork, _ActualWork As Integer
      Private _Companies, _Kilometers, _PaymentInformation As Integer
      Private _Created, _CreatedBy, _CustomData, _CreatedBy_Name, _LastEdited, _LastEditedBy, _LastEditedBy_Name, _TaskListId, _Disabled, _FormId, _EventNumber, _InstanceId As Integer
      Private _tableId, _recordId, _documentFileId, _ReferenceDocumentLink, _TaskTypeName, _IsPrivate, _DocumentAgendaItemId As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Every name here must appear in the result set of Notification_SelectById.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' Each name must exist in Notification_SelectById's result set; the lookup is by name, not
        ' by position.
        _NotificationId = GartaNiaDB.SQLDataReader.GetOrdinal("NotificationId")
        _Subject = GartaNiaDB.SQLDataReader.GetOrdinal("Subject")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _GeneralNotificationTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("GeneralNotificationTypeId")
        _TaskTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TaskTypeId")
        _DueDate = GartaNiaDB.SQLDataReader.GetOrdinal("DueDate")
        _StartDate = GartaNiaDB.SQLDataReader.GetOrdinal("StartDate")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _Priority = GartaNiaDB.SQLDataReader.GetOrdinal("Priority")
        _Fulfilled = GartaNiaDB.SQLDataReader.GetOrdinal("Fulfilled")
        _AssignedTo = GartaNiaDB.SQLDataReader.GetOrdinal("AssignedTo")
        _FinishDate = GartaNiaDB.SQLDataReader.GetOrdinal("FinishDate")
        _TotalWork = GartaNiaDB.SQLDataReader.GetOrdinal("TotalWork")
        _ActualWork = GartaNiaDB.SQLDataReader.GetOrdinal("ActualWork")
        _Companies = GartaNiaDB.SQLDataReader.GetOrdinal("Companies")
        _Kilometers = GartaNiaDB.SQLDataReader.GetOrdinal("Kilometers")
        _PaymentInformation = GartaNiaDB.SQLDataReader.GetOrdinal("PaymentInformation")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _TaskListId = GartaNiaDB.SQLDataReader.GetOrdinal("TaskListId")
        _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
        _FormId = GartaNiaDB.SQLDataReader.GetOrdinal("FormId")
        _EventNumber = GartaNiaDB.SQLDataReader.GetOrdinal("EventNumber")
        _InstanceId = GartaNiaDB.SQLDataReader.GetOrdinal("InstanceId")
        ' tableId and recordId are lower-case column names; the fill uses them to choose and load
        ' the referenced file or document.
        _tableId = GartaNiaDB.SQLDataReader.GetOrdinal("tableId")
        _recordId = GartaNiaDB.SQLDataReader.GetOrdinal("recordId")
        _documentFileId = GartaNiaDB.SQLDataReader.GetOrdinal("documentFileId")
        _ReferenceDocumentLink = GartaNiaDB.SQLDataReader.GetOrdinal("ReferenceDocumentLink")
        _TaskTypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TaskTypeName")
        _IsPrivate = GartaNiaDB.SQLDataReader.GetOrdinal("IsPrivate")
        ' DocumentAgendaItemId is resolved in this map and in the by-type map, but only the by-id
        ' fill reads it.
        _DocumentAgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentAgendaItemId")
      End Sub

      Public ReadOnly Property NotificationId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NotificationId)
        End Get
      End Property

      Public ReadOnly Property Subject() As String
        Get
          Return GartaNiaDB.GetString(_Subject)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      ''' <summary>
      ''' Read by LoadById to call Create and to decide whether parts are loaded.
      ''' </summary>
      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property GeneralNotificationTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_GeneralNotificationTypeId)
        End Get
      End Property

      Public ReadOnly Property TaskTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TaskTypeId)
        End Get
      End Property

      Public ReadOnly Property DueDate() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_DueDate)
        End Get
      End Property

      Public ReadOnly Property StartDate() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_StartDate)
        End Get
      End Property

      Public ReadOnly Property Status() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property Priority() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Priority)
        End Get
      End Property

      Public ReadOnly Property Fulfilled() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Fulfilled)
        End Get
      End Property

      Public ReadOnly Property AssignedTo() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AssignedTo)
        End Get
      End Property

      Public ReadOnly Property FinishDate() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_FinishDate)
        End Get
      End Property

      Public ReadOnly Property TotalWork() As Double
        Get
          Return GartaNiaDB.GetDouble(_TotalWork)
        End Get
      End Property

      Public ReadOnly Property ActualWork() As Double
        Get
          Return GartaNiaDB.GetDouble(_ActualWork)
        End Get
      End Property

      Public ReadOnly Property Companies() As String
        Get
          Return GartaNiaDB.GetString(_Companies)
        End Get
      End Property

      Public ReadOnly Property Kilometers() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Kilometers)
        End Get
      End Property

      Public ReadOnly Property PaymentInformation() As String
        Get
          Return GartaNiaDB.GetString(_PaymentInformation)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CustomData() As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property TaskListId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TaskListId)
        End Get
      End Property

      Public ReadOnly Property Disabled() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Disabled)
        End Get
      End Property

      Public ReadOnly Property FormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FormId)
        End Get
      End Property

      Public ReadOnly Property EventNumber() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EventNumber)
        End Get
      End Property

      Public ReadOnly Property InstanceId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_InstanceId)
        End Get
      End Property

      ''' <summary>
      ''' A value of 0 or less leaves ReferenceTableId unchanged in the fill and sends the row to
      ''' Case Else.
      ''' </summary>
      Public ReadOnly Property tableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_tableId)
        End Get
      End Property

      ''' <summary>
      ''' Used as the id for the File or Document load and copied to ReferenceId in every branch.
      ''' </summary>
      Public ReadOnly Property recordId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_recordId)
        End Get
      End Property

      Public ReadOnly Property documentFileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_documentFileId)
        End Get
      End Property

      ''' <summary>
      ''' The fill only tests this for null or empty and stores the outcome as
      ''' ReferenceDocumentIsLinked.
      ''' </summary>
      Public ReadOnly Property ReferenceDocumentLink() As String
        Get
          Return GartaNiaDB.GetString(_ReferenceDocumentLink)
        End Get
      End Property

      Public ReadOnly Property TaskTypeName() As String
        Get
          Return GartaNiaDB.GetString(_TaskTypeName)
        End Get
      End Property

      ''' <summary>
      ''' Copied to TaskNotification.IsPrivate for task and document-flow rows.
      ''' </summary>
      Public ReadOnly Property IsPrivate() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsPrivate)
        End Get
      End Property

      ''' <summary>
      ''' A positive value makes the by-id fill load ReferenceDocument from recordId.
      ''' </summary>
      Public ReadOnly Property DocumentAgendaItemId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentAgendaItemId)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Column map for Notification_LoadAllByType. It adds HasNotes, DocumentFlowTypeId and the two
    ''' icon ids to the by-id columns.
    ''' </summary>
    Private Class NotificationLoadAllByType
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Shared columns, as in the other maps.
      ''' </summary>
      Private _NotificationId, _Subject, _Name, _Type, _GeneralNotificationTypeId As Integer
      Private _TaskTypeId, _DueDate, _StartDate, _Status, _Priority, _Fulfilled, _AssignedTo As Integer
      Private _FinishDate, _TotalWork, _ActualWork As Integer
      Private _Companies, _Kilometers, _PaymentInformation As Integer
      Private _Created, _CreatedBy, _CustomData, _CreatedBy_Name, _LastEdited, _LastEditedBy, _LastEditedBy_Name, _TaskListId, _Disabled, _HasNotes, _FormId, _EventNumber, _InstanceId As Integer
      ''' <summary>
      ''' Reference columns plus DocumentFlowTypeId, which only this map resolves.
      ''' </summary>
      Private _TaskTypeName, _tableId, _recordId, _documentFileId, _ReferenceDocumentLink, _IsPrivate, _DocumentAgendaItemId, _DocumentFlowTypeId As Integer
      Private _FileTypeIconId, _FileStatusIconId As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Every name here must appear in the result set of Notification_LoadAllByType, which both
      ''' LoadAllByType overloads share.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' The lookup is by name, so the procedure may reorder its columns, but each name below
        ' must be present.
        _NotificationId = GartaNiaDB.SQLDataReader.GetOrdinal("NotificationId")
        _Subject = GartaNiaDB.SQLDataReader.GetOrdinal("Subject")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _GeneralNotificationTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("GeneralNotificationTypeId")
        _TaskTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TaskTypeId")
        _DueDate = GartaNiaDB.SQLDataReader.GetOrdinal("DueDate")
        _StartDate = GartaNiaDB.SQLDataReader.GetOrdinal("StartDate")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _Priority = GartaNiaDB.SQLDataReader.GetOrdinal("Priority")
        _Fulfilled = GartaNiaDB.SQLDataReader.GetOrdinal("Fulfilled")
        _AssignedTo = GartaNiaDB.SQLDataReader.GetOrdinal("AssignedTo")
        _FinishDate = GartaNiaDB.SQLDataReader.GetOrdinal("FinishDate")
        _TotalWork = GartaNiaDB.SQLDataReader.GetOrdinal("TotalWork")
        _ActualWork = GartaNiaDB.SQLDataReader.GetOrdinal("ActualWork")
        _Companies = GartaNiaDB.SQLDataReader.GetOrdinal("Companies")
        _Kilometers = GartaNiaDB.SQLDataReader.GetOrdinal("Kilometers")
        _PaymentInformation = GartaNiaDB.SQLDataReader.GetOrdinal("PaymentInformation")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _TaskListId = GartaNiaDB.SQLDataReader.GetOrdinal("TaskListId")
        _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
        ' HasNotes is resolved here and in the by-list map only.
        _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
        _FormId = GartaNiaDB.SQLDataReader.GetOrdinal("FormId")
        _EventNumber = GartaNiaDB.SQLDataReader.GetOrdinal("EventNumber")
        _InstanceId = GartaNiaDB.SQLDataReader.GetOrdinal("InstanceId")
        _TaskTypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TaskTypeName")
        _tableId = GartaNiaDB.SQLDataReader.GetOrdinal("tableId")
        _recordId = GartaNiaDB.SQLDataReader.GetOrdinal("recordId")
        _documentFileId = GartaNiaDB.SQLDataReader.GetOrdinal("documentFileId")
        _ReferenceDocumentLink = GartaNiaDB.SQLDataReader.GetOrdinal("ReferenceDocumentLink")
        _IsPrivate = GartaNiaDB.SQLDataReader.GetOrdinal("IsPrivate")
        _DocumentAgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentAgendaItemId")
        ' DocumentFlowTypeId exists only in this result set, so only LoadAllByType objects get it
        ' from a load.
        _DocumentFlowTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentFlowTypeId")
        _FileTypeIconId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeIconId")
        ' Both icon ids are present here, but the fill copies them only for plain task
        ' notifications.
        _FileStatusIconId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusIconId")
      End Sub

      Public ReadOnly Property NotificationId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NotificationId)
        End Get
      End Property

      Public ReadOnly Property Subject() As String
        Get
          Return GartaNiaDB.GetString(_Subject)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      ''' <summary>
      ''' Read in both LoadAllByType loops to pick the class and to pass as the TaskNotification
      ''' type.
      ''' </summary>
      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property GeneralNotificationTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_GeneralNotificationTypeId)
        End Get
      End Property

      Public ReadOnly Property TaskTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TaskTypeId)
        End Get
      End Property

      Public ReadOnly Property DueDate() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_DueDate)
        End Get
      End Property

      Public ReadOnly Property StartDate() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_StartDate)
        End Get
      End Property

      Public ReadOnly Property Status() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property Priority() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Priority)
        End Get
      End Property

      Public ReadOnly Property Fulfilled() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Fulfilled)
        End Get
      End Property

      Public ReadOnly Property AssignedTo() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AssignedTo)
        End Get
      End Property

      Public ReadOnly Property FinishDate() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_FinishDate)
        End Get
      End Property

      Public ReadOnly Property TotalWork() As Double
        Get
          Return GartaNiaDB.GetDouble(_TotalWork)
        End Get
      End Property

      Public ReadOnly Property ActualWork() As Double
        Get
          Return GartaNiaDB.GetDouble(_ActualWork)
        End Get
      End Property

      Public ReadOnly Property Companies() As String
        Get
          Return GartaNiaDB.GetString(_Companies)
        End Get
      End Property

      Public ReadOnly Property Kilometers() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Kilometers)
        End Get
      End Property

      Public ReadOnly Property PaymentInformation() As String
        Get
          Return GartaNiaDB.GetString(_PaymentInformation)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CustomData() As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property TaskListId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TaskListId)
        End Get
      End Property

      Public ReadOnly Property Disabled() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Disabled)
        End Get
      End Property

      ''' <summary>
      ''' Copied to TaskNotification.HasNotes for task and document-flow rows.
      ''' </summary>
      Public ReadOnly Property HasNotes() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasNotes)
        End Get
      End Property

      Public ReadOnly Property FormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FormId)
        End Get
      End Property

      Public ReadOnly Property EventNumber() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EventNumber)
        End Get
      End Property

      Public ReadOnly Property InstanceId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_InstanceId)
        End Get
      End Property

      Public ReadOnly Property TaskTypeName() As String
        Get
          Return GartaNiaDB.GetString(_TaskTypeName)
        End Get
      End Property

      ''' <summary>
      ''' Zero or less leaves ReferenceTableId unchanged and selects Case Else in the fill.
      ''' </summary>
      Public ReadOnly Property tableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_tableId)
        End Get
      End Property

      ''' <summary>
      ''' Passed to File.LoadById or Document.LoadById and copied to ReferenceId in every branch.
      ''' </summary>
      Public ReadOnly Property recordId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_recordId)
        End Get
      End Property

      Public ReadOnly Property documentFileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_documentFileId)
        End Get
      End Property

      ''' <summary>
      ''' The fill stores only whether this is null or empty, as ReferenceDocumentIsLinked.
      ''' </summary>
      Public ReadOnly Property ReferenceDocumentLink() As String
        Get
          Return GartaNiaDB.GetString(_ReferenceDocumentLink)
        End Get
      End Property

      Public ReadOnly Property IsPrivate() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsPrivate)
        End Get
      End Property

      Public ReadOnly Property DocumentAgendaItemId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentAgendaItemId)
        End Get
      End Property

      Public ReadOnly Property DocumentFlowTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentFlowTypeId)
        End Get
      End Property

      Public ReadOnly Property FileTypeIconId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileTypeIconId)
        End Get
      End Property

      Public ReadOnly Property FileStatusIconId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileStatusIconId)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Column map for Notification_LoadAllByList. It has HasNotes, TaskListName,
    ''' ReferenceDocumentType and the icon ids, but no DocumentAgendaItemId or DocumentFlowTypeId.
    ''' </summary>
    Private Class NotificationLoadAllByList
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Shared columns, as in the other maps.
      ''' </summary>
      Private _NotificationId, _Subject, _Name, _Type, _GeneralNotificationTypeId As Integer
      Private _TaskTypeId, _DueDate, _StartDate, _Status, _Priority, _Fulfilled, _AssignedTo As Integer
      Private _FinishDate, _TotalWork, _ActualWork As Integer
      Private _Companies, _Kilometers, _PaymentInformation As Integer
      Private _Created, _CreatedBy, _CustomData, _CreatedBy_Name, _LastEdited, _LastEditedBy, _LastEditedBy_Name, _TaskListId, _Disabled, _HasNotes, _FormId, _EventNumber, _InstanceId As Integer
      ''' <summary>
      ''' Reference columns plus TaskListName and ReferenceDocumentType, which only this map has.
      ''' </summary>
      Private _TaskTypeName, _tableId, _recordId, _documentFileId, _ReferenceDocumentLink, _TaskListName, _ReferenceDocumentType, _IsPrivate, _FileTypeIconId, _FileStatusIconId As Integer


      ''' <summary>
      ''' Same base-class handover as the other three maps.
      ''' </summary>
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Every name here must appear in the result set of Notification_LoadAllByList.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' Each name must exist in Notification_LoadAllByList's result set; a renamed column breaks
        ' the list load.
        _NotificationId = GartaNiaDB.SQLDataReader.GetOrdinal("NotificationId")
        _Subject = GartaNiaDB.SQLDataReader.GetOrdinal("Subject")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _GeneralNotificationTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("GeneralNotificationTypeId")
        _TaskTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TaskTypeId")
        _DueDate = GartaNiaDB.SQLDataReader.GetOrdinal("DueDate")
        _StartDate = GartaNiaDB.SQLDataReader.GetOrdinal("StartDate")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _Priority = GartaNiaDB.SQLDataReader.GetOrdinal("Priority")
        _Fulfilled = GartaNiaDB.SQLDataReader.GetOrdinal("Fulfilled")
        _AssignedTo = GartaNiaDB.SQLDataReader.GetOrdinal("AssignedTo")
        _FinishDate = GartaNiaDB.SQLDataReader.GetOrdinal("FinishDate")
        _TotalWork = GartaNiaDB.SQLDataReader.GetOrdinal("TotalWork")
        _ActualWork = GartaNiaDB.SQLDataReader.GetOrdinal("ActualWork")
        _Companies = GartaNiaDB.SQLDataReader.GetOrdinal("Companies")
        _Kilometers = GartaNiaDB.SQLDataReader.GetOrdinal("Kilometers")
        _PaymentInformation = GartaNiaDB.SQLDataReader.GetOrdinal("PaymentInformation")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _TaskListId = GartaNiaDB.SQLDataReader.GetOrdinal("TaskListId")
        _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
        _HasNotes = GartaNiaDB.SQLDataReader.GetOrdinal("HasNotes")
        _FormId = GartaNiaDB.SQLDataReader.GetOrdinal("FormId")
        _EventNumber = GartaNiaDB.SQLDataReader.GetOrdinal("EventNumber")
        _InstanceId = GartaNiaDB.SQLDataReader.GetOrdinal("InstanceId")
        _TaskTypeName = GartaNiaDB.SQLDataReader.GetOrdinal("TaskTypeName")
        _tableId = GartaNiaDB.SQLDataReader.GetOrdinal("tableId")
        _recordId = GartaNiaDB.SQLDataReader.GetOrdinal("recordId")
        _documentFileId = GartaNiaDB.SQLDataReader.GetOrdinal("documentFileId")
        _ReferenceDocumentLink = GartaNiaDB.SQLDataReader.GetOrdinal("ReferenceDocumentLink")
        ' TaskListName and ReferenceDocumentType are resolved only in this map.
        _TaskListName = GartaNiaDB.SQLDataReader.GetOrdinal("TaskListName")
        _ReferenceDocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("ReferenceDocumentType")
        _IsPrivate = GartaNiaDB.SQLDataReader.GetOrdinal("IsPrivate")
        _FileTypeIconId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeIconId")
        _FileStatusIconId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusIconId")
      End Sub

      Public ReadOnly Property NotificationId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_NotificationId)
        End Get
      End Property

      Public ReadOnly Property Subject() As String
        Get
          Return GartaNiaDB.GetString(_Subject)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      ''' <summary>
      ''' Read twice per row: in LoadAllByList to pick the class and in its fill to set Type on the
      ''' object.
      ''' </summary>
      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Public ReadOnly Property GeneralNotificationTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_GeneralNotificationTypeId)
        End Get
      End Property

      Public ReadOnly Property TaskTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TaskTypeId)
        End Get
      End Property

      Public ReadOnly Property DueDate() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_DueDate)
        End Get
      End Property

      Public ReadOnly Property StartDate() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_StartDate)
        End Get
      End Property

      Public ReadOnly Property Status() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property Priority() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Priority)
        End Get
      End Property

      Public ReadOnly Property Fulfilled() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Fulfilled)
        End Get
      End Property

      Public ReadOnly Property AssignedTo() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AssignedTo)
        End Get
      End Property

      Public ReadOnly Property FinishDate() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_FinishDate)
        End Get
      End Property

      Public ReadOnly Property TotalWork() As Double
        Get
          Return GartaNiaDB.GetDouble(_TotalWork)
        End Get
      End Property

      Public ReadOnly Property ActualWork() As Double
        Get
          Return GartaNiaDB.GetDouble(_ActualWork)
        End Get
      End Property

      Public ReadOnly Property Companies() As String
        Get
          Return GartaNiaDB.GetString(_Companies)
        End Get
      End Property

      Public ReadOnly Property Kilometers() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Kilometers)
        End Get
      End Property

      Public ReadOnly Property PaymentInformation() As String
        Get
          Return GartaNiaDB.GetString(_PaymentInformation)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CustomData() As String
        Get
          Return GartaNiaDB.GetString(_CustomData)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property TaskListId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TaskListId)
        End Get
      End Property

      Public ReadOnly Property Disabled() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Disabled)
        End Get
      End Property

      ''' <summary>
      ''' Copied to TaskNotification.HasNotes for task and document-flow rows.
      ''' </summary>
      Public ReadOnly Property HasNotes() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasNotes)
        End Get
      End Property

      Public ReadOnly Property FormId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FormId)
        End Get
      End Property

      Public ReadOnly Property EventNumber() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EventNumber)
        End Get
      End Property

      Public ReadOnly Property InstanceId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_InstanceId)
        End Get
      End Property

      Public ReadOnly Property TaskTypeName() As String
        Get
          Return GartaNiaDB.GetString(_TaskTypeName)
        End Get
      End Property

      ''' <summary>
      ''' Zero or less leaves ReferenceTableId unchanged and selects Case Else in the fill.
      ''' </summary>
      Public ReadOnly Property tableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_tableId)
        End Get
      End Property

      Public ReadOnly Property recordId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_recordId)
        End Get
      End Property

      Public ReadOnly Property documentFileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_documentFileId)
        End Get
      End Property

      ''' <summary>
      ''' The fill stores only whether this is null or empty, as ReferenceDocumentIsLinked.
      ''' </summary>
      Public ReadOnly Property ReferenceDocumentLink() As String
        Get
          Return GartaNiaDB.GetString(_ReferenceDocumentLink)
        End Get
      End Property

      ''' <summary>
      ''' Copied to the notification's TaskListName; no other load sets it.
      ''' </summary>
      Public ReadOnly Property TaskListName() As String
        Get
          Return GartaNiaDB.GetString(_TaskListName)
        End Get
      End Property

      ''' <summary>
      ''' Read as Integer and copied to ReferenceDocumentType; no other column map has this column.
      ''' </summary>
      Public ReadOnly Property ReferenceDocumentType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ReferenceDocumentType)
        End Get
      End Property

      Public ReadOnly Property IsPrivate() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsPrivate)
        End Get
      End Property

      ''' <summary>
      ''' Copied for both task and document-flow rows in this fill.
      ''' </summary>
      Public ReadOnly Property FileTypeIconId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileTypeIconId)
        End Get
      End Property

      Public ReadOnly Property FileStatusIconId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileStatusIconId)
        End Get
      End Property

    End Class

#End Region

  End Class
End Namespace
