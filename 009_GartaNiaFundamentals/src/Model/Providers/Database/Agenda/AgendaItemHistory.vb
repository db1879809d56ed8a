' Persists and reloads agenda item history records through two SQL Server stored procedures, one
' that saves a record and one that loads every record for an agenda item. Save maps the model's
' properties and enums onto typed parameters and returns the procedure's integer return value.
' Loading goes through a private reader helper that opens the connection and hands it to a
' SqlDataReader. A nested wrapper class caches column ordinals and exposes typed getters for the
' current row. FillProperties copies each row into a new model object, casting the stored integers
' back to their enums.
Imports GartaNia.Fundamentals.Model.Agenda
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Agenda
#Region " AgendaItemHistory "
  ''' <summary>
  ''' Database-backed provider that overrides the base agenda history provider's Save and
  ''' LoadByAgendaItemId with stored procedure calls.
  ''' </summary>
  Public Class AgendaItemHistory
    Inherits Fundamentals.Model.Providers.Agenda.AgendaItemHistory

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' The base Provider property is cast to this namespace's Provider to reach ConnectionString;
    ''' CType throws InvalidCastException if the instance is some other provider type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

    Public Overrides Function Save(agendaItemHistory As Model.Agenda.AgendaItemHistory) As Integer
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("AgendaItemHistory_Save", connection)
      Try
        With command.Parameters
          .Add("@AgendaItemId", SqlDbType.Int).Value = agendaItemHistory.AgendaItemId
          .Add("@CommitteeId", SqlDbType.Int).Value = agendaItemHistory.CommitteeId
          ' Enums travel as their integer values, and FillProperties casts them back with CType,
          ' so both sides depend on the stored integers matching the enum members.
          .Add("@FolderType", SqlDbType.Int).Value = CInt(agendaItemHistory.FolderType)
          .Add("@MeetingId", SqlDbType.Int).Value = agendaItemHistory.MeetingId
          .Add("@Status", SqlDbType.Int).Value = CInt(agendaItemHistory.Status)
          .Add("@UserId", SqlDbType.Int).Value = agendaItemHistory.UserId
          .Add("@UserName", SqlDbType.NVarChar, 50).Value = agendaItemHistory.UserName
          .Add("@ActionDateTime", SqlDbType.DateTime).Value = agendaItemHistory.ActionDateTime
          .Add("@Action", SqlDbType.Int).Value = CInt(agendaItemHistory.Action)

          ' Nothing and an empty title are both stored as NULL, so a title of "" reads back as
          ' whatever GetString yields for NULL rather than as "".
          If Not String.IsNullOrEmpty(agendaItemHistory.MeetingTitle) Then
            .Add("@MeetingTitle", SqlDbType.NVarChar, 300).Value = agendaItemHistory.MeetingTitle
          Else
            .Add("@MeetingTitle", SqlDbType.NVarChar, 300).Value = DBNull.Value
          End If

          ' When IsMeetingStartTimeFilled is False the column gets NULL whatever MeetingStart
          ' holds; only a filled start goes through GetSqlDateOrDBNull.
          If agendaItemHistory.IsMeetingStartTimeFilled Then
            .Add("@MeetingStart", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(agendaItemHistory.MeetingStart)
          Else
            .Add("@MeetingStart", SqlDbType.DateTime).Value = DBNull.Value
          End If

          ' Receives the integer from the procedure's RETURN statement, which is only populated
          ' after ExecuteNonQuery completes; if the procedure returns 42, Save returns 42.
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        End With

        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        command.ExecuteNonQuery()

        Return CInt(command.Parameters("@ReturnId").Value)
      Catch ex As Exception
        ' Any failure is rethrown as a plain Exception with the same message and the original kept
        ' as InnerException, so callers catching specific SqlException types must look at the
        ' inner exception.
        Throw New Exception(ex.Message, ex)
      Finally
        ' Runs on both success and failure, so the connection opened above is closed either way.
        If connection IsNot Nothing Then
          connection.Close()
        End If
      End Try
    End Function

    ''' <summary>
    ''' Returns an empty list when the procedure yields no rows; each row becomes a new model object
    ''' bound to the same DatabaseProvider.
    ''' </summary>
    Public Overrides Function LoadByAgendaItemId(agendaItemId As Integer) As GartaNiaObjectList(Of Model.Agenda.AgendaItemHistory)
      Dim objectDatas As New GartaNiaObjectList(Of Model.Agenda.AgendaItemHistory)
      Dim data As AgendaItemHistory_LoadByAgendaItemId = Nothing
      Try
        data = New AgendaItemHistory_LoadByAgendaItemId(AgendaItemHistory_LoadByAgendaItemId_DR(agendaItemId))
        Do While data.Read()
          Dim ObjectData As New Model.Agenda.AgendaItemHistory(DatabaseProvider)
          FillProperties(ObjectData, data)
          objectDatas.Add(ObjectData)
        Loop
      Finally
        ' data stays Nothing if the reader or wrapper could not be created, hence the check; the
        ' reader was opened with CloseConnection, so closing it also releases the connection.
        If Not data Is Nothing Then data.Close()
      End Try
      Return objectDatas
    End Function

    ''' <summary>
    ''' Copies one row into a model object; CommitteeName is filled here from the load procedure but
    ''' is not among the values Save sends.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.Agenda.AgendaItemHistory,
                          dr As AgendaItemHistory_LoadByAgendaItemId)
      ObjectData.AgendaItemHistoryId = dr.AgendaItemHistoryId
      ObjectData.AgendaItemId = dr.AgendaItemId
      ObjectData.CommitteeId = dr.CommitteeId
      ObjectData.CommitteeName = dr.CommitteeName
      ObjectData.FolderType = CType(dr.FolderType, AgendaCommitteeChild)
      ObjectData.MeetingId = dr.MeetingId
      ObjectData.Status = CType(dr.Status, Model.Agenda.AgendaMeetingStatus)
      ObjectData.UserId = dr.UserId
      ObjectData.UserName = dr.UserName
      ObjectData.ActionDateTime = dr.ActionDateTime
      ObjectData.Action = CType(dr.Action, AgendaItemHistoryAction)
      ObjectData.MeetingTitle = dr.MeetingTitle
      ObjectData.MeetingStart = dr.MeetingStart
    End Sub

    Private Function AgendaItemHistory_LoadByAgendaItemId_DR(ByVal agendaItemId As Integer) As SqlDataReader
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("AgendaItemHistory_LoadByAgendaItemId", connection)

      command.Parameters.Add("@AgendaItemId", SqlDbType.Int).Value = agendaItemId
      command.CommandType = CommandType.StoredProcedure

      ' The connection is opened outside the Try because on success its ownership passes to the
      ' returned reader.
      connection.Open()
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        ' If ExecuteReader fails no reader exists to close the connection, so it is closed here
        ' before the exception is rethrown unchanged.
        connection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Typed view over the SqlDataReader returned by the load procedure; every getter reads its
    ''' column from the current row.
    ''' </summary>
    Private Class AgendaItemHistory_LoadByAgendaItemId
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' These fields hold column positions, not values, which is why every one is Integer,
      ''' including the ones for string and date columns.
      ''' </summary>
      Private _AgendaItemHistoryId As Integer
      Private _AgendaItemId As Integer
      Private _CommitteeId As Integer
      Private _FolderType As Integer
      Private _MeetingId As Integer
      Private _Status As Integer
      Private _UserId As Integer
      Private _UserName As Integer
      Private _ActionDateTime As Integer
      Private _Action As Integer
      Private _MeetingTitle As Integer
      Private _MeetingStart As Integer
      Private _CommitteeName As Integer

      ''' <summary>
      ''' Resolves each column name to its index once so the property getters can read by position;
      ''' a renamed or missing column makes GetOrdinal throw here rather than on a later read.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _AgendaItemHistoryId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemHistoryId")
        _AgendaItemId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaItemId")
        _CommitteeId = GartaNiaDB.SQLDataReader.GetOrdinal("CommitteeId")
        _FolderType = GartaNiaDB.SQLDataReader.GetOrdinal("FolderType")
        _MeetingId = GartaNiaDB.SQLDataReader.GetOrdinal("MeetingId")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
        _ActionDateTime = GartaNiaDB.SQLDataReader.GetOrdinal("ActionDateTime")
        _Action = GartaNiaDB.SQLDataReader.GetOrdinal("Action")
        _MeetingTitle = GartaNiaDB.SQLDataReader.GetOrdinal("MeetingTitle")
        _MeetingStart = GartaNiaDB.SQLDataReader.GetOrdinal("MeetingStart")
        _CommitteeName = GartaNiaDB.SQLDataReader.GetOrdinal("CommitteeName")
      End Sub

      Public ReadOnly Property AgendaItemHistoryId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AgendaItemHistoryId)
        End Get
      End Property

      Public ReadOnly Property AgendaItemId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AgendaItemId)
        End Get
      End Property

      Public ReadOnly Property CommitteeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CommitteeId)
        End Get
      End Property

      Public ReadOnly Property FolderType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FolderType)
        End Get
      End Property

      Public ReadOnly Property MeetingId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MeetingId)
        End Get
      End Property

      Public ReadOnly Property Status() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property UserId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserId)
        End Get
      End Property

      Public ReadOnly Property UserName() As String
        Get
          Return GartaNiaDB.GetString(_UserName)
        End Get
      End Property

      Public ReadOnly Property ActionDateTime() As Date
        Get
          Return GartaNiaDB.GetDateTime(_ActionDateTime)
        End Get
      End Property

      Public ReadOnly Property Action() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Action)
        End Get
      End Property

      Public ReadOnly Property MeetingTitle() As String
        Get
          Return GartaNiaDB.GetString(_MeetingTitle)
        End Get
      End Property

      Public ReadOnly Property MeetingStart() As Date
        Get
          Return GartaNiaDB.GetDateTime(_MeetingStart)
        End Get
      End Property

      Public ReadOnly Property CommitteeName() As String
        Get
          Return GartaNiaDB.GetString(_CommitteeName)
        End Get
      End Property

    End Class

  End Class
#End Region

End Namespace
