' Loads and stores signing envelopes in SQL Server, with one stored procedure per operation and a
' new connection for each call. Save, SaveStatus and Delete bind parameters, run the procedure,
' close the connection in Finally and rethrow any error wrapped; DeleteObsolete logs its errors
' instead of throwing. Each load uses a private *_DR helper that opens a connection and returns a
' reader with CommandBehavior.CloseConnection. A private wrapper class maps column names to
' ordinals and exposes typed getters. A matching FillProperties overload copies each row into an
' Envelope made by Envelope.Create. Creator names, signers and documents are loaded during or
' after the read.
Imports Microsoft.Data
Imports SigningEnums
Imports GartaNia.Fundamentals.Model.Signing
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Database.Signing

  ''' <summary>
  ''' Database-backed implementation of the signing envelope provider. It holds no state of its own
  ''' apart from the provider given to the base class, so each method call is independent and opens
  ''' and closes its own connections.
  ''' </summary>
  Public Class Envelope
    Inherits Providers.Signing.Envelope

    ''' <summary>
    ''' Hands the provider to the base class; every method below reaches it again through
    ''' DatabaseProvider or Me.Provider.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Returns the base class's Provider as the database Provider type, whose ConnectionString,
    ''' CurrentUser and UserId the methods and reader helpers use.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return Me.Provider
      End Get
    End Property

#Region "Save"

    ''' <summary>
    ''' Writes every field of the envelope through Envelope_Save and returns the integer the
    ''' procedure gives back in its RETURN statement. Several optional dates are only bound when the
    ''' envelope reports them as filled. Any failure is rethrown as a plain System.Exception after
    ''' the connection is closed.
    ''' </summary>
    Public Overrides Function Save(ByVal envelope As GartaNia.Fundamentals.Model.Signing.Envelope) As Integer
      ' The connection is built outside Try so that Finally can always close it, including when
      ' Open or a parameter step throws.
      Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlClient.SqlCommand("Envelope_Save", Connection)

      Try
        With Command.Parameters
          ' Both the internal integer id and the Guid EnvelopeId are sent; how the procedure uses
          ' them to choose between rows is decided on the database side.
          .Add("@InternalEnvelopeId", SqlDbType.Int).Value = envelope.InternalEnvelopeId
          .Add("@EnvelopeId", SqlDbType.UniqueIdentifier).Value = envelope.EnvelopeId
          .Add("@CreatedBy", SqlDbType.Int).Value = envelope.CreatedById
          ' Side effect on the caller's object: an envelope without a Created date is stamped with
          ' the current UTC time before it is sent, so after Save the same instance reports a
          ' filled Created date even if the procedure later fails.
          If Not envelope.IsCreatedDateFilled Then
            envelope.Created = Date.UtcNow
          End If
          .Add("@Created", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(envelope.Created)
          ' Enum fields are sent as their underlying integers through CInt, so the database values
          ' must stay in step with the numeric values of SigningOrder, EnvelopeStatus,
          ' EnvelopeSubStatus and SigningType.
          .Add("@SigningOrder", SqlDbType.Int).Value = CInt(envelope.SigningOrder)
          ' When one of these optional dates is not filled, the parameter is not added at all, so
          ' the procedure gets no value for it rather than an explicit null. The two expiry dates
          ' are bound as SqlDbType.Date, which keeps only the calendar day, while StatusDateTime
          ' is bound as DateTime and keeps the time as well.
          If envelope.IsCompletedEnvelopeExpireDateDateFilled Then
            .Add("@CompletedEnvelopeExpireDate", SqlDbType.Date).Value = Functions.DateTime.GetSqlDateOrDBNull(envelope.CompletedEnvelopeExpireDate.Value)
          End If
          If envelope.IsSignExpireDateDateFilled Then
            .Add("@SignExpireDate", SqlDbType.Date).Value = Functions.DateTime.GetSqlDateOrDBNull(envelope.SignExpireDate.Value)
          End If
          .Add("@Status", SqlDbType.Int).Value = CInt(envelope.Status)
          If envelope.IsStatusDateTimeFilled Then
            .Add("@StatusDateTime", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(envelope.StatusDateTime.Value)
          End If
          ' Nothing and an empty string are treated alike. Both are sent as DBNull, so a status
          ' text of "" is stored as null and comes back through the reader getter rather than as
          ' an empty string.
          If Not String.IsNullOrEmpty(envelope.StatusText) Then
            .Add("@StatusText", SqlDbType.NVarChar).Value = envelope.StatusText
          Else
            .Add("@StatusText", SqlDbType.NVarChar).Value = DBNull.Value
          End If
          .Add("@SubStatus", SqlDbType.Int).Value = CInt(envelope.SubStatus)
          .Add("@SigningType", SqlDbType.Int).Value = CInt(envelope.SigningType)
          ' SkipWsme is a Boolean sent as a SQL bit, so True maps to 1 and False to 0.
          .Add("@SkipWsme", SqlDbType.Bit).Value = envelope.SkipWsme
          ' A ReturnValue parameter collects the procedure's RETURN status. Its name only matters
          ' for reading it back below.
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        ' The command type only has to be set before execution; without it SqlClient would send
        ' "Envelope_Save" as plain text and the bound parameters would not reach a procedure.
        Command.CommandType = CommandType.StoredProcedure

        Connection.Open()
        ' ExecuteNonQuery is used because only the return status matters. The ReturnValue
        ' parameter is filled once the call completes.
        Command.ExecuteNonQuery()

        ' A SQL Server procedure's return status is always an int, 0 when no explicit RETURN is
        ' reached, so this cast receives a number. For example, RETURN 57 in the procedure makes
        ' Save return 57.
        Return CInt(Command.Parameters("@ReturnId").Value)

      Catch ex As Exception
        ' The wrapper keeps the original message and carries the original exception as
        ' InnerException. Callers therefore see System.Exception, not SqlException, at the top
        ' level.
        Throw New System.Exception(ex.Message, ex)
      Finally
        ' Close is called whether or not Open succeeded; SqlConnection.Close on a connection that
        ' is not open does not throw.
        If Connection IsNot Nothing Then
          Connection.Close()
        End If
      End Try
    End Function

#End Region

#Region "SaveStatus"

    ''' <summary>
    ''' Updates only the status fields of one envelope through Envelope_SaveStatus and returns the
    ''' procedure's RETURN status. Unlike Save it does not need a full Envelope object, only its
    ''' internal id and the new values.
    ''' </summary>
    Public Overrides Function SaveStatus(ByVal internalEnvelopeId As Integer, ByVal status As EnvelopeStatus, ByVal statusDateTime As Date, ByVal statusText As String, ByVal subStatus As EnvelopeSubStatus, ByVal signExpireDate As Date?) As Integer
      Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlClient.SqlCommand("Envelope_SaveStatus", Connection)

      Try
        With Command.Parameters
          .Add("@InternalEnvelopeId", SqlDbType.Int).Value = internalEnvelopeId
          .Add("@Status", SqlDbType.Int).Value = CInt(status)
          ' statusDateTime is a non-nullable Date here, so a status time is always sent, unlike
          ' Save where it is bound only when filled.
          .Add("@StatusDateTime", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(statusDateTime)
          ' As in Save, Nothing and "" both become DBNull.
          If Not String.IsNullOrEmpty(statusText) Then
            .Add("@StatusText", SqlDbType.NVarChar).Value = statusText
          Else
            .Add("@StatusText", SqlDbType.NVarChar).Value = DBNull.Value
          End If
          .Add("@SubStatus", SqlDbType.Int).Value = CInt(subStatus)
          ' The expiry date is optional. When it has no value the parameter is left out entirely.
          ' When present it is bound as DateTime here, while Save binds the same date as
          ' SqlDbType.Date.
          If signExpireDate.HasValue Then
            .Add("@SignExpireDate", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(signExpireDate.Value)
          End If
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        Command.CommandType = CommandType.StoredProcedure

        Connection.Open()
        Command.ExecuteNonQuery()

        ' Read after ExecuteNonQuery, when the return status has been filled in.
        Return CInt(Command.Parameters("@ReturnId").Value)

      Catch ex As Exception
        ' Same wrapping as in Save: message kept, original exception as InnerException.
        Throw New System.Exception(ex.Message, ex)
      Finally
        If Connection IsNot Nothing Then
          Connection.Close()
        End If
      End Try

    End Function

#End Region

#Region "Delete"

    ''' <summary>
    ''' Deletes one envelope by its internal id through Envelope_Delete. Nothing is returned, so a
    ''' caller cannot tell from here whether a row existed. Errors are rethrown wrapped after the
    ''' connection is closed.
    ''' </summary>
    Public Overrides Sub Delete(ByVal internalEnvelopeId As Integer)
      Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As SqlClient.SqlCommand

      Try
        ' The command is created inside Try, so a failure while building it is wrapped the same
        ' way as a failure while executing it.
        Command = New SqlClient.SqlCommand("Envelope_Delete", Connection)
        Command.Parameters.Add("@InternalEnvelopeId", SqlDbType.Int).Value = internalEnvelopeId

        Command.CommandType = CommandType.StoredProcedure

        Connection.Open()
        Command.ExecuteNonQuery()
      Catch ex As Exception
        Throw New System.Exception(ex.Message, ex)
      Finally
        If Connection IsNot Nothing Then
          Connection.Close()
        End If
      End Try
    End Sub

    ''' <summary>
    ''' Runs Envelope_DeleteObsolete, whose selection of rows lives entirely in the database, and
    ''' returns the count the procedure reports. It never throws: failures are logged and the method
    ''' yields 0.
    ''' </summary>
    Public Overrides Function DeleteObsolete() As Integer
      Dim countDeleted As Integer = 0

      Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlClient.SqlCommand("Envelope_DeleteObsolete", Connection)

      Try
        ' The count arrives in an Output parameter rather than a return status or result set, so
        ' the procedure must assign @CountDeleted for a non-zero result.
        command.Parameters.Add("@CountDeleted", SqlDbType.Int).Direction = ParameterDirection.Output

        command.CommandType = CommandType.StoredProcedure

        Connection.Open()
        command.ExecuteNonQuery()

        ' An output parameter the procedure never assigns comes back as DBNull. That case leaves
        ' the count at 0 instead of failing in Convert.ToInt32.
        If Not command.Parameters("@CountDeleted").Value Is DBNull.Value Then
          countDeleted = System.Convert.ToInt32(command.Parameters("@CountDeleted").Value)
        End If

        Return countDeleted
      Catch ex As Exception
        ' The error is logged with the full exception text under ExceptionType.BaseService and
        ' then swallowed.
        Dim exceptionText As String = "Error in DeleteObsolete envelopes"
        GartaNia.Fundamentals.Model.Log.LogException.LogFromService(DatabaseProvider, exceptionText + vbCrLf + ex.ToString, ExceptionType.BaseService)
        ' After the Catch the function reaches End Function without a Return. Visual Basic then
        ' returns the default Integer, so a failed call returns 0 just like a call that deleted
        ' nothing.
        countDeleted = 0
      Finally
        If Connection IsNot Nothing Then
          Connection.Close()
        End If
      End Try
    End Function

#End Region

#Region " LoadById"

    ''' <summary>
    ''' Loads a single envelope by internal id, including the full creator User object. It returns
    ''' Nothing when no row matches, reads only the first row if several come back, and lets
    ''' exceptions propagate after the reader and its connection are closed.
    ''' </summary>
    Public Overrides Function LoadById(ByVal internalEnvelopeId As Integer) As GartaNia.Fundamentals.Model.Signing.Envelope
      Dim objectData As GartaNia.Fundamentals.Model.Signing.Envelope
      Dim dr As EnvelopeLoadById
      Dim rawReader As SqlClient.SqlDataReader

      Try
        ' The reader holds an open connection (CommandBehavior.CloseConnection), which is released
        ' only when the reader is closed in the Finally.
        rawReader = EnvelopeLoadById_DR(internalEnvelopeId)
        dr = New EnvelopeLoadById(rawReader)
        ' Only one Read is attempted. With no row, objectData keeps its initial value Nothing and
        ' that is returned.
        If dr.Read Then
          objectData = GartaNia.Fundamentals.Model.Signing.Envelope.Create(DatabaseProvider)
          FillProperties(objectData, dr)
        End If
      Finally
        ' The wrapper owns the reader once it has been built, so it is closed when present. The
        ' raw reader is closed directly only when the wrapper constructor failed after the reader
        ' was opened. If the helper itself threw, both are Nothing and there is nothing to close.
        If dr IsNot Nothing Then
          dr.Close()
        ElseIf rawReader IsNot Nothing Then
          rawReader.Close()
        End If
      End Try

      Return objectData
    End Function

    ''' <summary>
    ''' Copies the current row of the LoadById reader into the envelope. This is the only fill that
    ''' attaches a full User as creator instead of just a display name.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.Signing.Envelope, ByVal dr As EnvelopeLoadById)
      objectData.InternalEnvelopeId = dr.InternalEnvelopeId
      ' The GUID column arrives as text from the wrapper and is parsed back here. A null or
      ' malformed value makes the Guid constructor throw, which ends LoadById with that exception.
      objectData.EnvelopeId = New Guid(dr.EnvelopeId)
      objectData.CreatedById = dr.CreatedBy
      ' A creator id of 0 or less means no creator is looked up, and CreatedBy stays as
      ' Envelope.Create left it. Any positive id triggers a separate User.LoadById call, with its
      ' own database access, for every envelope loaded this way.
      If objectData.CreatedById > 0 Then
        objectData.CreatedBy(False) = Global.GartaNia.Fundamentals.Model.Users.User.LoadById(Provider, objectData.CreatedById, False, False)
      End If
      ' Dates are copied only when IsCorrectDBDate accepts them. Otherwise the envelope keeps its
      ' default, so the "is filled" checks that Save relies on stay false for those fields.
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Created) Then
        objectData.Created = dr.Created
      End If
      ' CType from Integer to an enum does not check the range. A database value with no matching
      ' enum member still converts and is carried as an unnamed numeric value.
      objectData.SigningOrder = CType(dr.SigningOrder, SigningOrder)
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.CompletedEnvelopeExpireDate) Then
        objectData.CompletedEnvelopeExpireDate = dr.CompletedEnvelopeExpireDate
      End If
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.SignExpireDate) Then
        objectData.SignExpireDate = dr.SignExpireDate
      End If
      objectData.Status = CType(dr.Status, EnvelopeStatus)
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.StatusDateTime) Then
        objectData.StatusDateTime = dr.StatusDateTime
      End If
      objectData.StatusText = dr.StatusText
      objectData.SubStatus = CType(dr.SubStatus, EnvelopeSubStatus)
      objectData.SigningType = CType(dr.SigningType, SigningType)
      objectData.SkipWsme = dr.SkipWsme
    End Sub

    ''' <summary>
    ''' Opens a connection, runs Envelope_LoadById and hands back an open reader. The caller owns it
    ''' and must close it to release the connection.
    ''' </summary>
    Private Function EnvelopeLoadById_DR(ByVal internalEnvelopeId As Integer) As SqlClient.SqlDataReader
      Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlClient.SqlCommand("Envelope_LoadById", Connection)

      Command.Parameters.Add("@InternalEnvelopeId", SqlDbType.Int).Value = internalEnvelopeId
      Command.CommandType = CommandType.StoredProcedure
      ' Open comes before Try. If Open throws, there is no open connection to close and the
      ' exception passes straight to LoadById.
      Connection.Open()
      Try
        ' CloseConnection ties the connection's lifetime to the reader, so closing the reader in
        ' LoadById also closes this connection. If ExecuteReader itself fails, the Catch closes
        ' the connection and rethrows the original exception unchanged.
        Return Command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        Connection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Typed view over the Envelope_LoadById result set. GetOrdinal resolves each column name to a
    ''' position, and the properties read the current row at those positions through the base
    ''' class's GartaNiaDB helpers.
    ''' </summary>
    Private Class EnvelopeLoadById
      Inherits Provider.StoredProcedureWrapperBase
      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Column lookup is by name, so the procedure may return columns in any order. A column
      ''' missing from the result set makes SqlDataReader.GetOrdinal throw IndexOutOfRangeException.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _InternalEnvelopeId = GartaNiaDB.SQLDataReader.GetOrdinal("InternalEnvelopeId")
        _EnvelopeId = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopeId")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _SigningOrder = GartaNiaDB.SQLDataReader.GetOrdinal("SigningOrder")
        _CompletedEnvelopeExpireDate = GartaNiaDB.SQLDataReader.GetOrdinal("CompletedEnvelopeExpireDate")
        _SignExpireDate = GartaNiaDB.SQLDataReader.GetOrdinal("SignExpireDate")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _StatusDateTime = GartaNiaDB.SQLDataReader.GetOrdinal("StatusDateTime")
        _StatusText = GartaNiaDB.SQLDataReader.GetOrdinal("StatusText")
        _SubStatus = GartaNiaDB.SQLDataReader.GetOrdinal("SubStatus")
        _SigningType = GartaNiaDB.SQLDataReader.GetOrdinal("SigningType")
        _SkipWsme = GartaNiaDB.SQLDataReader.GetOrdinal("SkipWsme")
      End Sub

      Public ReadOnly Property InternalEnvelopeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_InternalEnvelopeId)
        End Get
      End Property
      ''' <summary>
      ''' Returned as the text form of the value rather than through a typed getter. FillProperties
      ''' turns it back into a Guid.
      ''' </summary>
      Public ReadOnly Property EnvelopeId() As String
        Get
          Return GartaNiaDB.SQLDataReader(_EnvelopeId).ToString
        End Get
      End Property
      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property
      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property SigningOrder() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SigningOrder)
        End Get
      End Property
      Public ReadOnly Property CompletedEnvelopeExpireDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_CompletedEnvelopeExpireDate)
        End Get
      End Property
      Public ReadOnly Property SignExpireDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_SignExpireDate)
        End Get
      End Property
      Public ReadOnly Property Status() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property
      Public ReadOnly Property StatusDateTime() As Date
        Get
          Return GartaNiaDB.GetDateTime(_StatusDateTime)
        End Get
      End Property
      Public ReadOnly Property StatusText() As String
        Get
          Return GartaNiaDB.GetString(_StatusText)
        End Get
      End Property
      Public ReadOnly Property SubStatus() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SubStatus)
        End Get
      End Property

      Public ReadOnly Property SigningType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SigningType)
        End Get
      End Property

      Public ReadOnly Property SkipWsme() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_SkipWsme)
        End Get
      End Property


      ''' <summary>
      ''' These fields hold column ordinals, not values. They are filled by GetOrdinal and passed to
      ''' the GartaNiaDB getters for the current row.
      ''' </summary>
      Private _InternalEnvelopeId As Integer
      Private _EnvelopeId As Integer
      Private _CreatedBy As Integer
      Private _Created As Integer
      Private _SigningOrder As Integer
      Private _CompletedEnvelopeExpireDate As Integer
      Private _SignExpireDate As Integer
      Private _Status As Integer
      Private _StatusDateTime As Integer
      Private _StatusText As Integer
      Private _SubStatus As Integer
      Private _SigningType As Integer
      Private _SkipWsme As Integer
    End Class

