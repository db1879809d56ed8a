' Reads and writes agenda committee records in SQL Server through stored procedures named
' AgendaCommittee_ followed by the operation, each call opening its own connection from the
' provider's ConnectionString. Save turns a Model.Agenda.Committee into one parameter per field
' and returns the procedure's RETURN value. LoadById and LoadAll go the other way: they wrap a
' SqlDataReader in the nested CommitteeLoadById class, which resolves column ordinals once by
' name, and FillProperties copies its typed properties onto a model object. Both load paths share
' that wrapper and FillProperties, so the LoadById and LoadAll procedures must return the same
' column set. Delete, CheckName and UpdateName are single commands that each open and close their
' own connection.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database.Agenda

  ''' <summary>
  ''' Database-backed implementation of the agenda committee provider. It declares no fields of its
  ''' own, and each operation opens and closes its own connection, so no connection is kept between
  ''' calls.
  ''' </summary>
  Public Class Committee
    Inherits Providers.Agenda.Committee

    ''' <summary>
    ''' Takes the concrete database provider so that DatabaseProvider below can narrow the inherited
    ''' Provider back to this type for ConnectionString and UserId.
    ''' </summary>
    Public Sub New(provider As GartaNia.Fundamentals.Model.Providers.Database.Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Every query reads ConnectionString, and the writes read UserId, from here. The inherited
    ''' Provider value is returned as a Database.Provider, which relies on the constructor having
    ''' been given one.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Database.Provider
      Get
        Return Me.Provider
      End Get
    End Property

#Region "Delete"

    ''' <summary>
    ''' Runs AgendaCommittee_Delete for one id. The row count from ExecuteNonQuery is ignored, so a
    ''' missing id is only noticed if the procedure raises an error, which reaches the caller
    ''' unchanged.
    ''' </summary>
    Public Overrides Sub Delete(id As Integer)
      Dim _cnDia As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim _cmdDia As New SqlCommand("AgendaCommittee_Delete", _cnDia)

      Try
        ' Parameters are added inside Try, so Finally also covers a failure while the command is
        ' being built. The id is passed as given, with no existence check here.
        _cmdDia.Parameters.Add("@Id", SqlDbType.Int).Value = id
        ' The acting user's id is sent with every delete, taken from the provider rather than from
        ' a parameter of this method.
        _cmdDia.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

        _cmdDia.CommandType = CommandType.StoredProcedure
        _cnDia.Open()
        _cmdDia.ExecuteNonQuery()
      Finally
        ' Close runs whether or not the command succeeded; on a connection that never opened,
        ' Close does nothing.
        _cnDia.Close()
      End Try

    End Sub


#End Region

