' Saves, deletes and loads one appointment row through three SQL Server stored procedures, keyed
' by record id, table id, form field id, user id and create location. Save and Delete each open
' their own connection, run a non-query and close the connection in Finally. Load gets an open
' reader from OutlookAppointmentLoad_DR, wraps it in the nested OutlookAppointmentLoad class and
' copies the first row into a new model object. It then closes the wrapper, which holds the reader
' that owns the connection.
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database
Public NotInheritable Class OutlookAppointment
  Inherits GartaNia.Fundamentals.Model.Providers.OutlookAppointment

  Public Sub New(provider As Provider)
    MyBase.New(provider)
  End Sub

  ''' <summary>
  ''' Casts the base Provider to this namespace's Provider so ConnectionString can be reached; the
  ''' cast throws InvalidCastException if the object was built with another provider type.
  ''' </summary>
  Public ReadOnly Property DatabaseProvider() As Provider
    Get
      Return CType(Me.Provider, Provider)
    End Get
  End Property

  ''' <summary>
  ''' Sends all seven fields; the five key values are the same ones Load and Delete pass, while
  ''' EntryId and AttendeeUserId are the stored data.
  ''' </summary>
  Public Overrides Sub Save(outlookAppointment As GartaNia.Fundamentals.Model.OutlookAppointment)
    Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlClient.SqlCommand("OutlookAppointment_Save", cn)
    Try
      cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = outlookAppointment.RecordId
      ' CInt turns the TableId enum into its underlying number, the form that Load later casts
      ' back to the enum.
      cm.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(outlookAppointment.TableId)
      cm.Parameters.Add("@FormFieldId", SqlDbType.Int).Value = outlookAppointment.FormFieldId
      cm.Parameters.Add("@UserId", SqlDbType.Int).Value = outlookAppointment.UserId
      cm.Parameters.Add("@EntryId", SqlDbType.NVarChar).Value = outlookAppointment.EntryId
      ' The enum is passed to a TinyInt parameter as it is, so its numeric value must fit 0 to
      ' 255.
      cm.Parameters.Add("@AppointmentCreateLocation", SqlDbType.TinyInt).Value = outlookAppointment.AppointmentCreateLocation
      cm.Parameters.Add("@AttendeeUserId", SqlDbType.NVarChar).Value = outlookAppointment.AttendeeUserId
      cm.CommandType = CommandType.StoredProcedure

      cn.Open()
      cm.ExecuteNonQuery()

    Finally
      ' Runs whether Open or ExecuteNonQuery succeeded or threw, so the connection is released on
      ' every path; closing a connection that never opened does not throw.
      cn.Close()
    End Try

  End Sub

  ''' <summary>
  ''' Identifies the appointment by the five key values alone; EntryId and AttendeeUserId on the
  ''' passed object are not sent.
  ''' </summary>
  Public Overrides Sub Delete(outlookAppointment As GartaNia.Fundamentals.Model.OutlookAppointment)
    Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlClient.SqlCommand("OutlookAppointment_Delete", cn)
    Try
      cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = outlookAppointment.RecordId
      cm.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(outlookAppointment.TableId)
      cm.Parameters.Add("@FormFieldId", SqlDbType.Int).Value = outlookAppointment.FormFieldId
      cm.Parameters.Add("@UserId", SqlDbType.Int).Value = outlookAppointment.UserId
      cm.Parameters.Add("@AppointmentCreateLocation", SqlDbType.TinyInt).Value = outlookAppointment.AppointmentCreateLocation
      cm.CommandType = CommandType.StoredProcedure

      cn.Open()
      cm.ExecuteNonQuery()

    Finally
      cn.Close()
    End Try
  End Sub

  ''' <summary>
  ''' Returns Nothing when the procedure yields no row, and reads only the first row when there are
  ''' several. For example, with no match Read is False, result keeps its initial Nothing, and the
  ''' Finally still closes the wrapper.
  ''' </summary>
  Public Overrides Function Load(recordId As Integer, tableId As GartaNia.Fundamentals.Enums.TableId, formFieldId As Integer, userId As Integer, appointmentCreateLocation As GartaNia.Fundamentals.Enums.AppointmentCreateLocation) As GartaNia.Fundamentals.Model.OutlookAppointment
    Dim result As GartaNia.Fundamentals.Model.OutlookAppointment = Nothing
    Dim outlookAppointmentLoad As OutlookAppointmentLoad = Nothing

    Try
      ' If the _DR call throws, outlookAppointmentLoad stays Nothing and the Finally check skips
      ' Close.
      outlookAppointmentLoad = New OutlookAppointmentLoad(OutlookAppointmentLoad_DR(recordId, tableId, formFieldId, userId, appointmentCreateLocation))
      If outlookAppointmentLoad.Read Then
        result = New GartaNia.Fundamentals.Model.OutlookAppointment(DatabaseProvider)
        result.RecordId = outlookAppointmentLoad.RecordId
        ' The wrapper exposes TableId as a plain Integer, so it is cast back to the enum here,
        ' mirroring the CInt used when saving.
        result.TableId = CType(outlookAppointmentLoad.TableId, GartaNia.Fundamentals.Enums.TableId)
        result.FormFieldId = outlookAppointmentLoad.FormFieldId
        result.UserId = outlookAppointmentLoad.UserId
        result.EntryId = outlookAppointmentLoad.EntryId
        result.AppointmentCreateLocation = outlookAppointmentLoad.AppointmentCreateLocation
        result.AttendeeUserId = outlookAppointmentLoad.AttendeeUserId
      End If
    Finally
      If outlookAppointmentLoad IsNot Nothing Then
        ' Closes the wrapper that holds the reader; that reader owns the connection, so this is
        ' the only place the connection gets released after a successful open.
        outlookAppointmentLoad.Close()
      End If
    End Try

    Return result
  End Function

  ''' <summary>
  ''' Returns an open reader; the caller owns it and must close it, since that is what frees the
  ''' connection.
  ''' </summary>
  Private Function OutlookAppointmentLoad_DR(recordId As Integer, tableId As GartaNia.Fundamentals.Enums.TableId, formFieldId As Integer, userId As Integer, appointmentCreateLocation As GartaNia.Fundamentals.Enums.AppointmentCreateLocation) As SqlClient.SqlDataReader
    Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlClient.SqlCommand("OutlookAppointment_Load", cn)
    cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
    cm.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(tableId)
    cm.Parameters.Add("@FormFieldId", SqlDbType.Int).Value = formFieldId
    cm.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
    cm.Parameters.Add("@AppointmentCreateLocation", SqlDbType.TinyInt).Value = appointmentCreateLocation

    cm.CommandType = CommandType.StoredProcedure

    cn.Open()
    Try
      ' CloseConnection hands the connection to the reader, so closing the reader closes the
      ' connection too.
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    Catch
      ' If ExecuteReader fails, no reader exists to own the connection, so it is closed here and
      ' the exception is rethrown with its stack intact.
      cn.Close()
      Throw
    End Try

  End Function

  ''' <summary>
  ''' Wraps the reader from OutlookAppointmentLoad_DR, storing each column's ordinal in GetOrdinal
  ''' so the property getters read the current row by index instead of by name.
  ''' </summary>
  Private Class OutlookAppointmentLoad
    Inherits Provider.StoredProcedureWrapperBase

    Public Sub New(dataReader As SqlClient.SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    Private _RecordId As Integer
    Private _TableId As Integer
    Private _FormFieldId As Integer
    Private _UserId As Integer
    ''' <summary>
    ''' Like every field here, this holds a column ordinal, not the value, so it is Integer even
    ''' though EntryId itself is text.
    ''' </summary>
    Private _EntryId As Integer
    Private _AppointmentCreateLocation As Integer
    Private _AttendeeUserId As Integer

    ''' <summary>
    ''' Each GetOrdinal call throws if its column name is missing from the procedure's result set.
    ''' </summary>
    Protected Overrides Sub GetOrdinal()
      _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
      _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
      _FormFieldId = GartaNiaDB.SQLDataReader.GetOrdinal("FormFieldId")
      _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
      _EntryId = GartaNiaDB.SQLDataReader.GetOrdinal("EntryId")
      _AppointmentCreateLocation = GartaNiaDB.SQLDataReader.GetOrdinal("AppointmentCreateLocation")
      _AttendeeUserId = GartaNiaDB.SQLDataReader.GetOrdinal("AttendeeUserId")
    End Sub

    Public ReadOnly Property RecordId As Integer
      Get
        Return GartaNiaDB.GetInteger(_RecordId)
      End Get
    End Property

    Public ReadOnly Property TableId As Integer
      Get
        Return GartaNiaDB.GetInteger(_TableId)
      End Get
    End Property

    Public ReadOnly Property FormFieldId As Integer
      Get
        Return GartaNiaDB.GetInteger(_FormFieldId)
      End Get
    End Property

    Public ReadOnly Property UserId As Integer
      Get
        Return GartaNiaDB.GetInteger(_UserId)
      End Get
    End Property

    ''' <summary>
    ''' Reads the raw column object and converts it with ToString instead of a typed helper, so a
    ''' column of any type comes back as text.
    ''' </summary>
    Public ReadOnly Property EntryId As String
      Get
        Return GartaNiaDB.SQLDataReader.Item(_EntryId).ToString
      End Get
    End Property

    Public ReadOnly Property AppointmentCreateLocation As GartaNia.Fundamentals.Enums.AppointmentCreateLocation
      Get
        ' The stored integer is cast straight to the enum with no range check, so a number with no
        ' named member passes through as is.
        Return CType(GartaNiaDB.GetInteger(_AppointmentCreateLocation), GartaNia.Fundamentals.Enums.AppointmentCreateLocation)
      End Get
    End Property

    Public ReadOnly Property AttendeeUserId As String
      Get
        Return GartaNiaDB.GetString(_AttendeeUserId)
      End Get
    End Property

  End Class

End Class
End Namespace
