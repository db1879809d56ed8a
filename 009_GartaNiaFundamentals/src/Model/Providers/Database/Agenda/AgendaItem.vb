' Persists agenda items in SQL Server through stored procedures and maps their result rows back
' into agenda item models. Each public operation opens its own connection, runs one named
' procedure, and closes the connection either directly or through a reader opened with
' CommandBehavior.CloseConnection. Reads go through a private function that returns a raw
' SqlDataReader, a private nested wrapper class that resolves column ordinals and exposes typed
' columns, and a matching FillProperties overload that copies one row into a model. Save can also
' write a history record, which depends on loading the item's previous state before the stored
' procedure runs.
Imports Microsoft.Data

Namespace Model.Providers.Database.Agenda

  ''' <summary>
  ''' Database implementation of the agenda item provider; it overrides the base class's persistence
  ''' operations and keeps no state of its own beyond the provider handed to the constructor.
  ''' </summary>
  Public Class AgendaItem
    Inherits GartaNia.Fundamentals.Model.Providers.Agenda.AgendaItem

    ''' <summary>
    ''' Typed view of the inherited Provider, needed for ConnectionString, UserId and CurrentUser;
    ''' CType throws InvalidCastException if the instance was built with a provider of another type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

    ''' <summary>
    ''' The provider is passed straight to the base class, and DatabaseProvider reads it back from
    ''' there.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Inserts or updates one item through AgendaItem_Save and returns the id produced by the
    ''' procedure's return value; with logAction set it may also write a history record comparing
    ''' the item before and after the save.
    ''' </summary>
    Overrides Function Save(ByVal agendaItem As Model.Agenda.AgendaItem, ByVal logAction As Boolean, ByVal action As Enums.AgendaItemHistoryAction) As Integer
      ' Stays Nothing for new items (id 0) and when logging is off, which makes
      ' NeedCreateAgendaItemHistory decide only on the action.
      Dim oldAgendaItem As Model.Agenda.AgendaItem = Nothing
      ' The previous state has to be read before the save runs, because afterwards the database
      ' already holds the new values and every comparison would come out equal.
      If (logAction = True AndAlso agendaItem.AgendaItemId > 0) Then
        oldAgendaItem = LoadById(agendaItem.AgendaItemId)
      End If

      ' A fresh connection for each call; it is only opened further down, so the Finally block's
      ' Close is harmless when an earlier step throws.
      Dim sqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand = New SqlClient.SqlCommand("AgendaItem_Save", sqlConnection)
      Try
        With sqlCommand.Parameters
          ' An id of 0 is sent as is; the return value read below is what gives a newly inserted
          ' row its id.
          .Add("@AgendaItemId", SqlDbType.Int).Value = agendaItem.AgendaItemId
          .Add("@FileId", SqlDbType.Int).Value = agendaItem.FileId
          .Add("@CommitteeId", SqlDbType.Int).Value = agendaItem.CommitteeId
          ' Enums go to the database as their underlying integers and are cast back the same way
          ' in FillProperties.
          .Add("@FolderType", SqlDbType.Int).Value = CInt(agendaItem.FolderType)
          .Add("@MeetingId", SqlDbType.Int).Value = agendaItem.MeetingId
          .Add("@DocumentId", SqlDbType.Int).Value = agendaItem.DocumentId
          .Add("@DocumentVersionId", SqlDbType.Int).Value = agendaItem.DocumentVersionId
          .Add("@FamilyAgendaItemId", SqlDbType.Int).Value = agendaItem.FamilyAgendaItemId
          .Add("@AgendaType", SqlDbType.Int).Value = CInt(agendaItem.AgendaItemType)
          .Add("@LockedType", SqlDbType.Int).Value = CInt(agendaItem.LockedType)
          ' With an explicit size of 300, SqlClient cuts longer string values down to 300
          ' characters instead of failing.
          .Add("@Title", SqlDbType.NVarChar, 300).Value = agendaItem.Title
          .Add("@Description", SqlDbType.NVarChar).Value = agendaItem.Description
          .Add("@Responsible", SqlDbType.Int).Value = agendaItem.Responsible
          .Add("@decisionId", SqlDbType.NVarChar).Value = agendaItem.DecisionId
          .Add("@ClosedTitle", SqlDbType.NVarChar, 300).Value = agendaItem.ClosedTitle
          .Add("@FixedAgendaItemId", SqlDbType.Int).Value = agendaItem.FixedAgendaItemId
          .Add("@PageBreak", SqlDbType.Bit).Value = agendaItem.PageBreak
          ' The acting user comes from the provider, not from the item, so the same item saved
          ' under another provider records another user.
          .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
          ' Holds the stored procedure's RETURN value after execution; it is the only output the
          ' method reads.
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        sqlCommand.CommandType = CommandType.StoredProcedure

        ' ExecuteNonQuery runs the whole procedure; nothing is read back except the return value
        ' parameter.
        sqlConnection.Open()
        sqlCommand.ExecuteNonQuery()

        ' CInt fails if the procedure returns no value, since the parameter then holds DBNull, and
        ' the error is rewrapped by the Catch below.
        Dim newAgendaItemId = CInt(sqlCommand.Parameters("@ReturnId").Value)

        ' Writing the id back onto the caller's object means a newly inserted item carries its
        ' real id afterwards and history is recorded against it. Example: saving an item with id 0
        ' that the procedure returns as 42 leaves agendaItem.AgendaItemId = 42.
        agendaItem.AgendaItemId = newAgendaItemId
        ' History is written only after the save succeeded; if the save throws, no history record
        ' is created.
        If (logAction = True) Then
          CreateAgendaItemHistory(agendaItem, oldAgendaItem, action)
        End If

        Return newAgendaItemId
      Catch ex As System.Exception
        Throw New Exception(ex.Message, ex)
      Finally
        If sqlConnection IsNot Nothing Then
          sqlConnection.Close()
        End If
      End Try
    End Function

    ''' <summary>
    ''' Builds one history record from the saved item and saves it, enriching it with meeting
    ''' details and the acting user's display name when those can be loaded.
    ''' </summary>
    Private Sub CreateAgendaItemHistory(ByVal newAgendaItem As Model.Agenda.AgendaItem, ByVal oldAgendaItem As Model.Agenda.AgendaItem, ByVal action As Enums.AgendaItemHistoryAction)
      ' When this returns False nothing at all is loaded or written.
      If (NeedCreateAgendaItemHistory(newAgendaItem, oldAgendaItem, action)) Then
        Dim newHistory = New Model.Agenda.AgendaItemHistory(DatabaseProvider)
        newHistory.AgendaItemId = newAgendaItem.AgendaItemId
        newHistory.CommitteeId = newAgendaItem.CommitteeId
        newHistory.FolderType = newAgendaItem.FolderType
        newHistory.MeetingId = newAgendaItem.MeetingId
        ' Meeting status, title and start are filled only for items placed in a meeting (MeetingId
        ' > 0) whose meeting can be loaded; otherwise they keep whatever the new history object
        ' starts with.
        If (newHistory.MeetingId > 0) Then
          Dim meeting = Model.Agenda.AgendaMeeting.LoadById(DatabaseProvider, newAgendaItem.MeetingId, False)
          If (meeting IsNot Nothing) Then
            newHistory.Status = meeting.Status
            newHistory.MeetingTitle = meeting.Title
            newHistory.MeetingStart = meeting.Start
          End If
        End If
        newHistory.UserId = DatabaseProvider.UserId
        ' The user name is stored as text on the record, so later renames do not change it; when
        ' the user cannot be loaded an empty string is stored instead of Nothing.
        Dim userInformation = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, DatabaseProvider.UserId)
        If (userInformation IsNot Nothing) Then
          newHistory.UserName = userInformation.DisplayName
        Else
          newHistory.UserName = String.Empty
        End If
        ' Time is recorded in UTC, so readers of the history have to convert it for display.
        newHistory.ActionDateTime = DateTime.UtcNow
        newHistory.Action = action
        newHistory.Save()
      End If
    End Sub

    ''' <summary>
    ''' Decides whether a save is worth a history entry: any change of folder type, committee or
    ''' meeting between old and new state, or any of four actions that are always logged. Example:
    ''' old CommitteeId 5, new 7, action not in the list gives True; the same item with no change
    ''' and action PageBreakChanged also gives True.
    ''' </summary>
    Private Function NeedCreateAgendaItemHistory(ByVal newAgendaItem As Model.Agenda.AgendaItem, ByVal oldAgendaItem As Model.Agenda.AgendaItem, ByVal action As Enums.AgendaItemHistoryAction) As Boolean
      Dim result = False
      ' The field comparison needs both states, so for a new item (old is Nothing) only the action
      ' check below can produce True.
      If (newAgendaItem IsNot Nothing AndAlso oldAgendaItem IsNot Nothing) Then
        ' The ElseIf chain stops at the first difference; all three branches give the same result,
        ' so their order only affects how many fields are compared.
        If (newAgendaItem.FolderType <> oldAgendaItem.FolderType) Then
          result = True
        ElseIf (newAgendaItem.CommitteeId <> oldAgendaItem.CommitteeId) Then
          result = True
        ElseIf (newAgendaItem.MeetingId <> oldAgendaItem.MeetingId) Then
          result = True
        End If
      End If
      ' This check runs even when the comparison already returned True, and it can only turn the
      ' result on, never off.
      If (newAgendaItem IsNot Nothing) Then
        If (action = Enums.AgendaItemHistoryAction.AddAgendaItem OrElse action = Enums.AgendaItemHistoryAction.MoveToMeeting OrElse action = Enums.AgendaItemHistoryAction.Copy OrElse action = Enums.AgendaItemHistoryAction.PageBreakChanged) Then
          result = True
        End If
      End If

      Return result
    End Function

    ''' <summary>
    ''' Returns the item with the given id, or Nothing when the procedure returns no row; only the
    ''' first row is read.
    ''' </summary>
    Overrides Function LoadById(ByVal agendaItemId As Integer) As Model.Agenda.AgendaItem
      Dim returnObject As Model.Agenda.AgendaItem = Nothing
      Dim dr As AgendaItemLoadById = Nothing
      Try
        ' The wrapper takes over the raw reader; from here on closing the wrapper in Finally is
        ' what releases it.
        dr = New AgendaItemLoadById(AgendaItemLoadById_DR(agendaItemId))
        ' Read advances to the first row; a False result leaves returnObject as Nothing.
        If (dr.Read() = True) Then
          returnObject = New Model.Agenda.AgendaItem(DatabaseProvider)
          FillProperties(returnObject, dr)
        End If
      Finally
        ' dr is still Nothing when the reader function threw, so the guard avoids a
        ' NullReferenceException that would hide the original error.
        If (dr IsNot Nothing) Then dr.Close()
      End Try

      Return returnObject
    End Function

    ''' <summary>
    ''' Copies a full row from AgendaItem_LoadById into the model and also loads the responsible
    ''' user, so each call costs one extra user lookup.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As Model.Agenda.AgendaItem, ByVal dr As AgendaItemLoadById)
      objectData.AgendaItemId = dr.AgendaItemId
      ' The integer is cast straight to the enum; an integer with no matching member still
      ' converts without error.
      objectData.AgendaItemType = CType(dr.AgendaType, Enums.AgendaItemType)
      objectData.CommitteeId = dr.CommitteeId
      objectData.CommitteeName = dr.CommitteeName
      objectData.DecisionId = dr.DecisionId
      objectData.Description = dr.Description
      objectData.DocumentId = dr.DocumentId
      objectData.DocumentVersionId = dr.DocumentVersionId
      objectData.FamilyAgendaItemId = dr.FamilyAgendaItemId
      objectData.FileId = dr.FileId
      objectData.FolderType = CType(dr.FolderType, Enums.AgendaCommitteeChild)
      objectData.LockedType = CType(dr.LockedType, Enums.AgendaLockedType)
      objectData.MeetingId = dr.MeetingId
      objectData.Responsible = dr.Responsible
      ' Responsible is filled first because the lookup uses the id already copied onto the model.
      Dim userInformation = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, objectData.Responsible)
      ' When the user is not found, the three user fields stay as the model's defaults; the other
      ' FillProperties overloads set the name to an empty string in that case instead.
      If (userInformation IsNot Nothing) Then
        objectData.ResponsibleUserName = userInformation.DisplayName
        objectData.ResponsibleUserAccount = userInformation.Account
        objectData.ResponsibleUserInitails = userInformation.Initials
      End If
      objectData.Title = dr.Title
      objectData.Sorting = dr.Sorting
      objectData.ClosedTitle = dr.ClosedTitle
      objectData.FixedAgendaItemId = dr.FixedAgendaItemId
      ' PageBreak is read only by this overload; the other item loaders do not set it.
      objectData.PageBreak = dr.PageBreak
    End Sub

    ''' <summary>
    ''' Opens a connection and returns a reader over AgendaItem_LoadById; the caller owns the
    ''' reader, and closing the reader also closes the connection because of
    ''' CommandBehavior.CloseConnection.
    ''' </summary>
    Private Function AgendaItemLoadById_DR(ByVal agendaItemId As Integer) As SqlClient.SqlDataReader
      Dim sqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand = New SqlClient.SqlCommand("AgendaItem_LoadById", sqlConnection)

      sqlCommand.Parameters.Add("@AgendaItemId", SqlDbType.Int).Value = agendaItemId

      sqlCommand.CommandType = CommandType.StoredProcedure

      ' The connection is opened outside the Try, so a failure to open needs no cleanup here.
      sqlConnection.Open()

      Try
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        ' On failure no reader exists to close the connection, so it is closed here before the
        ' exception is rethrown unchanged.
        sqlConnection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Same flow as LoadById, but selects the item by decision id through
    ''' AgendaItem_LoadByDecisionId; Nothing when there is no row, and only the first row is used
    ''' when there are several.
    ''' </summary>
    Overrides Function LoadByDecisionId(ByVal decisionId As Integer) As Model.Agenda.AgendaItem
      Dim returnObject As Model.Agenda.AgendaItem = Nothing
      Dim dr As AgendaItemLoadByDecisionId = Nothing
      Try
        dr = New AgendaItemLoadByDecisionId(AgendaItemLoadByDecisionId_DR(decisionId))
        If (dr.Read() = True) Then
          returnObject = New Model.Agenda.AgendaItem(DatabaseProvider)
          FillProperties(returnObject, dr)
        End If
      Finally
        If (dr IsNot Nothing) Then dr.Close()
      End Try

      Return returnObject
    End Function

    ''' <summary>
    ''' Copies a row from AgendaItem_LoadByDecisionId; unlike the LoadById overload it leaves
    ''' PageBreak, ResponsibleUserAccount and ResponsibleUserInitails unset.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As Model.Agenda.AgendaItem, ByVal dr As AgendaItemLoadByDecisionId)
      objectData.AgendaItemId = dr.AgendaItemId
      objectData.AgendaItemType = CType(dr.AgendaType, Enums.AgendaItemType)
      objectData.CommitteeId = dr.CommitteeId
      objectData.CommitteeName = dr.CommitteeName
      objectData.DecisionId = dr.DecisionId
      objectData.Description = dr.Description
      objectData.DocumentId = dr.DocumentId
      objectData.DocumentVersionId = dr.DocumentVersionId
      objectData.FamilyAgendaItemId = dr.FamilyAgendaItemId
      objectData.FileId = dr.FileId
      objectData.FolderType = CType(dr.FolderType, Enums.AgendaCommitteeChild)
      objectData.LockedType = CType(dr.LockedType, Enums.AgendaLockedType)
      objectData.MeetingId = dr.MeetingId
      objectData.Responsible = dr.Responsible
      ' The responsible user lookup runs once per loaded item.
      Dim userInformation = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, objectData.Responsible)
      If (userInformation IsNot Nothing) Then
        objectData.ResponsibleUserName = userInformation.DisplayName
      Else
        objectData.ResponsibleUserName = String.Empty
      End If
      objectData.Title = dr.Title
      objectData.Sorting = dr.Sorting
      objectData.ClosedTitle = dr.ClosedTitle
      objectData.FixedAgendaItemId = dr.FixedAgendaItemId
    End Sub

    ''' <summary>
    ''' Reader factory for the decision id lookup, with the same ownership rule: the returned reader
    ''' closes the connection when it is closed.
    ''' </summary>
    Private Function AgendaItemLoadByDecisionId_DR(ByVal decisionId As Integer) As SqlClient.SqlDataReader
      Dim sqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand = New SqlClient.SqlCommand("AgendaItem_LoadByDecisionId", sqlConnection)

      sqlCommand.Parameters.Add("@DecisionId", SqlDbType.Int).Value = decisionId

      sqlCommand.CommandType = CommandType.StoredProcedure

      sqlConnection.Open()

      Try
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        sqlConnection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Deletes through AgendaItem_DeleteById, passing the current user's id along with the item id;
    ''' no history record is written here.
    ''' </summary>
    Public Overrides Sub Delete(agendaItemId As Integer)
      Dim sqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand = New SqlClient.SqlCommand("AgendaItem_DeleteById", sqlConnection)
      sqlCommand.Parameters.Add("@AgendaItemId", SqlDbType.Int).Value = agendaItemId
      ' The user id comes from CurrentUser, whereas Save uses DatabaseProvider.UserId.
      sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
      sqlCommand.CommandType = CommandType.StoredProcedure

      sqlConnection.Open()
      ' Only execution sits inside Try; the Finally closes the connection whether the procedure
      ' succeeds or throws, and exceptions reach the caller unwrapped.
      Try
        sqlCommand.ExecuteNonQuery()
      Finally
        sqlConnection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Sends both item ids to AgendaItem_SwitchSorting in a single call, so whatever the procedure
    ''' changes for the pair happens in one database round trip.
    ''' </summary>
    Overrides Sub SwitchSorting(ByVal agendaItemId1 As Integer, ByVal agendaItemId2 As Integer)
      Dim sqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand = New SqlClient.SqlCommand("AgendaItem_SwitchSorting", sqlConnection)
      sqlCommand.Parameters.Add("@AgendaItemId1", SqlDbType.Int).Value = agendaItemId1
      sqlCommand.Parameters.Add("@AgendaItemId2", SqlDbType.Int).Value = agendaItemId2
      sqlCommand.CommandType = CommandType.StoredProcedure

      sqlConnection.Open()
      Try
        sqlCommand.ExecuteNonQuery()
      Finally
        sqlConnection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Writes one sorting value for one item through AgendaItem_SaveSorting.
    ''' </summary>
    Public Overrides Sub SaveSorting(agendaItemId As Integer, sorting As Integer)
      Dim sqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand = New SqlClient.SqlCommand("AgendaItem_SaveSorting", sqlConnection)
      Try
        With sqlCommand.Parameters
          ' This procedure names its id parameter @Id, not @AgendaItemId as the other procedures
          ' do.
          .Add("@Id", SqlDbType.Int).Value = agendaItemId
          .Add("@Sorting", SqlDbType.Int).Value = sorting
        End With
        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlConnection.Open()
        sqlCommand.ExecuteNonQuery()
      Catch ex As System.Exception
        ' Errors are rewrapped in the same way as in Save, keeping the original as the inner
        ' exception.
        Throw New System.Exception(ex.Message, ex)
      Finally
        If sqlConnection IsNot Nothing Then sqlConnection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Saves each item's current Sorting value one at a time; a Nothing or empty list does nothing.
    ''' </summary>
    Public Overrides Sub SaveSorting(agendaItemsList As GartaNiaObjectList(Of Model.Agenda.AgendaItem))
      If (agendaItemsList IsNot Nothing AndAlso agendaItemsList.Count > 0) Then
        ' Each item opens and closes its own connection and no transaction spans the loop, so a
        ' failure partway through leaves the earlier items already saved.
        For Each agendaItem In agendaItemsList
          SaveSorting(agendaItem.AgendaItemId, agendaItem.Sorting)
        Next
      End If
    End Sub

    Public Overrides Function CopyToAdditionalCommittee(agendaItem As Model.Agenda.AgendaItem, newCommitteeId As Integer) As Integer

    End Function

    Public Overrides Function CopyToOutbox(ByVal agendaItemId As Integer) As Integer

    End Function

    Public Overrides Sub MoveToOtherCommitteeDraft(ByVal agendaItemId As Integer, ByVal newCommitteeId As Integer)

    End Sub

    Public Overrides Sub MoveToOtherCommitteeQueue(agendaItemId As Integer, newCommitteeId As Integer)

    End Sub

    Public Overrides Sub MoveToQueue(ByVal agendaItemId As Integer)

    End Sub

    Public Overrides Sub MoveToMeeting(ByVal agendaItemId As Integer, ByVal meetingId As Integer)

    End Sub

    Public Overrides Sub ReturnToDraftFolder(ByVal agendaItemId As Integer)

    End Sub

    Public Overrides Sub ReturnToQueue(agendaItemId As Integer)

    End Sub

    ''' <summary>
    ''' Returns one FixedAgendaItemForImport per row that AgendaItem_LoadFixedItemsForImport yields
    ''' for the committee, meeting and current user; the list is empty, not Nothing, when there are
    ''' no rows.
    ''' </summary>
    Public Overrides Function LoadFixedItemsForImport(ByVal committeeId As Integer, ByVal meetingId As Integer) As GartaNiaObjectList(Of Model.Agenda.FixedAgendaItemForImport)
      Dim returnObjectList = New GartaNiaObjectList(Of Model.Agenda.FixedAgendaItemForImport)
      Dim dr As AgendaItem_LoadFixedItemsForImport = Nothing
      Try
        dr = New AgendaItem_LoadFixedItemsForImport(AgendaItem_LoadFixedItemsForImport_DR(committeeId, meetingId))
        ' Each row gets a new object, so the items in the list never share state.
        While (dr.Read() = True)
          Dim objectData = New Model.Agenda.FixedAgendaItemForImport
          FillProperties(objectData, dr)
          returnObjectList.Add(objectData)
        End While
      Finally
        If (dr IsNot Nothing) Then dr.Close()
      End Try

      Return returnObjectList
    End Function

    ''' <summary>
    ''' Copies only the five import columns; no user lookup happens here.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As Model.Agenda.FixedAgendaItemForImport, ByVal dr As AgendaItem_LoadFixedItemsForImport)
      objectData.AgendaItemId = dr.AgendaItemId
      objectData.DocumentId = dr.DocumentId
      objectData.Title = dr.Title
      objectData.Extension = dr.Extension
      objectData.AlreadyImportedAgendaItemId = dr.AlreadyImportedAgendaItemId
    End Sub

    ''' <summary>
    ''' Also passes the current user's id to the procedure; the returned reader owns the connection,
    ''' as with the other reader functions.
    ''' </summary>
    Private Function AgendaItem_LoadFixedItemsForImport_DR(ByVal committeeId As Integer, ByVal meetingId As Integer) As SqlClient.SqlDataReader
      Dim sqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand = New SqlClient.SqlCommand("AgendaItem_LoadFixedItemsForImport", sqlConnection)

      sqlCommand.Parameters.Add("@CommitteeId", SqlDbType.Int).Value = committeeId
      sqlCommand.Parameters.Add("@MeetingId", SqlDbType.Int).Value = meetingId
      sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
      sqlCommand.CommandType = CommandType.StoredProcedure

      sqlConnection.Open()

      Try
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        sqlConnection.Close()
        Throw
      End Try
    End Function

    Public Overrides Function ImportFixedItem(meetingId As Integer, item As Model.Agenda.FixedAgendaItemForImport) As Integer

    End Function

    ''' <summary>
    ''' Returns every item AgendaItem_LoadOriginatedInCase yields for the meeting and current user,
    ''' as an empty list when there are none.
    ''' </summary>
    Public Overrides Function LoadOriginatedInCase(ByVal meetingId As Integer) As GartaNiaObjectList(Of Model.Agenda.AgendaItem)
      Dim returnObjectList = New GartaNiaObjectList(Of Model.Agenda.AgendaItem)
      Dim dr As AgendaItem_LoadOriginatedInCase = Nothing
      Try
        ' Built with the provider, unlike the import objects, because FillProperties needs it for
        ' the user lookup and the items belong to this provider.
        dr = New AgendaItem_LoadOriginatedInCase(AgendaItem_LoadOriginatedInCase_DR(meetingId))
        While (dr.Read() = True)
          Dim objectData = New Model.Agenda.AgendaItem(DatabaseProvider)
          FillProperties(objectData, dr)
          returnObjectList.Add(objectData)
        End While
      Finally
        If (dr IsNot Nothing) Then dr.Close()
      End Try

      Return returnObjectList
    End Function

    ''' <summary>
    ''' Copies a row from AgendaItem_LoadOriginatedInCase; CommitteeName and PageBreak are not part
    ''' of this result and stay unset.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As Model.Agenda.AgendaItem, ByVal dr As AgendaItem_LoadOriginatedInCase)
      objectData.AgendaItemId = dr.AgendaItemId
      objectData.AgendaItemType = CType(dr.AgendaType, Enums.AgendaItemType)
      objectData.CommitteeId = dr.CommitteeId
      objectData.DecisionId = dr.DecisionId
      objectData.Description = dr.Description
      objectData.DocumentId = dr.DocumentId
      objectData.DocumentVersionId = dr.DocumentVersionId
      objectData.FamilyAgendaItemId = dr.FamilyAgendaItemId
      objectData.FileId = dr.FileId
      objectData.FolderType = CType(dr.FolderType, Enums.AgendaCommitteeChild)
      objectData.LockedType = CType(dr.LockedType, Enums.AgendaLockedType)
      objectData.MeetingId = dr.MeetingId
      objectData.Responsible = dr.Responsible
      ' One user lookup per row, so a meeting with n items costs n extra lookups after the
      ' procedure call.
      Dim userInformation = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, objectData.Responsible)
      If (userInformation IsNot Nothing) Then
        objectData.ResponsibleUserName = userInformation.DisplayName
      Else
        objectData.ResponsibleUserName = String.Empty
      End If
      objectData.Title = dr.Title
      objectData.Sorting = dr.Sorting
      objectData.ClosedTitle = dr.ClosedTitle
      objectData.FixedAgendaItemId = dr.FixedAgendaItemId

    End Sub

    ''' <summary>
    ''' Reader factory for LoadOriginatedInCase; it closes the connection itself only if
    ''' ExecuteReader throws.
    ''' </summary>
    Private Function AgendaItem_LoadOriginatedInCase_DR(ByVal meetingId As Integer) As SqlClient.SqlDataReader
      Dim sqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand = New SqlClient.SqlCommand("AgendaItem_LoadOriginatedInCase", sqlConnection)

      sqlCommand.Parameters.Add("@MeetingId", SqlDbType.Int).Value = meetingId
      sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
      sqlCommand.CommandType = CommandType.StoredProcedure

      sqlConnection.Open()

      Try
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        sqlConnection.Close()
        Throw
      End Try
    End Function

    Public Overrides Sub JournalizeDecision(ByVal agendaItemId As Integer)

    End Sub

#Region "Stored procedure wrappers"

    ''' <summary>
    ''' Typed view over one AgendaItem_LoadById result row; the base class holds the reader, and the
    ''' properties always read the row the reader currently points at.
    ''' </summary>
    Private Class AgendaItemLoadById
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Looks up each column's position by name once, so the getters can read by index;
      ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if the procedure stops returning
      ''' any of these columns.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
        _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
        _CommitteeId = GartaNiaDB.SQLDataReader.GetOrdinal("CommitteeId")
        _FolderType = GartaNiaDB.SQLDataReader.GetOrdinal("FolderType")
        _MeetingId = GartaNiaDB.SQLDataReader.GetOrdinal("MeetingId")
        _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
        _DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
        _FamilyAgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("FamilyAgendaItemId")
        _AgendaType = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaType")
        _LockedType = GartaNiaDB.SQLDataReader.GetOrdinal("LockedType")
        _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
        _DecisionId = GartaNiaDB.SQLDataReader.GetOrdinal("DecisionId")
        _Sorting = GartaNiaDB.SQLDataReader.GetOrdinal("Sorting")
        _ClosedTitle = GartaNiaDB.SQLDataReader.GetOrdinal("ClosedTitle")
        _FixedAgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("FixedAgendaItemId")
        _CommitteeName = GartaNiaDB.SQLDataReader.GetOrdinal("CommitteeName")
        _PageBreak = GartaNiaDB.SQLDataReader.GetOrdinal("PageBreak")
      End Sub

      ''' <summary>
      ''' Each underscore field holds a column ordinal, not a value; the property of the same name
      ''' reads that column from the current row.
      ''' </summary>
      Dim _AgendaItemId As Integer
      ReadOnly Property AgendaItemId() As Integer
        Get
          ' Every getter delegates to GartaNiaDB, so how NULL columns are turned into values is
          ' decided there, not here.
          Return GartaNiaDB.GetInteger(_AgendaItemId)
        End Get
      End Property

      Dim _FileId As Integer
      ReadOnly Property FileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileId)
        End Get
      End Property

      Dim _CommitteeId As Integer
      ReadOnly Property CommitteeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CommitteeId)
        End Get
      End Property

      Dim _FolderType As Integer
      ReadOnly Property FolderType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FolderType)
        End Get
      End Property

      Dim _MeetingId As Integer
      ReadOnly Property MeetingId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MeetingId)
        End Get
      End Property

      Dim _DocumentId As Integer
      ReadOnly Property DocumentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentId)
        End Get
      End Property

      Dim _DocumentVersionId As Integer
      ReadOnly Property DocumentVersionId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentVersionId)
        End Get
      End Property

      Dim _FamilyAgendaItemId As Integer
      ReadOnly Property FamilyAgendaItemId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FamilyAgendaItemId)
        End Get
      End Property

      Dim _AgendaType As Integer
      ReadOnly Property AgendaType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AgendaType)
        End Get
      End Property

      Dim _LockedType As Integer
      ReadOnly Property LockedType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LockedType)
        End Get
      End Property

      Dim _Title As Integer
      ReadOnly Property Title() As String
        Get
          Return GartaNiaDB.GetString(_Title)
        End Get
      End Property

      Dim _Description As Integer
      ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Dim _Responsible As Integer
      ReadOnly Property Responsible() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Responsible)
        End Get
      End Property

      Dim _DecisionId As Integer
      ReadOnly Property DecisionId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DecisionId)
        End Get
      End Property

      Dim _Sorting As Integer
      ReadOnly Property Sorting As Integer
        Get
          Return GartaNiaDB.GetInteger(_Sorting)
        End Get
      End Property

      Dim _ClosedTitle As Integer
      ReadOnly Property ClosedTitle As String
        Get
          Return GartaNiaDB.GetString(_ClosedTitle)
        End Get
      End Property

      Dim _FixedAgendaItemId As Integer
      ReadOnly Property FixedAgendaItemId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FixedAgendaItemId)
        End Get
      End Property

      Dim _CommitteeName As Integer
      ReadOnly Property CommitteeName As String
        Get
          Return GartaNiaDB.GetString(_CommitteeName)
        End Get
      End Property

      Dim _PageBreak As Integer
      ''' <summary>
      ''' The only Boolean column; it exists in this wrapper alone, which is why only the LoadById
      ''' path can fill PageBreak.
      ''' </summary>
      ReadOnly Property PageBreak As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_PageBreak)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Row wrapper for AgendaItem_LoadByDecisionId; it has the same columns as the LoadById wrapper
    ''' except PageBreak.
    ''' </summary>
    Private Class AgendaItemLoadByDecisionId
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' The set of names here has to match the procedure's result columns exactly, since a missing
      ''' name fails on lookup.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
        _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
        _CommitteeId = GartaNiaDB.SQLDataReader.GetOrdinal("CommitteeId")
        _FolderType = GartaNiaDB.SQLDataReader.GetOrdinal("FolderType")
        _MeetingId = GartaNiaDB.SQLDataReader.GetOrdinal("MeetingId")
        _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
        _DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
        _FamilyAgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("FamilyAgendaItemId")
        _AgendaType = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaType")
        _LockedType = GartaNiaDB.SQLDataReader.GetOrdinal("LockedType")
        _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
        _DecisionId = GartaNiaDB.SQLDataReader.GetOrdinal("DecisionId")
        _Sorting = GartaNiaDB.SQLDataReader.GetOrdinal("Sorting")
        _ClosedTitle = GartaNiaDB.SQLDataReader.GetOrdinal("ClosedTitle")
        _FixedAgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("FixedAgendaItemId")
        _CommitteeName = GartaNiaDB.SQLDataReader.GetOrdinal("CommitteeName")
      End Sub

      ''' <summary>
      ''' Ordinal of the AgendaItemId column, resolved in GetOrdinal above.
      ''' </summary>
      Dim _AgendaItemId As Integer
      ReadOnly Property AgendaItemId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AgendaItemId)
        End Get
      End Property

      Dim _FileId As Integer
      ReadOnly Property FileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileId)
        End Get
      End Property

      Dim _CommitteeId As Integer
      ReadOnly Property CommitteeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CommitteeId)
        End Get
      End Property

      Dim _FolderType As Integer
      ReadOnly Property FolderType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FolderType)
        End Get
      End Property

      Dim _MeetingId As Integer
      ReadOnly Property MeetingId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MeetingId)
        End Get
      End Property

      Dim _DocumentId As Integer
      ReadOnly Property DocumentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentId)
        End Get
      End Property

      Dim _DocumentVersionId As Integer
      ReadOnly Property DocumentVersionId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentVersionId)
        End Get
      End Property

      Dim _FamilyAgendaItemId As Integer
      ReadOnly Property FamilyAgendaItemId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FamilyAgendaItemId)
        End Get
      End Property

      Dim _AgendaType As Integer
      ReadOnly Property AgendaType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AgendaType)
        End Get
      End Property

      Dim _LockedType As Integer
      ReadOnly Property LockedType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LockedType)
        End Get
      End Property

      Dim _Title As Integer
      ReadOnly Property Title() As String
        Get
          Return GartaNiaDB.GetString(_Title)
        End Get
      End Property

      Dim _Description As Integer
      ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Dim _Responsible As Integer
      ReadOnly Property Responsible() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Responsible)
        End Get
      End Property

      Dim _DecisionId As Integer
      ReadOnly Property DecisionId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DecisionId)
        End Get
      End Property

      Dim _Sorting As Integer
      ReadOnly Property Sorting As Integer
        Get
          Return GartaNiaDB.GetInteger(_Sorting)
        End Get
      End Property

      Dim _ClosedTitle As Integer
      ReadOnly Property ClosedTitle As String
        Get
          Return GartaNiaDB.GetString(_ClosedTitle)
        End Get
      End Property

      Dim _FixedAgendaItemId As Integer
      ReadOnly Property FixedAgendaItemId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FixedAgendaItemId)
        End Get
      End Property

      Dim _CommitteeName As Integer
      ReadOnly Property CommitteeName As String
        Get
          Return GartaNiaDB.GetString(_CommitteeName)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Row wrapper for the fixed item import query, exposing only the five columns that
    ''' FixedAgendaItemForImport needs.
    ''' </summary>
    Private Class AgendaItem_LoadFixedItemsForImport
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves the five import columns by name; any other columns the procedure returns are
      ''' ignored.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
        _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
        _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
        _AlreadyImportedAgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AlreadyImportedAgendaItemId")
      End Sub

      Dim _AgendaItemId As Integer
      ReadOnly Property AgendaItemId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AgendaItemId)
        End Get
      End Property

      Dim _DocumentId As Integer
      ReadOnly Property DocumentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentId)
        End Get
      End Property

      Dim _Title As Integer
      ReadOnly Property Title() As String
        Get
          Return GartaNiaDB.GetString(_Title)
        End Get
      End Property


      Dim _Extension As Integer
      ReadOnly Property Extension() As String
        Get
          Return GartaNiaDB.GetString(_Extension)
        End Get
      End Property

      ''' <summary>
      ''' Ordinal of the AlreadyImportedAgendaItemId column, which FillProperties copies onto the
      ''' import object unchanged.
      ''' </summary>
      Dim _AlreadyImportedAgendaItemId As Integer
      ReadOnly Property AlreadyImportedAgendaItemId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AlreadyImportedAgendaItemId)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Row wrapper for AgendaItem_LoadOriginatedInCase; compared with the LoadById wrapper it has
    ''' neither CommitteeName nor PageBreak.
    ''' </summary>
    Private Class AgendaItem_LoadOriginatedInCase
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' FileId is resolved here even though the matching FillProperties overload does read it, so
      ''' dropping the column from the procedure would break loading.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
        _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
        _CommitteeId = GartaNiaDB.SQLDataReader.GetOrdinal("CommitteeId")
        _FolderType = GartaNiaDB.SQLDataReader.GetOrdinal("FolderType")
        _MeetingId = GartaNiaDB.SQLDataReader.GetOrdinal("MeetingId")
        _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
        _DocumentVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentVersionId")
        _FamilyAgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("FamilyAgendaItemId")
        _AgendaType = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaType")
        _LockedType = GartaNiaDB.SQLDataReader.GetOrdinal("LockedType")
        _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
        _DecisionId = GartaNiaDB.SQLDataReader.GetOrdinal("DecisionId")
        _Sorting = GartaNiaDB.SQLDataReader.GetOrdinal("Sorting")
        _ClosedTitle = GartaNiaDB.SQLDataReader.GetOrdinal("ClosedTitle")
        _FixedAgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("FixedAgendaItemId")
      End Sub

      ''' <summary>
      ''' Ordinal of AgendaItemId in this result set; the index can differ from the other wrappers
      ''' because each is resolved against its own reader.
      ''' </summary>
      Dim _AgendaItemId As Integer
      ReadOnly Property AgendaItemId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AgendaItemId)
        End Get
      End Property

      Dim _FileId As Integer
      ReadOnly Property FileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileId)
        End Get
      End Property

      Dim _CommitteeId As Integer
      ReadOnly Property CommitteeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CommitteeId)
        End Get
      End Property

      Dim _FolderType As Integer
      ReadOnly Property FolderType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FolderType)
        End Get
      End Property

      Dim _MeetingId As Integer
      ReadOnly Property MeetingId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MeetingId)
        End Get
      End Property

      Dim _DocumentId As Integer
      ReadOnly Property DocumentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentId)
        End Get
      End Property

      Dim _DocumentVersionId As Integer
      ReadOnly Property DocumentVersionId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentVersionId)
        End Get
      End Property

      Dim _FamilyAgendaItemId As Integer
      ReadOnly Property FamilyAgendaItemId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FamilyAgendaItemId)
        End Get
      End Property

      Dim _AgendaType As Integer
      ReadOnly Property AgendaType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AgendaType)
        End Get
      End Property

      Dim _LockedType As Integer
      ReadOnly Property LockedType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LockedType)
        End Get
      End Property

      Dim _Title As Integer
      ReadOnly Property Title() As String
        Get
          Return GartaNiaDB.GetString(_Title)
        End Get
      End Property

      Dim _Description As Integer
      ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Dim _Responsible As Integer
      ReadOnly Property Responsible() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Responsible)
        End Get
      End Property

      Dim _DecisionId As Integer
      ReadOnly Property DecisionId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DecisionId)
        End Get
      End Property

      Dim _Sorting As Integer
      ReadOnly Property Sorting As Integer
        Get
          Return GartaNiaDB.GetInteger(_Sorting)
        End Get
      End Property

      Dim _ClosedTitle As Integer
      ReadOnly Property ClosedTitle As String
        Get
          Return GartaNiaDB.GetString(_ClosedTitle)
        End Get
      End Property

      Dim _FixedAgendaItemId As Integer
      ReadOnly Property FixedAgendaItemId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FixedAgendaItemId)
        End Get
      End Property

    End Class

#End Region

  End Class

End Namespace