#End Region

#Region " LoadActive"

    ''' <summary>
    ''' Loads all envelopes returned by Envelope_LoadActive and attaches their signers. It never
    ''' throws. Errors in either stage are logged under ExceptionType.SigningService and whatever
    ''' was loaded so far is returned, so the list can be incomplete without the caller being told.
    ''' </summary>
    Public Overrides Function LoadActive() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.Envelope)
      Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.Envelope)
      Dim dr As EnvelopeLoadActive

      Try
        ' The reader is wrapped right away. If the helper throws, dr stays Nothing and the Finally
        ' has nothing to close.
        dr = New EnvelopeLoadActive(EnvelopeLoadActive_DR())
        While dr.Read
          ' Each row gets a fresh Envelope from Envelope.Create before being filled, so no
          ' instance is shared between rows.
          Dim objectData As GartaNia.Fundamentals.Model.Signing.Envelope = GartaNia.Fundamentals.Model.Signing.Envelope.Create(DatabaseProvider)
          FillProperties(objectData, dr)
          objectList.Add(objectData)
        End While
      Catch ex As Exception
        Const exceptionText As String = "106515: Exception in LoadActive (load ActiveEnvelopes)"
        GartaNia.Fundamentals.Model.Log.LogException.LogFromService(DatabaseProvider, exceptionText + vbCrLf + ex.ToString, ExceptionType.SigningService)
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      ' Signers are loaded only after the reader is closed, so each Signer.LoadByEnvelope call
      ' runs without this reader's connection still open. An exception here stops the loop.
      ' Envelopes before the failing one have signers, and the rest keep whatever Envelope.Create
      ' gave them.
      Try
        For Each envelopeItem As GartaNia.Fundamentals.Model.Signing.Envelope In objectList
          Dim tmpSigners = GartaNia.Fundamentals.Model.Signing.Signer.LoadByEnvelope(Me.Provider, envelopeItem.InternalEnvelopeId)
          envelopeItem.Signers(False) = tmpSigners
        Next
      Catch ex As Exception
        Const exceptionText As String = "106515: Exception in LoadActive (load Signers)"
        GartaNia.Fundamentals.Model.Log.LogException.LogFromService(DatabaseProvider, exceptionText + vbCrLf + ex.ToString, ExceptionType.SigningService)
      End Try

      Return objectList

    End Function

    ''' <summary>
    ''' Copies one LoadActive row into the envelope. Instead of a full User it stores only the
    ''' creator's display name, and it sets AvoidLocalizeStatusString before any other property.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.Signing.Envelope, ByVal dr As EnvelopeLoadActive)
      ' Set first, so it is already in effect when the status fields are assigned further down.
      objectData.AvoidLocalizeStatusString = True
      objectData.InternalEnvelopeId = dr.InternalEnvelopeId
      objectData.EnvelopeId = New Guid(dr.EnvelopeId)
      objectData.CreatedById = dr.CreatedBy
      ' With a positive creator id, UserInformation.LoadById runs once per row, which means one
      ' extra lookup per envelope. With an id of 0 or less, CreatedByName is left untouched.
      If objectData.CreatedById > 0 Then
        Dim usrInfo As GartaNia.Fundamentals.Model.Users.UserInformation = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, objectData.CreatedById)
        If Not usrInfo Is Nothing Then
          objectData.CreatedByName = usrInfo.DisplayName
        Else
          ' When the user record can no longer be found, the name becomes the localized text
          ' behind the "@DeletedUser" label key instead of staying empty.
          objectData.CreatedByName = Label.GetLabel("@DeletedUser", DatabaseProvider)
        End If
      End If

      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Created) Then
        objectData.Created = dr.Created
      End If
      objectData.SigningOrder = CType(dr.SigningOrder, SigningOrder)
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.CompletedEnvelopeExpireDate) Then
        objectData.CompletedEnvelopeExpireDate = dr.CompletedEnvelopeExpireDate
      End If
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.SignExpireDate) Then
        objectData.SignExpireDate = dr.SignExpireDate
      End If
      objectData.Status = CType(dr.Status, EnvelopeStatus)
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.StatusDateTime) Then
        objectData.StatusDateTime = dr.StatusDateTime
      End If
      objectData.StatusText = dr.StatusText
      objectData.SubStatus = CType(dr.SubStatus, EnvelopeSubStatus)
      objectData.SigningType = CType(dr.SigningType, SigningType)
      objectData.SkipWsme = dr.SkipWsme

    End Sub

    ''' <summary>
    ''' Runs Envelope_LoadActive, which takes no parameters, and returns a reader that closes its
    ''' connection when the reader is closed.
    ''' </summary>
    Private Function EnvelopeLoadActive_DR() As SqlClient.SqlDataReader
      Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlClient.SqlCommand("Envelope_LoadActive", Connection)

      Command.CommandType = CommandType.StoredProcedure
      Connection.Open()
      Return Command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Typed view over the Envelope_LoadActive result set. It has the same columns and getters as
    ''' the LoadById wrapper but is a separate type, so the matching FillProperties overload is
    ''' chosen by the argument's type.
    ''' </summary>
    Private Class EnvelopeLoadActive
      Inherits Provider.StoredProcedureWrapperBase
      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves the same thirteen column names as the LoadById wrapper. A rename in the procedure
      ''' has to be made in every wrapper that reads that column.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _InternalEnvelopeId = GartaNiaDB.SQLDataReader.GetOrdinal("InternalEnvelopeId")
        _EnvelopeId = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopeId")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _SigningOrder = GartaNiaDB.SQLDataReader.GetOrdinal("SigningOrder")
        _CompletedEnvelopeExpireDate = GartaNiaDB.SQLDataReader.GetOrdinal("CompletedEnvelopeExpireDate")
        _SignExpireDate = GartaNiaDB.SQLDataReader.GetOrdinal("SignExpireDate")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _StatusDateTime = GartaNiaDB.SQLDataReader.GetOrdinal("StatusDateTime")
        _StatusText = GartaNiaDB.SQLDataReader.GetOrdinal("StatusText")
        _SubStatus = GartaNiaDB.SQLDataReader.GetOrdinal("SubStatus")
        _SigningType = GartaNiaDB.SQLDataReader.GetOrdinal("SigningType")
        _SkipWsme = GartaNiaDB.SQLDataReader.GetOrdinal("SkipWsme")
      End Sub

      Public ReadOnly Property InternalEnvelopeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_InternalEnvelopeId)
        End Get
      End Property
      Public ReadOnly Property EnvelopeId() As String
        Get
          Return GartaNiaDB.SQLDataReader(_EnvelopeId).ToString
        End Get
      End Property
      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property
      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property SigningOrder() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SigningOrder)
        End Get
      End Property
      Public ReadOnly Property CompletedEnvelopeExpireDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_CompletedEnvelopeExpireDate)
        End Get
      End Property
      Public ReadOnly Property SignExpireDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_SignExpireDate)
        End Get
      End Property
      Public ReadOnly Property Status() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property
      Public ReadOnly Property StatusDateTime() As Date
        Get
          Return GartaNiaDB.GetDateTime(_StatusDateTime)
        End Get
      End Property
      Public ReadOnly Property StatusText() As String
        Get
          Return GartaNiaDB.GetString(_StatusText)
        End Get
      End Property
      Public ReadOnly Property SubStatus() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SubStatus)
        End Get
      End Property

      Public ReadOnly Property SigningType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SigningType)
        End Get
      End Property

      Public ReadOnly Property SkipWsme() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_SkipWsme)
        End Get
      End Property

      ''' <summary>
      ''' Column positions for the active-envelope result set, filled once by GetOrdinal and then
      ''' reused for every row.
      ''' </summary>
      Private _InternalEnvelopeId As Integer
      Private _EnvelopeId As Integer
      Private _CreatedBy As Integer
      Private _Created As Integer
      Private _SigningOrder As Integer
      Private _CompletedEnvelopeExpireDate As Integer
      Private _SignExpireDate As Integer
      Private _Status As Integer
      Private _StatusDateTime As Integer
      Private _StatusText As Integer
      Private _SubStatus As Integer
      Private _SigningType As Integer
      Private _SkipWsme As Integer

    End Class

