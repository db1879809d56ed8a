' Persists and loads the signers of signing envelopes through SQL Server stored procedures, as the
' database-backed signer provider. Save writes every signer field and returns the procedure's
' return value, SaveStatus changes only status and rejection reason, and Delete removes by
' internal id; each opens its own connection and closes it in Finally. LoadById and LoadByEnvelope
' get a reader from their _DR helper, wrap it in a nested ordinal-caching class and copy rows
' through an overloaded FillProperties chosen by the wrapper type. The two loads differ in one
' respect: LoadById also loads the owning Envelope, while LoadByEnvelope leaves it unset.
Imports Microsoft.Data.SqlClient
Imports System.Data

Namespace Model.Providers.Database.Signing

  ''' <summary>
  ''' Database implementation of the signer provider; every method reaches SQL Server through
  ''' DatabaseProvider.ConnectionString.
  ''' </summary>
  Public Class Signer
    Inherits Model.Providers.Signing.Signer

#Region " Constructors "

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Casts the base Provider to the database Provider type to reach ConnectionString; CType
    ''' throws InvalidCastException if the instance holds a different provider type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

#End Region

#Region " Methods "

    Public Overrides Function Save(signer As Model.Signing.Signer) As Integer

      Dim db As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim sp As New SqlCommand("Signer_Save", db)
      Dim result As Integer

      Try

        With sp.Parameters
          .Add("@InternalSignerId", SqlDbType.Int).Value = signer.InternalSignerId
          .Add("SignerId", SqlDbType.UniqueIdentifier).Value = signer.SignerId
          .Add("@InternalEnvelopeID", SqlDbType.Int).Value = signer.InternalEnvelopeId
          ' Enum values such as TableId and Status are sent as their underlying integers, so the
          ' database stores the enum numbers, not names.
          .Add("@TableId", SqlDbType.Int).Value = CType(signer.TableId, Integer)
          .Add("@RecordId", SqlDbType.Int).Value = signer.RecordId
          ' Name and email are declared NVarChar(100) and the phone NVarChar(20); SqlClient sends
          ' at most the declared size, so longer input is cut to that length.
          .Add("@SignerFullName", SqlDbType.NVarChar, 100).Value = signer.SignerFullName
          .Add("@SignerEmail", SqlDbType.NVarChar, 100).Value = signer.SignerEmail

          ' Empty or Nothing optional strings are sent as DBNull so the column receives NULL
          ' instead of an empty string; a SignerMobilePhone of "" is therefore stored as NULL.
          ' AccessCode and RejectedReason below follow the same rule.
          If Not String.IsNullOrEmpty(signer.SignerMobilePhone) Then
            .Add("@SignerMobilePhone", SqlDbType.NVarChar, 20).Value = signer.SignerMobilePhone
          Else
            .Add("@SignerMobilePhone", SqlDbType.NVarChar, 20).Value = DBNull.Value
          End If

          If Not String.IsNullOrEmpty(signer.AccessCode) Then
            .Add("@AccessCode", SqlDbType.NVarChar).Value = signer.AccessCode
          Else
            .Add("@AccessCode", SqlDbType.NVarChar).Value = DBNull.Value
          End If

          .Add("@Sort", SqlDbType.Int).Value = signer.Sort
          .Add("@Status", SqlDbType.Int).Value = CType(signer.Status, Integer)

          .Add("@RoleId", SqlDbType.Int).Value = signer.RoleId

          If Not String.IsNullOrEmpty(signer.RejectedReason) Then
            .Add("@RejectedReason", SqlDbType.NVarChar).Value = signer.RejectedReason
          Else
            .Add("@RejectedReason", SqlDbType.NVarChar).Value = DBNull.Value
          End If

          ' The Boolean maps directly to a SQL bit, True as 1 and False as 0.
          .Add("@ReminderPaused", SqlDbType.Bit).Value = signer.ReminderPaused

          ' Declared as a ReturnValue, so nothing is sent for it; it is only filled by the
          ' procedure's RETURN statement during execution.
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        sp.CommandType = CommandType.StoredProcedure

        db.Open()
        sp.ExecuteNonQuery()

        ' Read only after ExecuteNonQuery, since the value is set then; a procedure that ends
        ' without an explicit RETURN yields 0 here.
        result = CType(sp.Parameters("@ReturnId").Value, Integer)

      Catch ex As Exception
        Throw New Exception(ex.Message, ex)
      Finally
        If db IsNot Nothing Then
          db.Close()
        End If
      End Try

      Return result

    End Function

    ''' <summary>
    ''' Changes only status and rejection reason of one signer through Signer_SaveStatus; an empty
    ''' or Nothing reason is sent as NULL, and the status goes as its enum integer.
    ''' </summary>
    Public Overrides Sub SaveStatus(internalSignerId As Integer, status As SigningEnums.SignerStatus, rejectedReason As String)

      Dim db As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim sp As New SqlCommand("Signer_SaveStatus", db)

      Try

        With sp.Parameters
          .Add("@InternalSignerId", SqlDbType.Int).Value = internalSignerId
          .Add("@Status", SqlDbType.Int).Value = CType(status, Integer)
          If Not String.IsNullOrEmpty(rejectedReason) Then
            .Add("@RejectedReason", SqlDbType.NVarChar).Value = rejectedReason
          Else
            .Add("@RejectedReason", SqlDbType.NVarChar).Value = DBNull.Value
          End If
        End With

        sp.CommandType = CommandType.StoredProcedure

        db.Open()
        sp.ExecuteNonQuery()

      Catch ex As Exception
        Throw New Exception(ex.Message, ex)
      Finally
        If db IsNot Nothing Then
          db.Close()
        End If
      End Try

    End Sub

    ''' <summary>
    ''' Removes one signer by internal id through Signer_Delete; the command is built inside the
    ''' Try, so errors while building it are wrapped the same way as execution errors.
    ''' </summary>
    Public Overrides Sub Delete(internalSignerId As Integer)

      Dim db As New SqlConnection(DatabaseProvider.ConnectionString)

      Try
        Dim sp As New SqlCommand("Signer_Delete", db)
        sp.Parameters.Add("@InternalSignerId", SqlDbType.Int).Value = internalSignerId
        sp.CommandType = CommandType.StoredProcedure

        db.Open()
        sp.ExecuteNonQuery()

      Catch ex As Exception
        Throw New Exception(ex.Message, ex)
      Finally
        If db IsNot Nothing Then
          db.Close()
        End If
      End Try

    End Sub

    ''' <summary>
    ''' Returns the signer with the given internal id, or Nothing when Signer_LoadById yields no
    ''' row; only the first row is read even if more come back.
    ''' </summary>
    Public Overrides Function LoadById(internalSignerId As Integer) As Model.Signing.Signer

      Dim result As Model.Signing.Signer = Nothing
      Dim dr As SignerLoadById = Nothing

      Try
        ' The reader owns its connection through CommandBehavior.CloseConnection, and the Finally
        ' closes dr so the connection goes even if mapping throws.
        dr = New SignerLoadById(SignerLoadById_DR(internalSignerId))
        If dr.Read Then
          result = Model.Signing.Signer.Create(DatabaseProvider)
          FillProperties(result, dr)
        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return result

    End Function

    ''' <summary>
    ''' Maps the current SignerLoadById row. Unlike the SignerLoadByEnvelope overload, it also loads
    ''' the owning envelope, and does so while this signer's reader is still open.
    ''' </summary>
    Private Sub FillProperties(objectData As Model.Signing.Signer, dr As SignerLoadById)

      objectData.InternalSignerId = dr.InternalSignerId
      ' A NULL SignerId becomes an empty string in the wrapper, which New Guid rejects with a
      ' FormatException that ends the load.
      objectData.SignerId = New Guid(dr.SignerId)
      objectData.InternalEnvelopeId = dr.InternalEnvelopeID
      If objectData.InternalEnvelopeId > 0 Then
        ' The envelope is loaded only for a positive InternalEnvelopeId; with 0 or less, Envelope
        ' stays unset.
        objectData.Envelope(False) = Model.Signing.Envelope.LoadById(DatabaseProvider, objectData.InternalEnvelopeId)
      End If
      ' TableId and Status are cast from integers with no range check, so unknown numbers are kept
      ' as undefined enum values.
      objectData.TableId = CType(dr.TableId, GartaNia.Fundamentals.Enums.TableId)
      objectData.RecordId = dr.RecordId
      objectData.SignerFullName = dr.SignerFullName
      objectData.SignerEmail = dr.SignerEmail
      objectData.SignerMobilePhone = dr.SignerMobilePhone
      objectData.AccessCode = dr.AccessCode
      objectData.Sort = dr.Sort
      objectData.Status = CType(dr.Status, SigningEnums.SignerStatus)
      objectData.RejectedReason = dr.RejectedReason
      objectData.RoleId = dr.RoleId
      objectData.ReminderPaused = dr.ReminderPaused

    End Sub

    ''' <summary>
    ''' Opens a connection and returns a reader over Signer_LoadById; if ExecuteReader throws, the
    ''' Catch closes the connection and rethrows unchanged, otherwise the caller closes it by
    ''' closing the reader.
    ''' </summary>
    Private Function SignerLoadById_DR(internalSignerId As Integer) As SqlDataReader

      Dim db As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim sp As New SqlCommand("Signer_LoadById", db)

      sp.Parameters.Add("@InternalSignerId", SqlDbType.Int).Value = internalSignerId
      sp.CommandType = CommandType.StoredProcedure

      db.Open()
      Try
        Return sp.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        db.Close()
        Throw
      End Try

    End Function

    ''' <summary>
    ''' Returns every signer row of one envelope in the order the procedure delivers them, with no
    ''' in-memory sort; an envelope without signers yields an empty list, not Nothing.
    ''' </summary>
    Public Overrides Function LoadByEnvelope(internalEnvelopeId As Integer) As GartaNiaObjectList(Of Model.Signing.Signer)

      Dim result As New GartaNiaObjectList(Of Model.Signing.Signer)
      Dim dr As SignerLoadByEnvelope = Nothing

      Try
        dr = New SignerLoadByEnvelope(SignerLoadByEnvelope_DR(internalEnvelopeId))
        While dr.Read
          Dim o As Model.Signing.Signer = Model.Signing.Signer.Create(DatabaseProvider)
          FillProperties(o, dr)
          result.Add(o)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return result

    End Function

    ''' <summary>
    ''' Maps the current SignerLoadByEnvelope row with the same fields as the SignerLoadById
    ''' overload but without loading the envelope, so each signer's Envelope stays unset while
    ''' InternalEnvelopeId is filled.
    ''' </summary>
    Private Sub FillProperties(objectData As Model.Signing.Signer, dr As SignerLoadByEnvelope)

      objectData.InternalSignerId = dr.InternalSignerId
      objectData.SignerId = New Guid(dr.SignerId)
      objectData.InternalEnvelopeId = dr.InternalEnvelopeID
      objectData.TableId = CType(dr.TableId, GartaNia.Fundamentals.Enums.TableId)
      objectData.RecordId = dr.RecordId
      objectData.SignerFullName = dr.SignerFullName
      objectData.SignerEmail = dr.SignerEmail
      objectData.SignerMobilePhone = dr.SignerMobilePhone
      objectData.AccessCode = dr.AccessCode
      objectData.Sort = dr.Sort
      objectData.Status = CType(dr.Status, SigningEnums.SignerStatus)
      objectData.RejectedReason = dr.RejectedReason
      objectData.RoleId = dr.RoleId
      objectData.ReminderPaused = dr.ReminderPaused

    End Sub

    ''' <summary>
    ''' Opens a connection and returns a reader over Signer_LoadByEnvelope with the same ownership
    ''' rules as SignerLoadById_DR: the reader closes the connection, and a failed ExecuteReader
    ''' closes it in the Catch.
    ''' </summary>
    Private Function SignerLoadByEnvelope_DR(internalEnvelopeId As Integer) As SqlDataReader

      Dim db As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim sp As New SqlCommand("Signer_LoadByEnvelope", db)

      sp.Parameters.Add("@InternalEnvelopeId", SqlDbType.Int).Value = internalEnvelopeId
      sp.CommandType = CommandType.StoredProcedure

      db.Open()
      Try
        Return sp.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        db.Close()
        Throw
      End Try

    End Function