#Region "Save"

    ''' <summary>
    ''' Sends every editable committee field to AgendaCommittee_Save and returns the procedure's
    ''' integer RETURN value. Id is passed as given, so whether the call inserts or updates is
    ''' decided inside the procedure, not here.
    ''' </summary>
    Public Overrides Function Save(committee As Model.Agenda.Committee) As Integer
      Dim _cnDia As SqlConnection
      Dim _cmdDia As SqlCommand

      _cnDia = New SqlConnection(DatabaseProvider.ConnectionString)
      _cmdDia = New SqlCommand("AgendaCommittee_Save", _cnDia)
      Try
        With _cmdDia.Parameters
          .Add("@Id", SqlDbType.Int).Value = committee.Id
          ' The NVarChar sizes (255 for Name, 2000 for Purpose, 200 for Location, 30 for each
          ' format and label string) bound how much text is sent per value. A string property that
          ' is Nothing is assigned as a plain null rather than DBNull.Value, which SqlClient
          ' treats as a parameter that was not supplied.
          .Add("@Name", SqlDbType.NVarChar, 255).Value = committee.Name
          ' ParentType is converted to its underlying Integer with CInt; Status is assigned as it
          ' is.
          .Add("@ParentType", SqlDbType.Int).Value = CInt(committee.ParentType)
          .Add("@ParentId", SqlDbType.Int).Value = committee.ParentId
          .Add("@Purpose", SqlDbType.NVarChar, 2000).Value = committee.Purpose
          .Add("@Location", SqlDbType.NVarChar, 200).Value = committee.Location
          .Add("@Status", SqlDbType.Int).Value = committee.Status

          ' Internal and external template, format and label settings are sent as largely parallel
          ' blocks with matching names; the external block also carries the publish year range.
          .Add("@InternalTemplateAgenda", SqlDbType.Int).Value = committee.InternalTemplateAgenda
          .Add("@InternalTemplateAgendaItem", SqlDbType.Int).Value = committee.InternalTemplateAgendaItem
          .Add("@InternalTemplateDecision", SqlDbType.Int).Value = committee.InternalTemplateDecision
          .Add("@InternalTemplateOutbox", SqlDbType.Int).Value = committee.InternalTemplateOutbox
          ' The procedure parameter @TemplateDecisionInput is filled from the model's
          ' TemplateDecisionOutput. FillProperties maps the TemplateDecisionInput column back onto
          ' TemplateDecisionOutput, so the pair round-trips as one value.
          .Add("@TemplateDecisionInput", SqlDbType.Int).Value = committee.TemplateDecisionOutput
          .Add("@InternalFormatLanguage", SqlDbType.Int).Value = committee.InternalFormatLanguage
          .Add("@InternalWeekDayFormat", SqlDbType.NVarChar, 30).Value = committee.InternalWeekDayFormat
          .Add("@InternalDateFormat", SqlDbType.NVarChar, 30).Value = committee.InternalDateFormat
          .Add("@InternalHoursFormat", SqlDbType.NVarChar, 30).Value = committee.InternalHoursFormat
          .Add("@InternalAgendaLabel", SqlDbType.NVarChar, 30).Value = committee.InternalAgendaLabel
          .Add("@InternalMinutesLabel", SqlDbType.NVarChar, 30).Value = committee.InternalMinutesLabel
          .Add("@InternalAgendaSupplementLabel", SqlDbType.NVarChar, 30).Value = committee.InternalAgendaSupplementLabel
          .Add("@InternalDecisionLabel", SqlDbType.NVarChar, 30).Value = committee.InternalDecisionLabel
          .Add("@InternalOpenLabel", SqlDbType.NVarChar, 30).Value = committee.InternalOpenLabel
          .Add("@InternalClosedLabel", SqlDbType.NVarChar, 30).Value = committee.InternalClosedLabel
          .Add("@InternalDoubleClosedLabel", SqlDbType.NVarChar, 30).Value = committee.InternalDoubleClosedLabel

          .Add("@ExternalTemplateAgenda", SqlDbType.Int).Value = committee.ExternalTemplateAgenda
          .Add("@ExternalTemplateAgendaItem", SqlDbType.Int).Value = committee.ExternalTemplateAgendaItem
          .Add("@ExternalTemplateDecision", SqlDbType.Int).Value = committee.ExternalTemplateDecision
          .Add("@ExternalTemplateOutbox", SqlDbType.Int).Value = committee.ExternalTemplateOutbox
          .Add("@ExternalFormatLanguage", SqlDbType.Int).Value = committee.ExternalFormatLanguage
          .Add("@ExternalWeekDayFormat", SqlDbType.NVarChar, 30).Value = committee.ExternalWeekDayFormat
          .Add("@ExternalDateFormat", SqlDbType.NVarChar, 30).Value = committee.ExternalDateFormat
          .Add("@ExternalHoursFormat", SqlDbType.NVarChar, 30).Value = committee.ExternalHoursFormat
          .Add("@ExternalAgendaLabel", SqlDbType.NVarChar, 30).Value = committee.ExternalAgendaLabel
          .Add("@ExternalMinutesLabel", SqlDbType.NVarChar, 30).Value = committee.ExternalMinutesLabel
          .Add("@ExternalAgendaSupplementLabel", SqlDbType.NVarChar, 30).Value = committee.ExternalAgendaSupplementLabel
          .Add("@ExternalDecisionLabel", SqlDbType.NVarChar, 30).Value = committee.ExternalDecisionLabel
          .Add("@ExternalOpenLabel", SqlDbType.NVarChar, 30).Value = committee.ExternalOpenLabel
          .Add("@ExternalClosedLabel", SqlDbType.NVarChar, 30).Value = committee.ExternalClosedLabel
          .Add("@ExternalDoubleClosedLabel", SqlDbType.NVarChar, 30).Value = committee.ExternalDoubleClosedLabel
          ' The publish year range is passed through as given; nothing here requires
          ' ExternalPublishFromYear to be less than or equal to ExternalPublishToYear.
          .Add("@ExternalPublishFromYear", SqlDbType.Int).Value = committee.ExternalPublishFromYear
          .Add("@ExternalPublishToYear", SqlDbType.Int).Value = committee.ExternalPublishToYear

          ' Boolean model flags map directly onto Bit parameters: True is sent as 1 and False as
          ' 0.
          .Add("@MakeAlertsForParticipants", SqlDbType.Bit).Value = committee.MakeAlertsForParticipants
          .Add("@DesktopAlerts", SqlDbType.Bit).Value = committee.DesktopAlerts
          .Add("@JournalizeAlerts", SqlDbType.Bit).Value = committee.JournalizeAlerts
          .Add("@JournalizeDesktopAlerts", SqlDbType.Bit).Value = committee.JournalizeDesktopAlerts
          .Add("@EnableExternalPublishing", SqlDbType.Bit).Value = committee.EnableExternalPublishing
          .Add("@EnableInternalPublishing", SqlDbType.Bit).Value = committee.EnableInternalPublishing
          .Add("@EnableFirstAgendaPublishing", SqlDbType.Bit).Value = committee.EnableFirstAgendaPublishing

          ' Each minutes location is sent as an id plus a node type, once each for the open,
          ' closed and double-closed variants.
          .Add("MinutesLocationOpen_Id", SqlDbType.Int).Value = committee.MinutesLocationOpen_Id
          .Add("MinutesLocationOpen_NodeType", SqlDbType.Int).Value = committee.MinutesLocationOpen_NodeType
          .Add("MinutesLocationClosed_Id", SqlDbType.Int).Value = committee.MinutesLocationClosed_Id
          .Add("MinutesLocationClosed_NodeType", SqlDbType.Int).Value = committee.MinutesLocationClosed_NodeType
          .Add("MinutesLocationDoubleClosed_Id", SqlDbType.Int).Value = committee.MinutesLocationDoubleClosed_Id
          .Add("MinutesLocationDoubleClosed_NodeType", SqlDbType.Int).Value = committee.MinutesLocationDoubleClosed_NodeType

          ' The acting user comes from the provider, as in Delete.
          .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
          ' A ReturnValue parameter captures the integer from the procedure's RETURN statement and
          ' is filled in only after execution completes.
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        _cmdDia.CommandType = CommandType.StoredProcedure
        _cnDia.Open()
        _cmdDia.ExecuteNonQuery()

        ' The value is read before Finally closes the connection. For example, a procedure ending
        ' with RETURN 42 makes this method return 42, and a procedure with no explicit RETURN
        ' value yields 0.
        Return CType(_cmdDia.Parameters.Item("@ReturnId").Value, Integer)

      Catch ex As Exception
        ' Any failure, including a SqlException, is rewrapped as a plain Exception with the same
        ' message and the original as InnerException. Callers that need the specific exception
        ' type must inspect InnerException.
        Throw New Exception(ex.Message, ex)
      Finally
        ' Close runs on success, on the rethrow path, and after Return has already captured its
        ' value.
        If (Not _cnDia Is Nothing) Then
          _cnDia.Close()
        End If
      End Try
    End Function

#End Region

#Region "LoadById"

    ''' <summary>
    ''' Loads one committee by id and returns Nothing when the procedure yields no row. Only the
    ''' first row is read, even if more come back.
    ''' </summary>
    Public Overrides Function LoadById(id As Integer) As Model.Agenda.Committee
      Dim committee As Model.Agenda.Committee
      Dim reader As CommitteeLoadById

      Try
        ' The helper opens the connection and returns a SqlDataReader created with
        ' CloseConnection, so from here on closing the reader is what releases the connection.
        reader = New CommitteeLoadById(CommitteeLoadById_DR(id))
        ' Read returns False for an empty result, which is the not-found case for this id.
        If (reader.Read) Then
          committee = New Model.Agenda.Committee(DatabaseProvider)
          ' FillProperties copies the current row onto the new object, so it must run while the
          ' reader is still positioned on that row, before Close.
          FillProperties(committee, reader)
        End If
      Finally
        ' If the helper threw before returning, reader is still Nothing and there is nothing to
        ' close. Otherwise this Close is what ends the connection that was opened with
        ' CloseConnection.
        If Not reader Is Nothing Then
          reader.Close()
        End If
      End Try

      Return committee
    End Function

    ''' <summary>
    ''' Typed view over a committee result set. GetOrdinal stores each column's position once, and
    ''' the read-only properties then fetch the current row's value at that position through
    ''' GartaNiaDB. LoadById and LoadAll both use it, so both procedures must return every column
    ''' named in GetOrdinal.
    ''' </summary>
    Private Class CommitteeLoadById
      Inherits Provider.StoredProcedureWrapperBase
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Columns are looked up by name, so their order in the result set does not matter, but every
      ''' name here must be present. ExternalFormatLanguage, for example, is resolved among the
      ''' alert flags yet works wherever the procedure places it.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _Sorting = GartaNiaDB.SQLDataReader.GetOrdinal("Sorting")
        _Purpose = GartaNiaDB.SQLDataReader.GetOrdinal("Purpose")
        _Location = GartaNiaDB.SQLDataReader.GetOrdinal("Location")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _InternalTemplateAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("InternalTemplateAgenda")
        _InternalTemplateAgendaItem = GartaNiaDB.SQLDataReader.GetOrdinal("InternalTemplateAgendaItem")
        _InternalTemplateDecision = GartaNiaDB.SQLDataReader.GetOrdinal("InternalTemplateDecision")
        _InternalTemplateOutbox = GartaNiaDB.SQLDataReader.GetOrdinal("InternalTemplateOutbox")
        _TemplateDecisionInput = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateDecisionInput")
        _InternalFormatLanguage = GartaNiaDB.SQLDataReader.GetOrdinal("InternalFormatLanguage")
        _InternalWeekDayFormat = GartaNiaDB.SQLDataReader.GetOrdinal("InternalWeekDayFormat")
        _InternalDateFormat = GartaNiaDB.SQLDataReader.GetOrdinal("InternalDateFormat")
        _InternalHoursFormat = GartaNiaDB.SQLDataReader.GetOrdinal("InternalHoursFormat")
        _InternalAgendaLabel = GartaNiaDB.SQLDataReader.GetOrdinal("InternalAgendaLabel")
        _InternalMinutesLabel = GartaNiaDB.SQLDataReader.GetOrdinal("InternalMinutesLabel")
        _InternalAgendaSupplementLabel = GartaNiaDB.SQLDataReader.GetOrdinal("InternalAgendaSupplementLabel")
        _InternalDecisionLabel = GartaNiaDB.SQLDataReader.GetOrdinal("InternalDecisionLabel")
        _InternalOpenLabel = GartaNiaDB.SQLDataReader.GetOrdinal("InternalOpenLabel")
        _InternalClosedLabel = GartaNiaDB.SQLDataReader.GetOrdinal("InternalClosedLabel")
        _InternalDoubleClosedLabel = GartaNiaDB.SQLDataReader.GetOrdinal("InternalDoubleClosedLabel")

        _ExternalTemplateAgenda = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalTemplateAgenda")
        _ExternalTemplateAgendaItem = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalTemplateAgendaItem")
        _ExternalTemplateDecision = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalTemplateDecision")
        _ExternalTemplateOutbox = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalTemplateOutbox")
        _ExternalWeekDayFormat = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalWeekDayFormat")
        _ExternalDateFormat = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalDateFormat")
        _ExternalHoursFormat = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalHoursFormat")
        _ExternalAgendaLabel = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalAgendaLabel")
        _ExternalMinutesLabel = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalMinutesLabel")
        _ExternalAgendaSupplementLabel = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalAgendaSupplementLabel")
        _ExternalDecisionLabel = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalDecisionLabel")
        _ExternalOpenLabel = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalOpenLabel")
        _ExternalClosedLabel = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalClosedLabel")
        _ExternalDoubleClosedLabel = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalDoubleClosedLabel")
        _ExternalPublishFromYear = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishFromYear")
        _ExternalPublishToYear = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishToYear")

        _MakeAlertsForParticipants = GartaNiaDB.SQLDataReader.GetOrdinal("MakeAlertsForParticipants")
        _DesktopAlerts = GartaNiaDB.SQLDataReader.GetOrdinal("DesktopAlerts")
        _ExternalFormatLanguage = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalFormatLanguage")
        _JournalizeAlerts = GartaNiaDB.SQLDataReader.GetOrdinal("JournalizeAlerts")
        _JournalizeDesktopAlerts = GartaNiaDB.SQLDataReader.GetOrdinal("JournalizeDesktopAlerts")
        _EnableExternalPublishing = GartaNiaDB.SQLDataReader.GetOrdinal("EnableExternalPublishing")
        ' HasContent and Sorting are read here, but Save sends neither, so this code never changes
        ' them; they only flow from the database to the model.
        _HasContent = GartaNiaDB.SQLDataReader.GetOrdinal("HasContent")
        _EnableInternalPublishing = GartaNiaDB.SQLDataReader.GetOrdinal("EnableInternalPublishing")
        _EnableFirstAgendaPublishing = GartaNiaDB.SQLDataReader.GetOrdinal("EnableFirstAgendaPublishing")

        _MinutesLocationOpen_Id = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesLocationOpen_Id")
        _MinutesLocationOpen_NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesLocationOpen_NodeType")
        _MinutesLocationClosed_Id = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesLocationClosed_Id")
        _MinutesLocationClosed_NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesLocationClosed_NodeType")
        _MinutesLocationDoubleClosed_Id = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesLocationDoubleClosed_Id")
        _MinutesLocationDoubleClosed_NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("MinutesLocationDoubleClosed_NodeType")
      End Sub
      ''' <summary>
      ''' Each field holds a column ordinal, not a value; its name matches both the column and the
      ''' property that reads it.
      ''' </summary>
      Private _Id As Integer
      Private _ParentType As Integer
      Private _ParentId As Integer
      Private _Name As Integer
      Private _Sorting As Integer
      Private _Purpose As Integer
      Private _Location As Integer
      Private _Status As Integer

      Private _InternalTemplateAgenda As Integer
      Private _InternalTemplateAgendaItem As Integer
      Private _InternalTemplateDecision As Integer
      Private _InternalTemplateOutbox As Integer
      Private _TemplateDecisionInput As Integer
      Private _InternalFormatLanguage As Integer
      Private _InternalWeekDayFormat As Integer
      Private _InternalDateFormat As Integer
      Private _InternalHoursFormat As Integer
      Private _InternalAgendaLabel As Integer
      Private _InternalMinutesLabel As Integer
      Private _InternalAgendaSupplementLabel As Integer
      Private _InternalDecisionLabel As Integer
      Private _InternalOpenLabel As Integer
      Private _InternalClosedLabel As Integer
      Private _InternalDoubleClosedLabel As Integer


      ''' <summary>
      ''' External ordinals are resolved by the same name lookup as the internal block above,
      ''' independently of how the result set orders them.
      ''' </summary>
      Private _ExternalTemplateAgenda As Integer
      Private _ExternalTemplateAgendaItem As Integer
      Private _ExternalTemplateDecision As Integer
      Private _ExternalTemplateOutbox As Integer
      Private _ExternalWeekDayFormat As Integer
      Private _ExternalDateFormat As Integer
      Private _ExternalHoursFormat As Integer
      Private _ExternalAgendaLabel As Integer
      Private _ExternalMinutesLabel As Integer
      Private _ExternalAgendaSupplementLabel As Integer
      Private _ExternalDecisionLabel As Integer
      Private _ExternalOpenLabel As Integer
      Private _ExternalClosedLabel As Integer
      Private _ExternalDoubleClosedLabel As Integer

      Private _ExternalPublishFromYear As Integer
      Private _ExternalPublishToYear As Integer

      ''' <summary>
      ''' The Boolean columns keep Integer ordinal fields like every other column; only the property
      ''' that reads them decides the type.
      ''' </summary>
      Private _MakeAlertsForParticipants As Integer
      Private _DesktopAlerts As Integer
      Private _ExternalFormatLanguage As Integer
      Private _JournalizeAlerts As Integer
      Private _JournalizeDesktopAlerts As Integer
      Private _EnableExternalPublishing As Integer
      Private _HasContent As Integer
      Private _EnableInternalPublishing As Integer
      Private _EnableFirstAgendaPublishing As Integer

      Private _MinutesLocationOpen_Id As Integer
      Private _MinutesLocationOpen_NodeType As Integer
      Private _MinutesLocationClosed_Id As Integer
      Private _MinutesLocationClosed_NodeType As Integer
      Private _MinutesLocationDoubleClosed_Id As Integer
      Private _MinutesLocationDoubleClosed_NodeType As Integer


      ''' <summary>
      ''' Every property reads the current row again on each access, so its value follows the reader
      ''' after each Read and should not be used once the reader is closed.
      ''' </summary>
      Public ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property
      Public ReadOnly Property ParentType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentType)
        End Get
      End Property
      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property
      Public ReadOnly Property Name() As String
        Get
          ' String columns go through GetString and integer columns through GetInteger; how
          ' database NULL is handled is decided by GartaNiaDB, not here.
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property
      Public ReadOnly Property Sorting() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Sorting)
        End Get
      End Property
      Public ReadOnly Property Purpose() As String
        Get
          Return GartaNiaDB.GetString(_Purpose)
        End Get
      End Property
      Public ReadOnly Property Location() As String
        Get
          Return GartaNiaDB.GetString(_Location)
        End Get
      End Property
      Public ReadOnly Property Status() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property InternalTemplateAgenda() As Integer
        Get
          Return GartaNiaDB.GetInteger(_InternalTemplateAgenda)
        End Get
      End Property
      Public ReadOnly Property InternalTemplateAgendaItem() As Integer
        Get
          Return GartaNiaDB.GetInteger(_InternalTemplateAgendaItem)
        End Get
      End Property
      Public ReadOnly Property InternalTemplateDecision() As Integer
        Get
          Return GartaNiaDB.GetInteger(_InternalTemplateDecision)
        End Get
      End Property
      Public ReadOnly Property InternalTemplateOutbox() As Integer
        Get
          Return GartaNiaDB.GetInteger(_InternalTemplateOutbox)
        End Get
      End Property
      Public ReadOnly Property TemplateDecisionInput() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TemplateDecisionInput)
        End Get
      End Property
      Public ReadOnly Property InternalFormatLanguage() As Integer
        Get
          Return GartaNiaDB.GetInteger(_InternalFormatLanguage)
        End Get
      End Property
      Public ReadOnly Property InternalWeekDayFormat() As String
        Get
          Return GartaNiaDB.GetString(_InternalWeekDayFormat)
        End Get
      End Property
      Public ReadOnly Property InternalDateFormat() As String
        Get
          Return GartaNiaDB.GetString(_InternalDateFormat)
        End Get
      End Property
      Public ReadOnly Property InternalHoursFormat() As String
        Get
          Return GartaNiaDB.GetString(_InternalHoursFormat)
        End Get
      End Property
      Public ReadOnly Property InternalAgendaLabel() As String
        Get
          Return GartaNiaDB.GetString(_InternalAgendaLabel)
        End Get
      End Property
      Public ReadOnly Property InternalMinutesLabel() As String
        Get
          Return GartaNiaDB.GetString(_InternalMinutesLabel)
        End Get
      End Property
      Public ReadOnly Property InternalAgendaSupplementLabel() As String
        Get
          Return GartaNiaDB.GetString(_InternalAgendaSupplementLabel)
        End Get
      End Property
      Public ReadOnly Property InternalDecisionLabel() As String
        Get
          Return GartaNiaDB.GetString(_InternalDecisionLabel)
        End Get
      End Property
      Public ReadOnly Property InternalOpenLabel() As String
        Get
          Return GartaNiaDB.GetString(_InternalOpenLabel)
        End Get
      End Property
      Public ReadOnly Property InternalClosedLabel() As String
        Get
          Return GartaNiaDB.GetString(_InternalClosedLabel)
        End Get
      End Property
      Public ReadOnly Property InternalDoubleClosedLabel() As String
        Get
          Return GartaNiaDB.GetString(_InternalDoubleClosedLabel)
        End Get
      End Property

      Public ReadOnly Property ExternalTemplateAgenda() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ExternalTemplateAgenda)
        End Get
      End Property
      Public ReadOnly Property ExternalTemplateAgendaItem() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ExternalTemplateAgendaItem)
        End Get
      End Property
      Public ReadOnly Property ExternalTemplateDecision() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ExternalTemplateDecision)
        End Get
      End Property
      Public ReadOnly Property ExternalTemplateOutbox() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ExternalTemplateOutbox)
        End Get
      End Property
      Public ReadOnly Property ExternalWeekDayFormat() As String
        Get
          Return GartaNiaDB.GetString(_ExternalWeekDayFormat)
        End Get
      End Property
      Public ReadOnly Property ExternalDateFormat() As String
        Get
          Return GartaNiaDB.GetString(_ExternalDateFormat)
        End Get
      End Property
      Public ReadOnly Property ExternalHoursFormat() As String
        Get
          Return GartaNiaDB.GetString(_ExternalHoursFormat)
        End Get
      End Property
      Public ReadOnly Property ExternalAgendaLabel() As String
        Get
          Return GartaNiaDB.GetString(_ExternalAgendaLabel)
        End Get
      End Property
      Public ReadOnly Property ExternalMinutesLabel() As String
        Get
          Return GartaNiaDB.GetString(_ExternalMinutesLabel)
        End Get
      End Property
      Public ReadOnly Property ExternalAgendaSupplementLabel() As String
        Get
          Return GartaNiaDB.GetString(_ExternalAgendaSupplementLabel)
        End Get
      End Property
      Public ReadOnly Property ExternalDecisionLabel() As String
        Get
          Return GartaNiaDB.GetString(_ExternalDecisionLabel)
        End Get
      End Property
      Public ReadOnly Property ExternalOpenLabel() As String
        Get
          Return GartaNiaDB.GetString(_ExternalOpenLabel)
        End Get
      End Property
      Public ReadOnly Property ExternalClosedLabel() As String
        Get
          Return GartaNiaDB.GetString(_ExternalClosedLabel)
        End Get
      End Property
      Public ReadOnly Property ExternalDoubleClosedLabel() As String
        Get
          Return GartaNiaDB.GetString(_ExternalDoubleClosedLabel)
        End Get
      End Property

      Public ReadOnly Property ExternalPublishFromYear() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ExternalPublishFromYear)
        End Get
      End Property

      Public ReadOnly Property ExternalPublishToYear() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ExternalPublishToYear)
        End Get
      End Property

      ''' <summary>
      ''' Bit columns are read with GetBoolean and surface as Boolean, the same values Save writes
      ''' as Bit parameters.
      ''' </summary>
      Public ReadOnly Property MakeAlertsForParticipants() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_MakeAlertsForParticipants)
        End Get
      End Property

      Public ReadOnly Property DesktopAlerts() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DesktopAlerts)
        End Get
      End Property

      Public ReadOnly Property ExternalFormatLanguage() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ExternalFormatLanguage)
        End Get
      End Property

      Public ReadOnly Property JournalizeAlerts() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_JournalizeAlerts)
        End Get
      End Property

      Public ReadOnly Property JournalizeDesktopAlerts() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_JournalizeDesktopAlerts)
        End Get
      End Property

      Public ReadOnly Property EnableExternalPublishing() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_EnableExternalPublishing)
        End Get
      End Property

      Public ReadOnly Property HasContent() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HasContent)
        End Get
      End Property

      Public ReadOnly Property EnableInternalPublishing() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_EnableInternalPublishing)
        End Get
      End Property

      Public ReadOnly Property EnableFirstAgendaPublishing() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_EnableFirstAgendaPublishing)
        End Get
      End Property

      Public ReadOnly Property MinutesLocationOpen_Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MinutesLocationOpen_Id)
        End Get
      End Property

      Public ReadOnly Property MinutesLocationOpen_NodeType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MinutesLocationOpen_NodeType)
        End Get
      End Property

      Public ReadOnly Property MinutesLocationClosed_Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MinutesLocationClosed_Id)
        End Get
      End Property

      Public ReadOnly Property MinutesLocationClosed_NodeType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MinutesLocationClosed_NodeType)
        End Get
      End Property

      Public ReadOnly Property MinutesLocationDoubleClosed_Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MinutesLocationDoubleClosed_Id)
        End Get
      End Property

      Public ReadOnly Property MinutesLocationDoubleClosed_NodeType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MinutesLocationDoubleClosed_NodeType)
        End Get
      End Property
    End Class

    Private Function CommitteeLoadById_DR(automaticDiscardingCodeId As Integer) As SqlDataReader
      Dim cn As SqlConnection
      Dim cmd As SqlCommand

      cn = New SqlConnection(DatabaseProvider.ConnectionString)
      cmd = New SqlCommand("AgendaCommittee_LoadById", cn)
      cmd.Parameters.Add("@Id", SqlDbType.Int).Value = automaticDiscardingCodeId
      cmd.CommandType = CommandType.StoredProcedure

      ' Open comes before Try: if it fails there is no open connection to clean up, and the
      ' exception goes straight to LoadById.
      cn.Open()

      Try
        ' CommandBehavior.CloseConnection ties the connection's lifetime to the reader, which is
        ' why this method can return without closing it.
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        ' If ExecuteReader fails, no reader exists to close the connection, so it is closed here
        ' before the original exception is rethrown with its stack intact.
        cn.Close()
        Throw
      End Try
    End Function

#End Region

#Region "FillProperties"

    ''' <summary>
    ''' Copies the current row's values onto the model object. It never calls Read, so the caller
    ''' decides which row is current and must not have closed the reader yet.
    ''' </summary>
    Private Sub FillProperties(objectData As Model.Agenda.Committee, dr As CommitteeLoadById)

      objectData.Id = dr.Id
      objectData.Name = dr.Name
      objectData.ParentType = dr.ParentType
      objectData.ParentId = dr.ParentId
      objectData.Sorting = dr.Sorting
      objectData.Purpose = dr.Purpose
      objectData.Location = dr.Location
      objectData.Status = dr.Status

      objectData.InternalTemplateAgenda = dr.InternalTemplateAgenda
      objectData.InternalTemplateAgendaItem = dr.InternalTemplateAgendaItem
      objectData.InternalTemplateDecision = dr.InternalTemplateDecision
      objectData.InternalTemplateOutbox = dr.InternalTemplateOutbox
      objectData.TemplateDecisionOutput = dr.TemplateDecisionInput
      objectData.InternalFormatLanguage = dr.InternalFormatLanguage
      objectData.InternalWeekDayFormat = dr.InternalWeekDayFormat
      objectData.InternalDateFormat = dr.InternalDateFormat
      objectData.InternalHoursFormat = dr.InternalHoursFormat
      objectData.InternalAgendaLabel = dr.InternalAgendaLabel
      objectData.InternalMinutesLabel = dr.InternalMinutesLabel
      objectData.InternalAgendaSupplementLabel = dr.InternalAgendaSupplementLabel
      objectData.InternalDecisionLabel = dr.InternalDecisionLabel
      objectData.InternalOpenLabel = dr.InternalOpenLabel
      objectData.InternalClosedLabel = dr.InternalClosedLabel
      objectData.InternalDoubleClosedLabel = dr.InternalDoubleClosedLabel

      objectData.ExternalTemplateAgenda = dr.ExternalTemplateAgenda
      objectData.ExternalTemplateAgendaItem = dr.ExternalTemplateAgendaItem
      objectData.ExternalTemplateDecision = dr.ExternalTemplateDecision
      objectData.ExternalTemplateOutbox = dr.ExternalTemplateOutbox
      objectData.ExternalFormatLanguage = dr.ExternalFormatLanguage
      objectData.ExternalWeekDayFormat = dr.ExternalWeekDayFormat
      objectData.ExternalDateFormat = dr.ExternalDateFormat
      objectData.ExternalHoursFormat = dr.ExternalHoursFormat
      objectData.ExternalAgendaLabel = dr.ExternalAgendaLabel
      objectData.ExternalMinutesLabel = dr.ExternalMinutesLabel
      objectData.ExternalAgendaSupplementLabel = dr.ExternalAgendaSupplementLabel
      objectData.ExternalDecisionLabel = dr.ExternalDecisionLabel
      objectData.ExternalOpenLabel = dr.ExternalOpenLabel
      objectData.ExternalClosedLabel = dr.ExternalClosedLabel
      objectData.ExternalDoubleClosedLabel = dr.ExternalDoubleClosedLabel
      objectData.ExternalPublishFromYear = dr.ExternalPublishFromYear
      objectData.ExternalPublishToYear = dr.ExternalPublishToYear
      objectData.HasContent = dr.HasContent

      objectData.MakeAlertsForParticipants = dr.MakeAlertsForParticipants
      objectData.DesktopAlerts = dr.DesktopAlerts
      objectData.JournalizeAlerts = dr.JournalizeAlerts
      objectData.JournalizeDesktopAlerts = dr.JournalizeDesktopAlerts
      objectData.EnableExternalPublishing = dr.EnableExternalPublishing
      objectData.EnableInternalPublishing = dr.EnableInternalPublishing
      objectData.EnableFirstAgendaPublishing = dr.EnableFirstAgendaPublishing
      objectData.MinutesLocationOpen_Id = dr.MinutesLocationOpen_Id
      objectData.MinutesLocationOpen_NodeType = dr.MinutesLocationOpen_NodeType
      objectData.MinutesLocationClosed_Id = dr.MinutesLocationClosed_Id
      objectData.MinutesLocationClosed_NodeType = dr.MinutesLocationClosed_NodeType
      objectData.MinutesLocationDoubleClosed_Id = dr.MinutesLocationDoubleClosed_Id
      objectData.MinutesLocationDoubleClosed_NodeType = dr.MinutesLocationDoubleClosed_NodeType
    End Sub

#End Region

#Region "LoadAll"

    ''' <summary>
    ''' Builds a list with one committee per row of AgendaCommittee_LoadAll, in the order the
    ''' procedure returns them. An empty result gives an empty list, not Nothing.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Agenda.Committee)
      Dim list As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Agenda.Committee)
      Dim reader As CommitteeLoadById

      Try
        ' The same CommitteeLoadById wrapper is reused for this procedure, so its result set must
        ' supply every column that GetOrdinal asks for.
        reader = New CommitteeLoadById(CommitteeLoadAll_DR())
        While (reader.Read)
          ' Each row gets its own object from Committee.Create, whereas LoadById calls the
          ' constructor directly.
          Dim objectData = Model.Agenda.Committee.Create(DatabaseProvider)
          FillProperties(objectData, reader)
          list.Add(objectData)
        End While
      Finally
        ' Closing in Finally releases the connection even if FillProperties throws partway
        ' through; in that case the partly built list is dropped along with the exception.
        If Not reader Is Nothing Then
          reader.Close()
        End If
      End Try

      Return list
    End Function

    ''' <summary>
    ''' Same pattern as CommitteeLoadById_DR but with no parameters: the returned reader owns the
    ''' connection through CloseConnection, and a failed ExecuteReader closes the connection before
    ''' rethrowing.
    ''' </summary>
    Private Function CommitteeLoadAll_DR() As SqlDataReader
      Dim cn As SqlConnection
      Dim cmd As SqlCommand

      cn = New SqlConnection(DatabaseProvider.ConnectionString)
      cmd = New SqlCommand("AgendaCommittee_LoadAll", cn)

      cmd.CommandType = CommandType.StoredProcedure

      cn.Open()

      Try
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        cn.Close()
        Throw
      End Try
    End Function

#End Region

#Region "CheckName"

    ''' <summary>
    ''' Calls AgendaCommittee_CheckName with a name and a committee id and turns the procedure's
    ''' integer RETURN value into a Boolean. What True means is set by the procedure, not here.
    ''' </summary>
    Public Overrides Function CheckName(name As String, id As Integer) As Boolean
      Dim sc As SqlConnection
      Dim sqlCmd As SqlCommand

      sc = New SqlConnection(DatabaseProvider.ConnectionString)
      sqlCmd = New SqlCommand("AgendaCommittee_CheckName", sc)
      sqlCmd.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = name
      sqlCmd.Parameters.Add("@Id", SqlDbType.Int).Value = id
      ' The ReturnValue parameter is the only output read; ExecuteNonQuery discards any rows the
      ' procedure might return.
      sqlCmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      sqlCmd.CommandType = CommandType.StoredProcedure
      ' Open happens outside Try, so a failed Open skips Close and goes straight to the caller.
      sc.Open()
      Try
        sqlCmd.ExecuteNonQuery()
      Finally
        sc.Close()
      End Try

      ' The return value stays readable after the connection is closed. CType to Boolean maps 0 to
      ' False and any other integer to True, so RETURN 1 and RETURN -1 both give True.
      Dim result = CType(sqlCmd.Parameters.Item("@ReturnId").Value, Boolean)
      ' Dispose runs only on the success path. If ExecuteNonQuery threw, the connection was still
      ' closed in the Finally above.
      sc.Dispose()

      Return result
    End Function

#End Region

#Region "UpdateName"

    ''' <summary>
    ''' Changes only the name of one committee. Unlike Delete and Save, it sends no user id.
    ''' </summary>
    Public Overrides Sub UpdateName(id As Integer, name As String)

      Dim _cnDia As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim _cmdDia As New SqlCommand("AgendaCommittee_UpdateName", _cnDia)

      Try
        _cmdDia.Parameters.Add("@Id", SqlDbType.Int).Value = id
        ' Name is declared as NVarChar 255 here, the same as in Save and CheckName.
        _cmdDia.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = name

        _cmdDia.CommandType = CommandType.StoredProcedure
        _cnDia.Open()
        _cmdDia.ExecuteNonQuery()
      Finally
        _cnDia.Close()
      End Try
    End Sub

#End Region

#Region "LoadAllAllowed"

    Public Overrides Function LoadAllAllowed() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Agenda.Committee)
      Dim list As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Agenda.Committee)

      Return list
    End Function

#End Region

#Region "RepublishExternally"

    Public Overrides Sub RepublishExternally(id As Integer, year As Integer)
    End Sub

#End Region

#Region "RecreateExternalFoldersStructure"

    Public Overrides Sub RecreateExternalFoldersStructure(id As Integer,
                                                          year As Integer)
    End Sub

#End Region

#Region "GenerateAndSaveExternalHtmlFile"

    Public Overrides Sub GenerateAndSaveExternalHtmlFile(committee As Model.Agenda.Committee,
                                                         year As Integer,
                                                         currentDateTime As Date)
    End Sub

#End Region

  End Class

End Namespace