#End Region

#Region " LoadBySearchQuery"

    ''' <summary>
    ''' Loads envelopes matching a SearchQuery through Envelope_LoadByPeriod. Depending on the query
    ''' flags it also loads signers, envelope documents and their Document objects. A null query
    ''' returns Nothing rather than an empty list, and exceptions propagate after the reader is
    ''' closed.
    ''' </summary>
    Public Overrides Function LoadBySearchQuery(ByVal searchQuery As GartaNia.Fundamentals.Model.Signing.SearchQuery) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.Envelope)
      ' Callers must handle a Nothing result separately from an empty list.
      If searchQuery Is Nothing Then Return Nothing

      Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.Envelope)
      Dim dr As EnvelopeLoadByPeriod

      Try
        ' The query's dates, creator list, status and the current user all go into the procedure
        ' call; see EnvelopeLoadByPeriod_DR.
        dr = New EnvelopeLoadByPeriod(EnvelopeLoadByPeriod_DR(searchQuery))
        While dr.Read
          Dim objectData As GartaNia.Fundamentals.Model.Signing.Envelope = GartaNia.Fundamentals.Model.Signing.Envelope.Create(DatabaseProvider)
          FillProperties(objectData, dr)
          ' This signer load runs while the reader is still open, so Signer.LoadByEnvelope works
          ' alongside this reader's connection. The Nothing check only skips envelopes that
          ' already carry signers.
          If searchQuery.LoadSigners AndAlso objectData.Signers(False) Is Nothing Then
            objectData.Signers(False) = GartaNia.Fundamentals.Model.Signing.Signer.LoadByEnvelope(Me.Provider, objectData.InternalEnvelopeId)
          End If
          objectList.Add(objectData)
        End While
      Finally
        ' Closing the wrapper closes the reader and, through CommandBehavior.CloseConnection, its
        ' connection, both after a normal read and when an exception is on its way out.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      ' From here on the reader is closed. Each load below is a separate call per envelope, so the
      ' cost grows with the number of envelopes times the flags that are set.
      For Each envelopeItem As GartaNia.Fundamentals.Model.Signing.Envelope In objectList
        If searchQuery.LoadSigners Then
          Dim tmpSigners = GartaNia.Fundamentals.Model.Signing.Signer.LoadByEnvelope(Me.Provider, envelopeItem.InternalEnvelopeId)
          envelopeItem.Signers(False) = tmpSigners
        End If
        ' LoadDocuments is passed both to EnvelopeDocument.LoadByEnvelopeId and to the check
        ' below. When LoadDocuments is set, any envelope document still without a Document gets
        ' one here.
        If searchQuery.LoadEnvelopeDocuments Then
          Dim tmpEnvelopeDocuments = GartaNia.Fundamentals.Model.Signing.EnvelopeDocument.LoadByEnvelopeId(Me.Provider, envelopeItem.InternalEnvelopeId, searchQuery.LoadDocuments)
          ' Both a Nothing result and an empty list skip the document loop. In either case the
          ' result is still assigned to EnvelopeDocuments below.
          If tmpEnvelopeDocuments IsNot Nothing AndAlso tmpEnvelopeDocuments.Count > 0 Then
            If searchQuery.LoadDocuments Then
              For Each tmpEnvelopeDocument In tmpEnvelopeDocuments
                ' Entries that are Nothing, have no positive InternalDocumentId, or already hold a
                ' Document are skipped, so documents already attached by LoadByEnvelopeId are not
                ' loaded twice.
                If tmpEnvelopeDocument IsNot Nothing AndAlso tmpEnvelopeDocument.InternalDocumentId > 0 AndAlso tmpEnvelopeDocument.Document(False) Is Nothing Then
                  ' The Document is looked up by its internal id with all seven option flags set
                  ' to False. A Nothing result leaves the envelope document without a Document
                  ' instead of failing.
                  Dim tmpDocument = GartaNia.Fundamentals.Model.Document.LoadById(Me.Provider, tmpEnvelopeDocument.InternalDocumentId, False, False, False, False, False, False, False)
                  If tmpDocument IsNot Nothing Then
                    tmpEnvelopeDocument.Document(False) = tmpDocument
                  End If
                End If
              Next
            End If
          End If
          ' Assigned whenever LoadEnvelopeDocuments is set, even when the result is Nothing or
          ' empty, so the property reflects the last lookup.
          envelopeItem.EnvelopeDocuments(False) = tmpEnvelopeDocuments
        End If
      Next

      Return objectList

    End Function

    ''' <summary>
    ''' Copies one row of the period or simple-search result set. It fills the same envelope fields
    ''' as the other overloads plus a flat summary of the main document and its parent file. It does
    ''' not set AvoidLocalizeStatusString, unlike the LoadActive and LoadByDocumentId fills.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.Signing.Envelope, ByVal dr As EnvelopeLoadByPeriod)
      objectData.InternalEnvelopeId = dr.InternalEnvelopeId
      objectData.EnvelopeId = New Guid(dr.EnvelopeId)
      objectData.CreatedById = dr.CreatedBy
      If objectData.CreatedById > 0 Then
        Dim usrInfo As GartaNia.Fundamentals.Model.Users.UserInformation = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, objectData.CreatedById)
        If Not usrInfo Is Nothing Then
          objectData.CreatedByName = usrInfo.DisplayName
        Else
          objectData.CreatedByName = Label.GetLabel("@DeletedUser", DatabaseProvider)
        End If
      End If

      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Created) Then
        objectData.Created = dr.Created
      End If
      objectData.SigningOrder = CType(dr.SigningOrder, SigningOrder)
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.CompletedEnvelopeExpireDate) Then
        objectData.CompletedEnvelopeExpireDate = dr.CompletedEnvelopeExpireDate
      End If
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.SignExpireDate) Then
        objectData.SignExpireDate = dr.SignExpireDate
      End If
      objectData.Status = CType(dr.Status, EnvelopeStatus)
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.StatusDateTime) Then
        objectData.StatusDateTime = dr.StatusDateTime
      End If
      objectData.StatusText = dr.StatusText
      objectData.SubStatus = CType(dr.SubStatus, EnvelopeSubStatus)

      objectData.SigningType = CType(dr.SigningType, SigningType)
      objectData.SkipWsme = dr.SkipWsme

      ' The main document and parent file values are copied as flat properties on the envelope,
      ' not as Document or file objects, so no extra database call is made per row.
      objectData.MainDocumentDocumentId = dr.MainDocumentDocumentId
      objectData.MainDocumentTitle = dr.MainDocumentTitle
      objectData.MainDocumentExtension = dr.MainDocumentExtension
      objectData.MainDocumentLocked = dr.MainDocumentLocked
      objectData.MainDocumentShowIconInGreyTone = dr.MainDocumentShowIconInGreyTone
      ' The certification column is cast to the SigningType enum, so its integer values must line
      ' up with SigningType's members.
      objectData.MainDocumentCertifiedBySigning = CType(dr.MainDocumentCertifiedBySigning, SigningType)
      objectData.MainDocumentStatusId = dr.MainDocumentStatusId
      objectData.MainDocumentHasPermissionDocumentView = dr.MainDocumentHasPermissionDocumentView

      objectData.MainDocumentParentFileFileId = dr.MainDocumentParentFileFileId
      ' The comparison lowers both sides, so the match ignores case. A parent file title is
      ' replaced by the localized "@General_GeneralArchive" label only when the row is flagged as
      ' general archive and its stored title equals that key, for example
      ' "@general_generalarchive". Any other title, including a custom title on the general
      ' archive, is copied unchanged.
      If dr.MainDocumentParentFileIsGeneralArchive AndAlso dr.MainDocumentParentFileTitle.ToLower = "@General_GeneralArchive".ToLower Then
        objectData.MainDocumentParentFileTitle = Label.GetLabel("@General_GeneralArchive", DatabaseProvider)
      Else
        objectData.MainDocumentParentFileTitle = dr.MainDocumentParentFileTitle
      End If
      objectData.MainDocumentParentFileLocked = dr.MainDocumentParentFileLocked
      objectData.MainDocumentParentFileHasWebPage = dr.MainDocumentParentFileHasWebPage
      objectData.MainDocumentParentFileIsGeneralArchive = dr.MainDocumentParentFileIsGeneralArchive
      objectData.MainDocumentParentFileStatusId = dr.MainDocumentParentFileStatusId
      objectData.MainDocumentParentFileStatusIconId = dr.MainDocumentParentFileStatusIconId
      objectData.MainDocumentParentFileTypeId = dr.MainDocumentParentFileTypeId
      objectData.MainDocumentParentFileTypeIconId = dr.MainDocumentParentFileTypeIconId
      objectData.MainDocumentParentFileHasPermissionFileView = dr.MainDocumentParentFileHasPermissionFileView

    End Sub

    ''' <summary>
    ''' Builds the Envelope_LoadByPeriod call from the search query and returns an open reader that
    ''' closes its connection when closed.
    ''' </summary>
    Private Function EnvelopeLoadByPeriod_DR(ByVal searchQuery As GartaNia.Fundamentals.Model.Signing.SearchQuery) As SqlClient.SqlDataReader
      Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlClient.SqlCommand("Envelope_LoadByPeriod", Connection)

      ' Each range bound goes through CorrectDateToDBDate before binding, so whatever that helper
      ' does with out-of-range dates happens before SQL Server sees the value.
      Command.Parameters.Add("@StartedDateFrom", SqlDbType.DateTime).Value = GartaNia.Fundamentals.General.CorrectDateToDBDate(searchQuery.StartedDateFrom)
      Command.Parameters.Add("@StartedDateTo", SqlDbType.DateTime).Value = GartaNia.Fundamentals.General.CorrectDateToDBDate(searchQuery.StartedDateTo)
      Command.Parameters.Add("@DeadlineDateFrom", SqlDbType.DateTime).Value = GartaNia.Fundamentals.General.CorrectDateToDBDate(searchQuery.DeadlineDateFrom)
      Command.Parameters.Add("@DeadlineDateTo", SqlDbType.DateTime).Value = GartaNia.Fundamentals.General.CorrectDateToDBDate(searchQuery.DeadlineDateTo)
      ' The creator filter is passed as a single string parameter declared with size 500. How the
      ' list is split and matched happens inside the procedure.
      Command.Parameters.Add("@CreatedByUserIdList", SqlDbType.NVarChar, 500).Value = searchQuery.SearchUserIdList
      ' The current user's id is always sent, so results depend on who is signed in, not only on
      ' the query.
      Command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
      Command.Parameters.Add("@envelopeStatusId", SqlDbType.Int).Value = searchQuery.EnvelopeStatusId

      Command.CommandType = CommandType.StoredProcedure
      Connection.Open()
      Return Command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Typed view over the period result set. Besides the thirteen envelope columns it exposes main
    ''' document and parent file columns. LoadBySimpleSearch also uses it, so both procedures must
    ''' return all these columns.
    ''' </summary>
    Private Class EnvelopeLoadByPeriod
      Inherits Provider.StoredProcedureWrapperBase
      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' All thirty-one names must be present in the result set. A missing one makes
      ''' SqlDataReader.GetOrdinal throw IndexOutOfRangeException.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _InternalEnvelopeId = GartaNiaDB.SQLDataReader.GetOrdinal("InternalEnvelopeId")
        _EnvelopeId = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopeId")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _SigningOrder = GartaNiaDB.SQLDataReader.GetOrdinal("SigningOrder")
        _CompletedEnvelopeExpireDate = GartaNiaDB.SQLDataReader.GetOrdinal("CompletedEnvelopeExpireDate")
        _SignExpireDate = GartaNiaDB.SQLDataReader.GetOrdinal("SignExpireDate")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _StatusDateTime = GartaNiaDB.SQLDataReader.GetOrdinal("StatusDateTime")
        _StatusText = GartaNiaDB.SQLDataReader.GetOrdinal("StatusText")
        _SubStatus = GartaNiaDB.SQLDataReader.GetOrdinal("SubStatus")
        _SigningType = GartaNiaDB.SQLDataReader.GetOrdinal("SigningType")
        _SkipWsme = GartaNiaDB.SQLDataReader.GetOrdinal("SkipWsme")

        ' Main document columns, read by FillProperties into the flat MainDocument properties of
        ' the envelope.
        _MainDocumentDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("MainDocumentDocumentId")
        _MainDocumentTitle = GartaNiaDB.SQLDataReader.GetOrdinal("MainDocumentTitle")
        _MainDocumentExtension = GartaNiaDB.SQLDataReader.GetOrdinal("MainDocumentExtension")
        _MainDocumentLocked = GartaNiaDB.SQLDataReader.GetOrdinal("MainDocumentLocked")
        _MainDocumentShowIconInGreyTone = GartaNiaDB.SQLDataReader.GetOrdinal("MainDocumentShowIconInGreyTone")
        _MainDocumentCertifiedBySigning = GartaNiaDB.SQLDataReader.GetOrdinal("MainDocumentCertifiedBySigning")
        _MainDocumentStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("MainDocumentStatusId")
        _MainDocumentHasPermissionDocumentView = GartaNiaDB.SQLDataReader.GetOrdinal("MainDocumentHasPermissionDocumentView")

        ' Parent file columns of the main document. The title is combined with the general archive
        ' flag when it is copied.
        _MainDocumentParentFileFileId = GartaNiaDB.SQLDataReader.GetOrdinal("MainDocumentParentFileFileId")
        _MainDocumentParentFileTitle = GartaNiaDB.SQLDataReader.GetOrdinal("MainDocumentParentFileTitle")
        _MainDocumentParentFileLocked = GartaNiaDB.SQLDataReader.GetOrdinal("MainDocumentParentFileLocked")
        _MainDocumentParentFileHasWebPage = GartaNiaDB.SQLDataReader.GetOrdinal("MainDocumentParentFileHasWebPage")
        _MainDocumentParentFileIsGeneralArchive = GartaNiaDB.SQLDataReader.GetOrdinal("MainDocumentParentFileIsGeneralArchive")
        _MainDocumentParentFileStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("MainDocumentParentFileStatusId")
        _MainDocumentParentFileStatusIconId = GartaNiaDB.SQLDataReader.GetOrdinal("MainDocumentParentFileStatusIconId")
        _MainDocumentParentFileTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("MainDocumentParentFileTypeId")
        _MainDocumentParentFileTypeIconId = GartaNiaDB.SQLDataReader.GetOrdinal("MainDocumentParentFileTypeIconId")
        _MainDocumentParentFileHasPermissionFileView = GartaNiaDB.SQLDataReader.GetOrdinal("MainDocumentParentFileHasPermissionFileView")

      End Sub

      Public ReadOnly Property InternalEnvelopeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_InternalEnvelopeId)
        End Get
      End Property

      ''' <summary>
      ''' The text form of the identifier, as in the other wrappers, parsed back into a Guid by
      ''' FillProperties.
      ''' </summary>
      Public ReadOnly Property EnvelopeId() As String
        Get
          Return GartaNiaDB.SQLDataReader(_EnvelopeId).ToString
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property SigningOrder() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SigningOrder)
        End Get
      End Property

      Public ReadOnly Property CompletedEnvelopeExpireDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_CompletedEnvelopeExpireDate)
        End Get
      End Property

      Public ReadOnly Property SignExpireDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_SignExpireDate)
        End Get
      End Property

      Public ReadOnly Property Status() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property StatusDateTime() As Date
        Get
          Return GartaNiaDB.GetDateTime(_StatusDateTime)
        End Get
      End Property

      Public ReadOnly Property StatusText() As String
        Get
          Return GartaNiaDB.GetString(_StatusText)
        End Get
      End Property

      Public ReadOnly Property SubStatus() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SubStatus)
        End Get
      End Property

      Public ReadOnly Property SigningType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SigningType)
        End Get
      End Property

      Public ReadOnly Property SkipWsme() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_SkipWsme)
        End Get
      End Property

      Public ReadOnly Property MainDocumentDocumentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MainDocumentDocumentId)
        End Get
      End Property

      Public ReadOnly Property MainDocumentTitle() As String
        Get
          Return GartaNiaDB.GetString(_MainDocumentTitle)
        End Get
      End Property

      Public ReadOnly Property MainDocumentExtension() As String
        Get
          Return GartaNiaDB.GetString(_MainDocumentExtension)
        End Get
      End Property

      Public ReadOnly Property MainDocumentLocked() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_MainDocumentLocked)
        End Get
      End Property

      Public ReadOnly Property MainDocumentShowIconInGreyTone() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_MainDocumentShowIconInGreyTone)
        End Get
      End Property

      Public ReadOnly Property MainDocumentStatusId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MainDocumentStatusId)
        End Get
      End Property

      Public ReadOnly Property MainDocumentHasPermissionDocumentView() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_MainDocumentHasPermissionDocumentView)
        End Get
      End Property

      Public ReadOnly Property MainDocumentCertifiedBySigning() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MainDocumentCertifiedBySigning)
        End Get
      End Property


      Public ReadOnly Property MainDocumentParentFileFileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MainDocumentParentFileFileId)
        End Get
      End Property

      Public ReadOnly Property MainDocumentParentFileTitle() As String
        Get
          Return GartaNiaDB.GetString(_MainDocumentParentFileTitle)
        End Get
      End Property

      Public ReadOnly Property MainDocumentParentFileLocked() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_MainDocumentParentFileLocked)
        End Get
      End Property

      Public ReadOnly Property MainDocumentParentFileHasWebPage() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_MainDocumentParentFileHasWebPage)
        End Get
      End Property

      Public ReadOnly Property MainDocumentParentFileIsGeneralArchive() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_MainDocumentParentFileIsGeneralArchive)
        End Get
      End Property

      Public ReadOnly Property MainDocumentParentFileStatusId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MainDocumentParentFileStatusId)
        End Get
      End Property

      Public ReadOnly Property MainDocumentParentFileStatusIconId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MainDocumentParentFileStatusIconId)
        End Get
      End Property

      Public ReadOnly Property MainDocumentParentFileTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MainDocumentParentFileTypeId)
        End Get
      End Property

      Public ReadOnly Property MainDocumentParentFileTypeIconId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_MainDocumentParentFileTypeIconId)
        End Get
      End Property

      Public ReadOnly Property MainDocumentParentFileHasPermissionFileView() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_MainDocumentParentFileHasPermissionFileView)
        End Get
      End Property


      ''' <summary>
      ''' Column positions for the period result set. They are resolved once by GetOrdinal and are
      ''' valid only for the reader they were taken from.
      ''' </summary>
      Private _InternalEnvelopeId As Integer
      Private _EnvelopeId As Integer
      Private _CreatedBy As Integer
      Private _Created As Integer
      Private _SigningOrder As Integer
      Private _CompletedEnvelopeExpireDate As Integer
      Private _SignExpireDate As Integer
      Private _Status As Integer
      Private _StatusDateTime As Integer
      Private _StatusText As Integer
      Private _SubStatus As Integer
      Private _SigningType As Integer
      Private _SkipWsme As Integer

      Private _MainDocumentDocumentId As Integer
      Private _MainDocumentTitle As Integer
      Private _MainDocumentExtension As Integer
      Private _MainDocumentLocked As Integer
      Private _MainDocumentShowIconInGreyTone As Integer
      Private _MainDocumentCertifiedBySigning As Integer
      Private _MainDocumentStatusId As Integer
      Private _MainDocumentHasPermissionDocumentView As Integer

      Private _MainDocumentParentFileFileId As Integer
      Private _MainDocumentParentFileTitle As Integer
      Private _MainDocumentParentFileLocked As Integer
      Private _MainDocumentParentFileHasWebPage As Integer
      Private _MainDocumentParentFileIsGeneralArchive As Integer
      Private _MainDocumentParentFileStatusId As Integer
      Private _MainDocumentParentFileStatusIconId As Integer
      Private _MainDocumentParentFileTypeId As Integer
      Private _MainDocumentParentFileTypeIconId As Integer
      Private _MainDocumentParentFileHasPermissionFileView As Integer

    End Class