#End Region

#Region "Steored procedure wrappers"

    ''' <summary>
    ''' Ordinal-caching wrapper for Signer_LoadById rows. It reads the same columns as
    ''' SignerLoadByEnvelope but is a separate type, and the FillProperties overload that runs is
    ''' picked by which wrapper is passed.
    ''' </summary>
    Private Class SignerLoadById
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Each of these fields holds a column ordinal, a position in the result set, not a column
      ''' value.
      ''' </summary>
      Private _SignerId As Integer
      Private _InternalSignerId As Integer
      Private _InternalEnvelopeID As Integer
      Private _TableId As Integer
      Private _RecordId As Integer
      Private _SignerFullName As Integer
      Private _SignerEmail As Integer
      Private _SignerMobilePhone As Integer
      Private _AccessCode As Integer
      Private _Sort As Integer
      Private _Status As Integer
      Private _RejectedReason As Integer
      Private _RoleId As Integer
      Private _ReminderPaused As Integer

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves all fourteen column positions by name; a column missing from the procedure's
      ''' result makes SqlDataReader.GetOrdinal throw IndexOutOfRangeException.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _SignerId = SQLDataReader.GetOrdinal("SignerId")
        _InternalSignerId = SQLDataReader.GetOrdinal("InternalSignerId")
        _InternalEnvelopeID = SQLDataReader.GetOrdinal("InternalEnvelopeID")
        _TableId = SQLDataReader.GetOrdinal("TableId")
        _RecordId = SQLDataReader.GetOrdinal("RecordId")
        _SignerFullName = SQLDataReader.GetOrdinal("SignerFullName")
        _SignerEmail = SQLDataReader.GetOrdinal("SignerEmail")
        _SignerMobilePhone = SQLDataReader.GetOrdinal("SignerMobilePhone")
        _AccessCode = SQLDataReader.GetOrdinal("AccessCode")
        _Sort = SQLDataReader.GetOrdinal("Sort")
        _Status = SQLDataReader.GetOrdinal("Status")
        _RejectedReason = SQLDataReader.GetOrdinal("RejectedReason")
        _RoleId = SQLDataReader.GetOrdinal("RoleId")
        _ReminderPaused = SQLDataReader.GetOrdinal("ReminderPaused")
      End Sub

      ''' <summary>
      ''' Read through the indexer and ToString, so a uniqueidentifier comes out in its string form
      ''' and NULL becomes an empty string.
      ''' </summary>
      Public ReadOnly Property SignerId() As String
        Get
          Return SQLDataReader(_SignerId).ToString
        End Get
      End Property

      Public ReadOnly Property InternalSignerId() As Integer
        Get
          Return GetInteger(_InternalSignerId)
        End Get
      End Property

      Public ReadOnly Property InternalEnvelopeID() As Integer
        Get
          Return GetInteger(_InternalEnvelopeID)
        End Get
      End Property

      Public ReadOnly Property TableId() As Integer
        Get
          Return GetInteger(_TableId)
        End Get
      End Property

      Public ReadOnly Property RecordId() As Integer
        Get
          Return GetInteger(_RecordId)
        End Get
      End Property

      Public ReadOnly Property SignerFullName() As String
        Get
          Return GetString(_SignerFullName)
        End Get
      End Property

      Public ReadOnly Property SignerEmail() As String
        Get
          Return GetString(_SignerEmail)
        End Get
      End Property

      Public ReadOnly Property SignerMobilePhone() As String
        Get
          Return GetString(_SignerMobilePhone)
        End Get
      End Property

      Public ReadOnly Property AccessCode() As String
        Get
          Return GetString(_AccessCode)
        End Get
      End Property

      Public ReadOnly Property Sort() As Integer
        Get
          Return GetInteger(_Sort)
        End Get
      End Property

      Public ReadOnly Property Status() As Integer
        Get
          Return GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property RejectedReason() As String
        Get
          Return GetString(_RejectedReason)
        End Get
      End Property

      Public ReadOnly Property RoleId() As Integer
        Get
          Return GetInteger(_RoleId)
        End Get
      End Property

      ''' <summary>
      ''' Read through the GetBoolean helper of StoredProcedureWrapperBase from the cached ordinal.
      ''' </summary>
      Public ReadOnly Property ReminderPaused() As Boolean
        Get
          Return GetBoolean(_ReminderPaused)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Ordinal-caching wrapper for Signer_LoadByEnvelope rows with the same fourteen columns as
    ''' SignerLoadById; a column added to one wrapper has to be added to the other and to both
    ''' FillProperties overloads for the two loads to return the same fields.
    ''' </summary>
    Private Class SignerLoadByEnvelope
      Inherits Provider.StoredProcedureWrapperBase

      Private _SignerId As Integer
      Private _InternalSignerId As Integer
      Private _InternalEnvelopeID As Integer
      Private _TableId As Integer
      Private _RecordId As Integer
      Private _SignerFullName As Integer
      Private _SignerEmail As Integer
      Private _SignerMobilePhone As Integer
      Private _AccessCode As Integer
      Private _Sort As Integer
      Private _Status As Integer
      Private _RejectedReason As Integer
      Private _RoleId As Integer
      Private _ReminderPaused As Integer

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves the same fourteen names as SignerLoadById.GetOrdinal; each must exist in the
      ''' Signer_LoadByEnvelope result or SqlDataReader.GetOrdinal throws.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _SignerId = SQLDataReader.GetOrdinal("SignerId")
        _InternalSignerId = SQLDataReader.GetOrdinal("InternalSignerId")
        _InternalEnvelopeID = SQLDataReader.GetOrdinal("InternalEnvelopeID")
        _TableId = SQLDataReader.GetOrdinal("TableId")
        _RecordId = SQLDataReader.GetOrdinal("RecordId")
        _SignerFullName = SQLDataReader.GetOrdinal("SignerFullName")
        _SignerEmail = SQLDataReader.GetOrdinal("SignerEmail")
        _SignerMobilePhone = SQLDataReader.GetOrdinal("SignerMobilePhone")
        _AccessCode = SQLDataReader.GetOrdinal("AccessCode")
        _Sort = SQLDataReader.GetOrdinal("Sort")
        _Status = SQLDataReader.GetOrdinal("Status")
        _RejectedReason = SQLDataReader.GetOrdinal("RejectedReason")
        _RoleId = SQLDataReader.GetOrdinal("RoleId")
        _ReminderPaused = SQLDataReader.GetOrdinal("ReminderPaused")
      End Sub

      ''' <summary>
      ''' Same string conversion as in SignerLoadById: the GUID comes out in text form, and NULL
      ''' becomes an empty string that the caller's New Guid rejects.
      ''' </summary>
      Public ReadOnly Property SignerId() As String
        Get
          Return SQLDataReader(_SignerId).ToString
        End Get
      End Property

      Public ReadOnly Property InternalSignerId() As Integer
        Get
          Return GetInteger(_InternalSignerId)
        End Get
      End Property

      Public ReadOnly Property InternalEnvelopeID() As Integer
        Get
          Return GetInteger(_InternalEnvelopeID)
        End Get
      End Property

      Public ReadOnly Property TableId() As Integer
        Get
          Return GetInteger(_TableId)
        End Get
      End Property

      Public ReadOnly Property RecordId() As Integer
        Get
          Return GetInteger(_RecordId)
        End Get
      End Property

      Public ReadOnly Property SignerFullName() As String
        Get
          Return GetString(_SignerFullName)
        End Get
      End Property

      Public ReadOnly Property SignerEmail() As String
        Get
          Return GetString(_SignerEmail)
        End Get
      End Property

      Public ReadOnly Property SignerMobilePhone() As String
        Get
          Return GetString(_SignerMobilePhone)
        End Get
      End Property

      Public ReadOnly Property AccessCode() As String
        Get
          Return GetString(_AccessCode)
        End Get
      End Property

      Public ReadOnly Property Sort() As Integer
        Get
          Return GetInteger(_Sort)
        End Get
      End Property

      Public ReadOnly Property Status() As Integer
        Get
          Return GetInteger(_Status)
        End Get
      End Property

      Public ReadOnly Property RejectedReason() As String
        Get
          Return GetString(_RejectedReason)
        End Get
      End Property

      Public ReadOnly Property RoleId() As Integer
        Get
          Return GetInteger(_RoleId)
        End Get
      End Property

      Public ReadOnly Property ReminderPaused() As Boolean
        Get
          Return GetBoolean(_ReminderPaused)
        End Get
      End Property

    End Class

#End Region

  End Class

End Namespace