#End Region

#Region " LoadByDocumentId"

    ''' <summary>
    ''' Loads the envelopes linked to one document through Envelope_LoadByDocumentId and, when
    ''' loadSigners is True, attaches signers to each envelope that has none. Exceptions propagate
    ''' after the reader is closed, and an empty list is returned when nothing matches.
    ''' </summary>
    Public Overrides Function LoadByDocumentId(ByVal documentId As Integer, ByVal loadSigners As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.Envelope)
      Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.Envelope)
      Dim dr As EnvelopeLoadByDocumentId
      Dim objectData As GartaNia.Fundamentals.Model.Signing.Envelope

      Try
        ' If the helper throws, dr stays Nothing and the Finally skips closing.
        dr = New EnvelopeLoadByDocumentId(EnvelopeLoadByDocumentId_DR(documentId))
        While dr.Read
          objectData = GartaNia.Fundamentals.Model.Signing.Envelope.Create(DatabaseProvider)
          FillProperties(objectData, dr)
          objectList.Add(objectData)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try
      ' Signer loading starts only after the reader is closed, so each lookup runs on its own
      ' connection.
      If loadSigners AndAlso objectList IsNot Nothing AndAlso objectList.Count > 0 Then
        For Each environelope In objectList
          If environelope IsNot Nothing Then
            ' Envelopes whose signer list is Nothing or empty are loaded. An envelope that already
            ' has at least one signer keeps its list.
            If environelope.Signers(False) Is Nothing OrElse environelope.Signers(False).Count <= 0 Then
              ' Signers come from the provider's Signer member here, while the other load methods
              ' call the shared Signer.LoadByEnvelope with the provider as an argument.
              environelope.Signers(False) = Me.Provider.Signer.LoadByEnvelope(environelope.InternalEnvelopeId)
            End If
          End If
        Next
      End If

      Return objectList

    End Function

    ''' <summary>
    ''' Copies one LoadByDocumentId row. Apart from the reader type, it does the same as the
    ''' LoadActive fill, including the creator display name lookup and AvoidLocalizeStatusString.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.Signing.Envelope, ByVal dr As EnvelopeLoadByDocumentId)
      objectData.AvoidLocalizeStatusString = True
      objectData.InternalEnvelopeId = dr.InternalEnvelopeId
      objectData.EnvelopeId = New Guid(dr.EnvelopeId)
      objectData.CreatedById = dr.CreatedBy
      If objectData.CreatedById > 0 Then
        Dim usrInfo As GartaNia.Fundamentals.Model.Users.UserInformation = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, objectData.CreatedById)
        If Not usrInfo Is Nothing Then
          objectData.CreatedByName = usrInfo.DisplayName
        Else
          objectData.CreatedByName = Label.GetLabel("@DeletedUser", DatabaseProvider)
        End If
      End If
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Created) Then
        objectData.Created = dr.Created
      End If
      objectData.SigningOrder = CType(dr.SigningOrder, SigningOrder)
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.CompletedEnvelopeExpireDate) Then
        objectData.CompletedEnvelopeExpireDate = dr.CompletedEnvelopeExpireDate
      End If
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.SignExpireDate) Then
        objectData.SignExpireDate = dr.SignExpireDate
      End If
      objectData.Status = CType(dr.Status, EnvelopeStatus)
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.StatusDateTime) Then
        objectData.StatusDateTime = dr.StatusDateTime
      End If
      objectData.StatusText = dr.StatusText
      objectData.SubStatus = CType(dr.SubStatus, EnvelopeSubStatus)
      objectData.SigningType = CType(dr.SigningType, SigningType)
      objectData.SkipWsme = dr.SkipWsme

    End Sub

    ''' <summary>
    ''' Runs Envelope_LoadByDocumentId for one document and returns an open reader that closes its
    ''' connection when closed.
    ''' </summary>
    Private Function EnvelopeLoadByDocumentId_DR(ByVal documentId As Integer) As SqlClient.SqlDataReader
      Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlClient.SqlCommand("Envelope_LoadByDocumentId", Connection)

      Command.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
      ' The user id is taken from DatabaseProvider.UserId here, while the period and simple-search
      ' helpers read DatabaseProvider.CurrentUser.UserId.
      Command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      Command.CommandType = CommandType.StoredProcedure
      Connection.Open()
      Return Command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Typed view over the Envelope_LoadByDocumentId result set. It has the same thirteen envelope
    ''' columns as the LoadById and LoadActive wrappers.
    ''' </summary>
    Private Class EnvelopeLoadByDocumentId
      Inherits Provider.StoredProcedureWrapperBase
      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves the thirteen envelope column names once per reader. The getters then read the
      ''' current row at those positions.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _InternalEnvelopeId = GartaNiaDB.SQLDataReader.GetOrdinal("InternalEnvelopeId")
        _EnvelopeId = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopeId")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _SigningOrder = GartaNiaDB.SQLDataReader.GetOrdinal("SigningOrder")
        _CompletedEnvelopeExpireDate = GartaNiaDB.SQLDataReader.GetOrdinal("CompletedEnvelopeExpireDate")
        _SignExpireDate = GartaNiaDB.SQLDataReader.GetOrdinal("SignExpireDate")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _StatusDateTime = GartaNiaDB.SQLDataReader.GetOrdinal("StatusDateTime")
        _StatusText = GartaNiaDB.SQLDataReader.GetOrdinal("StatusText")
        _SubStatus = GartaNiaDB.SQLDataReader.GetOrdinal("SubStatus")
        _SigningType = GartaNiaDB.SQLDataReader.GetOrdinal("SigningType")
        _SkipWsme = GartaNiaDB.SQLDataReader.GetOrdinal("SkipWsme")
      End Sub

      Public ReadOnly Property InternalEnvelopeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_InternalEnvelopeId)
        End Get
      End Property

      Public ReadOnly Property EnvelopeId() As String
        Get
          Return GartaNiaDB.SQLDataReader(_EnvelopeId).ToString
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property SigningOrder() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SigningOrder)
        End Get
      End Property

      Public ReadOnly Property CompletedEnvelopeExpireDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_CompletedEnvelopeExpireDate)
        End Get
      End Property

      Public ReadOnly Property SignExpireDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_SignExpireDate)
        End Get
      End Property

      Public ReadOnly Property Status() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property StatusDateTime() As Date
        Get
          Return GartaNiaDB.GetDateTime(_StatusDateTime)
        End Get
      End Property

      Public ReadOnly Property StatusText() As String
        Get
          Return GartaNiaDB.GetString(_StatusText)
        End Get
      End Property

      Public ReadOnly Property SubStatus() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SubStatus)
        End Get
      End Property

      Public ReadOnly Property SigningType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SigningType)
        End Get
      End Property

      Public ReadOnly Property SkipWsme() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_SkipWsme)
        End Get
      End Property


      ''' <summary>
      ''' Column positions for the document-linked result set. They are resolved once by GetOrdinal
      ''' and reused for every row.
      ''' </summary>
      Private _InternalEnvelopeId As Integer
      Private _EnvelopeId As Integer
      Private _CreatedBy As Integer
      Private _Created As Integer
      Private _SigningOrder As Integer
      Private _CompletedEnvelopeExpireDate As Integer
      Private _SignExpireDate As Integer
      Private _Status As Integer
      Private _StatusDateTime As Integer
      Private _StatusText As Integer
      Private _SubStatus As Integer
      Private _SigningType As Integer
      Private _SkipWsme As Integer

    End Class

#End Region

#Region " LoadBySimpleSearch"

    ''' <summary>
    ''' Loads envelopes for a record id string through Envelope_LoadBySimpleSearch and returns them
    ''' without signers or documents. Exceptions propagate after the reader is closed.
    ''' </summary>
    Public Overrides Function LoadBySimpleSearch(ByVal searchText As String, recordIdString As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.Envelope)

      Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.Envelope)
      Dim dr As EnvelopeLoadByPeriod

      Try
        ' The simple-search reader is read through the period wrapper, so the period
        ' FillProperties overload is used and the result set must include the main document and
        ' parent file columns.
        dr = New EnvelopeLoadByPeriod(LoadBySimpleSearch_DR(recordIdString))
        While dr.Read
          Dim objectData As GartaNia.Fundamentals.Model.Signing.Envelope = GartaNia.Fundamentals.Model.Signing.Envelope.Create(DatabaseProvider)
          FillProperties(objectData, dr)
          objectList.Add(objectData)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objectList

    End Function

    Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.Signing.Envelope, ByVal dr As EnvelopeLoadBySimpleSearch)
      objectData.InternalEnvelopeId = dr.InternalEnvelopeId
      objectData.EnvelopeId = New Guid(dr.EnvelopeId)
      objectData.CreatedById = dr.CreatedBy
      If objectData.CreatedById > 0 Then
        Dim usrInfo As GartaNia.Fundamentals.Model.Users.UserInformation = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, objectData.CreatedById)
        If Not usrInfo Is Nothing Then
          objectData.CreatedByName = usrInfo.DisplayName
        Else
          objectData.CreatedByName = Label.GetLabel("@DeletedUser", DatabaseProvider)
        End If
      End If

      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Created) Then
        objectData.Created = dr.Created
      End If
      objectData.SigningOrder = CType(dr.SigningOrder, SigningOrder)
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.CompletedEnvelopeExpireDate) Then
        objectData.CompletedEnvelopeExpireDate = dr.CompletedEnvelopeExpireDate
      End If
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.SignExpireDate) Then
        objectData.SignExpireDate = dr.SignExpireDate
      End If
      objectData.Status = CType(dr.Status, EnvelopeStatus)
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.StatusDateTime) Then
        objectData.StatusDateTime = dr.StatusDateTime
      End If
      objectData.StatusText = dr.StatusText
      objectData.SubStatus = CType(dr.SubStatus, EnvelopeSubStatus)
      objectData.SigningType = CType(dr.SigningType, SigningType)
      objectData.SkipWsme = dr.SkipWsme

    End Sub

    ''' <summary>
    ''' Runs Envelope_LoadBySimpleSearch for the current user and the given record id string, and
    ''' returns an open reader that closes its connection when closed.
    ''' </summary>
    Private Function LoadBySimpleSearch_DR(ByVal recordIdString As String) As SqlClient.SqlDataReader
      Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlClient.SqlCommand("Envelope_LoadBySimpleSearch", Connection)

      Command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
      ' No size is given, so SqlClient takes the parameter size from the string passed in. A
      ' Nothing value is sent without a value.
      Command.Parameters.Add("@RecordIdString", SqlDbType.NVarChar).Value = recordIdString

      Command.CommandType = CommandType.StoredProcedure
      Connection.Open()
      Return Command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function


    ''' <summary>
    ''' Typed view over the thirteen envelope columns used by the EnvelopeLoadBySimpleSearch fill
    ''' overload.
    ''' </summary>
    Private Class EnvelopeLoadBySimpleSearch
      Inherits Provider.StoredProcedureWrapperBase
      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves the envelope column names by name, so the column order in the result set does not
      ''' matter.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _InternalEnvelopeId = GartaNiaDB.SQLDataReader.GetOrdinal("InternalEnvelopeId")
        _EnvelopeId = GartaNiaDB.SQLDataReader.GetOrdinal("EnvelopeId")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _SigningOrder = GartaNiaDB.SQLDataReader.GetOrdinal("SigningOrder")
        _CompletedEnvelopeExpireDate = GartaNiaDB.SQLDataReader.GetOrdinal("CompletedEnvelopeExpireDate")
        _SignExpireDate = GartaNiaDB.SQLDataReader.GetOrdinal("SignExpireDate")
        _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
        _StatusDateTime = GartaNiaDB.SQLDataReader.GetOrdinal("StatusDateTime")
        _StatusText = GartaNiaDB.SQLDataReader.GetOrdinal("StatusText")
        _SubStatus = GartaNiaDB.SQLDataReader.GetOrdinal("SubStatus")
        _SigningType = GartaNiaDB.SQLDataReader.GetOrdinal("SigningType")
        _SkipWsme = GartaNiaDB.SQLDataReader.GetOrdinal("SkipWsme")
      End Sub

      Public ReadOnly Property InternalEnvelopeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_InternalEnvelopeId)
        End Get
      End Property

      Public ReadOnly Property EnvelopeId() As String
        Get
          Return GartaNiaDB.SQLDataReader(_EnvelopeId).ToString
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property SigningOrder() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SigningOrder)
        End Get
      End Property

      Public ReadOnly Property CompletedEnvelopeExpireDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_CompletedEnvelopeExpireDate)
        End Get
      End Property

      Public ReadOnly Property SignExpireDate() As Date
        Get
          Return GartaNiaDB.GetDateTime(_SignExpireDate)
        End Get
      End Property

      Public ReadOnly Property Status() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property StatusDateTime() As Date
        Get
          Return GartaNiaDB.GetDateTime(_StatusDateTime)
        End Get
      End Property

      Public ReadOnly Property StatusText() As String
        Get
          Return GartaNiaDB.GetString(_StatusText)
        End Get
      End Property

      Public ReadOnly Property SubStatus() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SubStatus)
        End Get
      End Property

      Public ReadOnly Property SigningType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SigningType)
        End Get
      End Property

      Public ReadOnly Property SkipWsme() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_SkipWsme)
        End Get
      End Property


      ''' <summary>
      ''' Column positions for this wrapper's result set. They are set in GetOrdinal and passed to
      ''' the GartaNiaDB getters for the current row.
      ''' </summary>
      Private _InternalEnvelopeId As Integer
      Private _EnvelopeId As Integer
      Private _CreatedBy As Integer
      Private _Created As Integer
      Private _SigningOrder As Integer
      Private _CompletedEnvelopeExpireDate As Integer
      Private _SignExpireDate As Integer
      Private _Status As Integer
      Private _StatusDateTime As Integer
      Private _StatusText As Integer
      Private _SubStatus As Integer
      Private _SigningType As Integer
      Private _SkipWsme As Integer

    End Class

#End Region

  End Class

End Namespace
