' Maps digital post messages between the Message model and SQL Server stored procedures named
' DigitalPostMessage_*. Each load runs in three steps: a private _DR helper opens a connection and
' returns a reader opened with CommandBehavior.CloseConnection; a nested wrapper class resolves
' column ordinals and converts each column; and a FillProperties overload, chosen by the wrapper's
' type, copies the values onto a Message. Save, Delete, Retry and the business-receipt update each
' open their own connection, run one procedure, pass exceptions to LogException.LogFromServer and
' close the connection in Finally. Every database call gets its connection string through
' DatabaseProvider, which casts the provider given to the constructor.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.DigitalPost
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Providers.Database.DigitalPostMessage
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace Model.Providers.Database

  ''' <summary>
  ''' Database implementation of the message provider operations; it keeps no fields of its own, so
  ''' every call builds and releases its own connection and command.
  ''' </summary>
  Public Class DigitalPostMessage
    Inherits Model.Providers.DigitalPostMessage

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the base-class provider to this namespace's Provider type so ConnectionString and
    ''' UserId can be read; CType throws InvalidCastException if the instance was constructed with a
    ''' provider of another type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

#Region "Instance methods"

    ''' <summary>
    ''' Row wrapper for the LoadByEmptyBusinessReceipts result set, the narrowest of the three
    ''' wrappers with 15 columns; it carries the contact personal number but no ward, archive,
    ''' printed or edit-time columns.
    ''' </summary>
    Private Class DigitalPostMessageRecord
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' The underscore properties hold column positions returned by GetOrdinal, not column values;
      ''' the same-named read-only properties below use them to fetch the current row's value.
      ''' </summary>
      Public Property _Id As Integer
      Public Property _ContactId As Integer
      Public Property _ShipmentId As Integer
      Public Property _DocumentId As Integer
      Public Property _Status As Integer
      Public Property _LastError As Integer
      Public Property _MessageUUID As Integer
      Public Property _TechnicalReceipt As Integer
      Public Property _BusinessReceipt As Integer
      Public Property _RetryCount As Integer
      Public Property _RecipientSubscribed As Integer
      Public Property _ContactPersonalNumber As Integer
      Public Property _DocumentNumber As Integer
      Public Property _Pages As Integer
      Public Property _Occurance As Integer


      ''' <summary>
      ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException when a name is absent, so the
      ''' procedure's result set must return every one of these columns under exactly these names,
      ''' including the spelling Occurance.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = SQLDataReader.GetOrdinal("Id")
        _ContactId = SQLDataReader.GetOrdinal("ContactId")
        _ShipmentId = SQLDataReader.GetOrdinal("ShipmentId")
        _DocumentId = SQLDataReader.GetOrdinal("DocumentId")
        _Status = SQLDataReader.GetOrdinal("Status")
        _LastError = SQLDataReader.GetOrdinal("LastError")
        _MessageUUID = SQLDataReader.GetOrdinal("MessageUUID")
        _TechnicalReceipt = SQLDataReader.GetOrdinal("TechnicalReceipt")
        _BusinessReceipt = SQLDataReader.GetOrdinal("BusinessReceipt")
        _RetryCount = SQLDataReader.GetOrdinal("RetryCount")
        _RecipientSubscribed = SQLDataReader.GetOrdinal("RecipientSubscribed")
        _ContactPersonalNumber = SQLDataReader.GetOrdinal("ContactPersonalNumber")
        _DocumentNumber = SQLDataReader.GetOrdinal("DocumentNumber")
        _Pages = SQLDataReader.GetOrdinal("Pages")
        _Occurance   = SQLDataReader.GetOrdinal("Occurance")
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property ContactId As Integer
        Get
          Return GetInteger(_ContactId)
        End Get
      End Property

      Public ReadOnly Property ShipmentId As Integer
        Get
          Return GetInteger(_ShipmentId)
        End Get
      End Property

      Public ReadOnly Property DocumentId As Integer
        Get
          Return GetInteger(_DocumentId)
        End Get
      End Property

      ''' <summary>
      ''' CType from Integer to an enum does no range check, so a stored number with no matching
      ''' StatusEnum member comes through as an unnamed enum value rather than an error.
      ''' </summary>
      Public ReadOnly Property Status As Message.StatusEnum
        Get
          Return CType(GetInteger(_Status), Message.StatusEnum)
        End Get
      End Property

      Public ReadOnly Property LastError As String
        Get
          Return GetString(_LastError)
        End Get
      End Property

      Public ReadOnly Property MessageUUID As String
        Get
          Return GetString(_MessageUUID)
        End Get
      End Property

      Public ReadOnly Property TechnicalReceipt As String
        Get
          Return GetString(_TechnicalReceipt)
        End Get
      End Property

      Public ReadOnly Property BusinessReceipt As String
        Get
          Return GetString(_BusinessReceipt)
        End Get
      End Property

      Public ReadOnly Property RetryCount As Integer
        Get
          Return GetInteger(_RetryCount)
        End Get
      End Property

      Public ReadOnly Property RecipientSubscribed As Boolean
        Get
          Return GetBoolean(_RecipientSubscribed)
        End Get
      End Property

      Public ReadOnly Property ContactPersonalNumber As String
        Get
          Return GetString(_ContactPersonalNumber)
        End Get
      End Property

      Public ReadOnly Property DocumentNumber As String
        Get
          Return GetString(_DocumentNumber)
        End Get
      End Property

      ''' <summary>
      ''' The stored value is a semicolon-separated page list; Save writes it in the same form with
      ''' String.Join, so the two must keep the same separator.
      ''' </summary>
      Public ReadOnly Property Pages As GartaNiaObjectList(Of Integer)
        Get
          '"1;2;3;4" Datastring to int array
          Dim pageStringArray As String() = GetString(_Pages).Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
          ' RemoveEmptyEntries drops blanks, so "1;2;;4;" gives the list 1, 2, 4 and an empty
          ' string gives an empty list; Integer.Parse tolerates surrounding spaces as in "1; 2"
          ' but throws FormatException on an entry such as "x".
          Return New GartaNiaObjectList(Of Integer)(pageStringArray.Select(Function(s) Integer.Parse(s)).ToList())
        End Get
      End Property

      Public ReadOnly Property Occurance As Integer
        Get
          Return GetInteger(_Occurance)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Row wrapper for DigitalPostMessage_LoadAllByShipmentId with 24 columns, the widest set,
    ''' adding the document title, contact display name, table id, archive location title and
    ''' contact options that the single-message loads do not read.
    ''' </summary>
    Private Class Message_LoadAllByShipmentId
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Public Property _Id As Integer
      Public Property _ContactId As Integer
      Public Property _ShipmentId As Integer
      Public Property _DocumentId As Integer
      Public Property _DocumentTitle As Integer
      Public Property _Status As Integer
      Public Property _WardContactId As Integer
      Public Property _LastError As Integer
      Public Property _MessageUUID As Integer
      Public Property _TechnicalReceipt As Integer
      Public Property _BusinessReceipt As Integer
      Public Property _RetryCount As Integer
      Public Property _ContactDisplayName As Integer
      Public Property _ContactPersonalNumber As Integer
      Public Property _TableId As Integer
      Public Property _DocumentPrinted As Integer
      Public Property _DistributionArchiveLocationId As Integer
      Public Property _DistributionArchiveLocationTitle As Integer
      Public Property _RecipientSubscribed As Integer
      Public Property _LastEdited As Integer
      Public Property _DocumentNumber As Integer
      Public Property _ContactOptions As Integer
      Public Property _Pages As Integer
      Public Property _Occurance As Integer


      ''' <summary>
      ''' Every one of these 24 names must be present in the procedure's result set, since a missing
      ''' column makes GetOrdinal throw before any row is read.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = SQLDataReader.GetOrdinal("Id")
        _ContactId = SQLDataReader.GetOrdinal("ContactId")
        _ShipmentId = SQLDataReader.GetOrdinal("ShipmentId")
        _DocumentId = SQLDataReader.GetOrdinal("DocumentId")
        _DocumentTitle = SQLDataReader.GetOrdinal("DocumentTitle")
        _Status = SQLDataReader.GetOrdinal("Status")
        _WardContactId = SQLDataReader.GetOrdinal("WardContactId")
        _LastError = SQLDataReader.GetOrdinal("LastError")
        _MessageUUID = SQLDataReader.GetOrdinal("MessageUUID")
        _TechnicalReceipt = SQLDataReader.GetOrdinal("TechnicalReceipt")
        _BusinessReceipt = SQLDataReader.GetOrdinal("BusinessReceipt")
        _RetryCount = SQLDataReader.GetOrdinal("RetryCount")
        _ContactDisplayName = SQLDataReader.GetOrdinal("ContactDisplayName")
        _ContactPersonalNumber = SQLDataReader.GetOrdinal("ContactPersonalNumber")
        _TableId = SQLDataReader.GetOrdinal("TableId")
        _DocumentPrinted = SQLDataReader.GetOrdinal("DocumentPrinted")
        _DistributionArchiveLocationId = SQLDataReader.GetOrdinal("DistributionArchiveLocationId")
        _DistributionArchiveLocationTitle = SQLDataReader.GetOrdinal("DistributionArchiveLocationTitle")
        _RecipientSubscribed = SQLDataReader.GetOrdinal("RecipientSubscribed")
        _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
        _DocumentNumber = SQLDataReader.GetOrdinal("DocumentNumber")
        _ContactOptions = SQLDataReader.GetOrdinal("ContactOptions")
        _Pages = SQLDataReader.GetOrdinal("Pages")
        _Occurance   = SQLDataReader.GetOrdinal("Occurance")
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property ContactId As Integer
        Get
          Return GetInteger(_ContactId)
        End Get
      End Property

      Public ReadOnly Property ShipmentId As Integer
        Get
          Return GetInteger(_ShipmentId)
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

      Public ReadOnly Property Status As Message.StatusEnum
        Get
          Return CType(GetInteger(_Status), Message.StatusEnum)
        End Get
      End Property

      Public ReadOnly Property WardContactId As Integer
        Get
          Return GetInteger(_WardContactId)
        End Get
      End Property

      Public ReadOnly Property LastError As String
        Get
          Return GetString(_LastError)
        End Get
      End Property

      Public ReadOnly Property MessageUUID As String
        Get
          Return GetString(_MessageUUID)
        End Get
      End Property

      Public ReadOnly Property TechnicalReceipt As String
        Get
          Return GetString(_TechnicalReceipt)
        End Get
      End Property

      Public ReadOnly Property BusinessReceipt As String
        Get
          Return GetString(_BusinessReceipt)
        End Get
      End Property

      Public ReadOnly Property RetryCount As Integer
        Get
          Return GetInteger(_RetryCount)
        End Get
      End Property

      Public ReadOnly Property ContactDisplayName As String
        Get
          Return GetString(_ContactDisplayName)
        End Get
      End Property

      Public ReadOnly Property ContactPersonalNumber As String
        Get
          Return GetString(_ContactPersonalNumber)
        End Get
      End Property

      ''' <summary>
      ''' Unchecked cast, as with Status: an integer outside the TableId members passes through
      ''' unchanged.
      ''' </summary>
      Public ReadOnly Property TableId As TableId
        Get
          Return CType(GetInteger(_TableId), TableId)
        End Get
      End Property

      Public ReadOnly Property DocumentPrinted As Boolean
        Get
          Return GetBoolean(_DocumentPrinted)
        End Get
      End Property

      Public ReadOnly Property DistributionArchiveLocationId As Integer
        Get
          Return GetInteger(_DistributionArchiveLocationId)
        End Get
      End Property

      Public ReadOnly Property DistributionArchiveLocationTitle As String
        Get
          Return GetString(_DistributionArchiveLocationTitle)
        End Get
      End Property

      Public ReadOnly Property RecipientSubscribed As Boolean
        Get
          Return GetBoolean(_RecipientSubscribed)
        End Get
      End Property

      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property DocumentNumber As String
        Get
          Return GetString(_DocumentNumber)
        End Get
      End Property

      ''' <summary>
      ''' The integer is cast straight to OptionsEnum without validation.
      ''' </summary>
      Public ReadOnly Property ContactOptions As GartaNia.Fundamentals.Model.AddressBook.Contact.OptionsEnum
        Get
          Return CType(GetInteger(_ContactOptions), GartaNia.Fundamentals.Model.AddressBook.Contact.OptionsEnum)
        End Get
      End Property

      ''' <summary>
      ''' Same parsing as in the other wrappers: "3;5" yields 3 and 5, an empty value yields an
      ''' empty list, and a non-numeric entry throws FormatException.
      ''' </summary>
      Public ReadOnly Property Pages As GartaNiaObjectList(Of Integer)
        Get
          '"1;2;3;4" Datastring to int array
          Dim pageStringArray As String() = GetString(_Pages).Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
          Return New GartaNiaObjectList(Of Integer)(pageStringArray.Select(Function(s) Integer.Parse(s)).ToList())
        End Get
      End Property

      Public ReadOnly Property Occurance As Integer
        Get
          Return GetInteger(_Occurance)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Row wrapper shared by LoadById and LoadByDocumentId; its 18 columns include LastError,
    ''' WardContactId, DocumentPrinted, LastEdited and the archive location id, but no display-name,
    ''' title or contact-option columns.
    ''' </summary>
    Private Class Message_Load
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Public Property _Id As Integer
      Public Property _ContactId As Integer
      Public Property _ShipmentId As Integer
      Public Property _DocumentId As Integer
      Public Property _Status As Integer
      Public Property _WardContactId As Integer
      Public Property _LastError As Integer
      Public Property _MessageUUID As Integer
      Public Property _TechnicalReceipt As Integer
      Public Property _BusinessReceipt As Integer
      Public Property _RetryCount As Integer
      Public Property _DocumentPrinted As Integer
      Public Property _DistributionArchiveLocationId As Integer
      Public Property _RecipientSubscribed As Integer
      Public Property _LastEdited As Integer
      Public Property _DocumentNumber As Integer
      Public Property _Pages As Integer
      Public Property _Occurance As Integer

      ''' <summary>
      ''' Both procedures that feed this wrapper must return all 18 of these columns, or GetOrdinal
      ''' throws.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _Id = SQLDataReader.GetOrdinal("Id")
        _ContactId = SQLDataReader.GetOrdinal("ContactId")
        _ShipmentId = SQLDataReader.GetOrdinal("ShipmentId")
        _DocumentId = SQLDataReader.GetOrdinal("DocumentId")
        _Status = SQLDataReader.GetOrdinal("Status")
        _WardContactId = SQLDataReader.GetOrdinal("WardContactId")
        _LastError = SQLDataReader.GetOrdinal("LastError")
        _MessageUUID = SQLDataReader.GetOrdinal("MessageUUID")
        _TechnicalReceipt = SQLDataReader.GetOrdinal("TechnicalReceipt")
        _BusinessReceipt = SQLDataReader.GetOrdinal("BusinessReceipt")
        _RetryCount = SQLDataReader.GetOrdinal("RetryCount")
        _DocumentPrinted = SQLDataReader.GetOrdinal("DocumentPrinted")
        _DistributionArchiveLocationId = SQLDataReader.GetOrdinal("DistributionArchiveLocationId")
        _RecipientSubscribed = SQLDataReader.GetOrdinal("RecipientSubscribed")
        _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
        _DocumentNumber = SQLDataReader.GetOrdinal("DocumentNumber")
        _Pages = SQLDataReader.GetOrdinal("Pages")
        _Occurance   = SQLDataReader.GetOrdinal("Occurance")
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property ContactId As Integer
        Get
          Return GetInteger(_ContactId)
        End Get
      End Property

      Public ReadOnly Property ShipmentId As Integer
        Get
          Return GetInteger(_ShipmentId)
        End Get
      End Property

      Public ReadOnly Property DocumentId As Integer
        Get
          Return GetInteger(_DocumentId)
        End Get
      End Property

      Public ReadOnly Property Status As Message.StatusEnum
        Get
          Return CType(GetInteger(_Status), Message.StatusEnum)
        End Get
      End Property

      Public ReadOnly Property WardContactId As Integer
        Get
          Return GetInteger(_WardContactId)
        End Get
      End Property

      Public ReadOnly Property LastError As String
        Get
          Return GetString(_LastError)
        End Get
      End Property

      Public ReadOnly Property MessageUUID As String
        Get
          Return GetString(_MessageUUID)
        End Get
      End Property

      Public ReadOnly Property TechnicalReceipt As String
        Get
          Return GetString(_TechnicalReceipt)
        End Get
      End Property

      Public ReadOnly Property BusinessReceipt As String
        Get
          Return GetString(_BusinessReceipt)
        End Get
      End Property

      Public ReadOnly Property RetryCount As Integer
        Get
          Return GetInteger(_RetryCount)
        End Get
      End Property

      Public ReadOnly Property DocumentPrinted As Boolean
        Get
          Return GetBoolean(_DocumentPrinted)
        End Get
      End Property

      Public ReadOnly Property DistributionArchiveLocationId As Integer
        Get
          Return GetInteger(_DistributionArchiveLocationId)
        End Get
      End Property

      Public ReadOnly Property RecipientSubscribed As Boolean
        Get
          Return GetBoolean(_RecipientSubscribed)
        End Get
      End Property

      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property DocumentNumber As String
        Get
          Return GetString(_DocumentNumber)
        End Get
      End Property

      ''' <summary>
      ''' The format matches what Save writes: a list 2, 7 is stored as "2;7" and read back as 2, 7.
      ''' </summary>
      Public ReadOnly Property Pages As GartaNiaObjectList(Of Integer)
        Get
          '"1;2;3;4" Datastring to int array
          Dim pageStringArray As String() = GetString(_Pages).Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
          Return New GartaNiaObjectList(Of Integer)(pageStringArray.Select(Function(s) Integer.Parse(s)).ToList())
        End Get
      End Property

      Public ReadOnly Property Occurance As Integer
        Get
          Return GetInteger(_Occurance)
        End Get
      End Property
    End Class

#Region "Save"
    ''' <summary>
    ''' Asks the stored procedure to retry one message. A failure in opening or executing is logged
    ''' here and rethrown. The connection is closed in Finally either way.
    ''' </summary>
    Public Overrides Sub Retry(messageId As Integer)
      Dim connection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New Microsoft.Data.SqlClient.SqlCommand("DigitalPostMessage_Retry", connection)

      Try
        ' The message id is the procedure's only input; nothing is read back, so the caller gets
        ' no signal of whether a row was affected.
        command.Parameters.Add("@Id", SqlDbType.Int).Value = messageId
        command.CommandType = CommandType.StoredProcedure
        connection.Open()

        command.ExecuteNonQuery()

      Catch ex As Exception
        GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, ex, True)
        Throw
      Finally
        connection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Returns the id from the procedure's RETURN value. When anything before that read fails, the
    ''' exception is logged and rethrown.
    ''' </summary>
    Public Overrides Function Save(message As Message) As Integer
      ''' <summary>
      ''' Saves the current object to the database.
      ''' </summary>

      Dim connection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New Microsoft.Data.SqlClient.SqlCommand("DigitalPostMessage_Save", connection)
      ' Stays 0 unless the procedure ran and its return value was read, so a caller that sees 0
      ' after a swallowed exception knows the save itself failed.
      Dim newObjectId As Integer = 0
      ' Set only after the new id has been read; the Catch uses it to rethrow failures that
      ' happened before that point and to swallow those that came from writing the audit log
      ' afterwards.
      Dim saved As Boolean = False
      Dim logAction As Model.DigitalPost.Log.LogActionEnum

      ' The action is fixed before the call, because once saved the message's IsNewObject state is
      ' not consulted again.
      If message.IsNewObject Then logAction = Model.DigitalPost.Log.LogActionEnum.Create Else logAction = Model.DigitalPost.Log.LogActionEnum.Edit

      Try
        With message
          ' Id is sent even for new objects; the procedure alone decides between insert and
          ' update, and its RETURN value is taken as the resulting id.
          command.Parameters.Add("@Id", SqlDbType.Int).Value = .Id
          command.Parameters.Add("@ContactId", SqlDbType.Int).Value = .ContactId
          command.Parameters.Add("@ShipmentId", SqlDbType.Int).Value = .ShipmentId
          command.Parameters.Add("@Status", SqlDbType.Int).Value = CInt(.Status)
          command.Parameters.Add("@WardContactId", SqlDbType.Int).Value = .WardContactId
          command.Parameters.Add("@DocumentPrinted", SqlDbType.Bit).Value = .DocumentPrinted
          command.Parameters.Add("@DistributionArchiveLocationId", SqlDbType.Int).Value = .DistributionArchiveLocationId
          command.Parameters.Add("@DocumentId", SqlDbType.Int).Value = .DocumentId
          command.Parameters.Add("@LastError", SqlDbType.NVarChar).Value = .LastError
          command.Parameters.Add("@RecipientSubscribed", SqlDbType.Bit).Value = .RecipientSubscribed
          command.Parameters.Add("@TechnicalReceipt", SqlDbType.NVarChar, 1000).Value = .TechnicalReceipt
          command.Parameters.Add("@BusinessReceipt", SqlDbType.NVarChar, 1000).Value = .BusinessReceipt
          command.Parameters.Add("@RetryCount", SqlDbType.Int).Value = .RetryCount
          command.Parameters.Add("@MessageUUID", SqlDbType.NVarChar, 100).Value = .MessageUUID
          ' When Pages is Nothing the parameter is not added at all, leaving the value to the
          ' procedure; a list 1, 2, 4 is sent as "1;2;4", the format the wrappers' Pages
          ' properties parse.
          If .Pages IsNot Nothing Then command.Parameters.Add("@Pages", SqlDbType.NVarChar).Value = String.Join(Of Integer)(";", .Pages)
          ' Occurance is sent only from 2 upward; for 0 or 1 the parameter is left out, so the
          ' procedure's own handling applies.
          If .Occurance >= 2 Then command.Parameters.Add("@Occurance", SqlDbType.Int).Value = .Occurance
          ' A ReturnValue parameter receives the procedure's RETURN status, which this code treats
          ' as the saved row's id.
          command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        command.ExecuteNonQuery()
        ' The return value can only be read after ExecuteNonQuery has finished; CInt throws if the
        ' procedure returned nothing, and that happens before saved is set, so it is rethrown.
        newObjectId = CInt(command.Parameters.Item("@ReturnId").Value)
        saved = True
        ' The audit entry is written under the id the procedure returned, not message.Id, so a
        ' newly created message is logged with its new id.
        Model.DigitalPost.Log.Save(DatabaseProvider, Model.DigitalPost.Log.ObjectTypeEnum.Message, newObjectId, logAction)
      Catch ex As Exception
        GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, ex, True)
        ' After a successful save a failing audit write is logged but not rethrown, and the method
        ' still returns the new id.
        If Not saved Then Throw
      Finally
        connection.Close()
      End Try

      ' Returns the procedure's id on success, or 0 if a failure was swallowed; message.Id is not
      ' updated here.
      Return newObjectId
    End Function

    ''' <summary>
    ''' Removes one message by id. The Delete log entry is written only if the procedure ran without
    ''' an exception. Failures are logged; a failure before the delete completed is rethrown.
    ''' </summary>
    Public Overrides Sub Delete(messageId As Integer)
      ''' <summary>
      ''' Deletes a message from the database.
      ''' </summary>

      Dim connection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New Microsoft.Data.SqlClient.SqlCommand("DigitalPostMessage_Delete", connection)
      ' Marks that the procedure completed, so a later failure in writing the Delete log entry is
      ' only logged and not rethrown.
      Dim deleted As Boolean = False

      Try
        command.Parameters.Add("@Id", SqlDbType.Int).Value = messageId
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        command.ExecuteNonQuery()
        deleted = True
        ' The log entry records the id passed in, since the deleted row can no longer be read
        ' back.
        Model.DigitalPost.Log.Save(DatabaseProvider, Model.DigitalPost.Log.ObjectTypeEnum.Message, messageId, Model.DigitalPost.Log.LogActionEnum.Delete)
      Catch ex As Exception
        GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, ex, True)
        If Not deleted Then Throw
      Finally
        connection.Close()
      End Try
    End Sub

#End Region

#Region "Load"
    Public Overrides Function LoadByStatus(statusPattern As Message.StatusEnum) As GartaNiaObjectList(Of Message)

    End Function

    ''' <summary>
    ''' Returns one Message per row of DigitalPostMessage_LoadByEmptyBusinessReceipts for the
    ''' shipment, in reader order, or an empty list when no rows match.
    ''' </summary>
    Public Overrides Function LoadByEmptyBusinessReceipts(shipmentId as Integer) As GartaNiaObjectList(Of Message)
      Dim retval As New GartaNiaObjectList(Of Message)


      Dim dr As DigitalPostMessageRecord = Nothing

      Try
        ' The returned reader owns its connection through CommandBehavior.CloseConnection, so that
        ' connection is released when the reader is closed, which here happens through dr.Close in
        ' Finally.
        Dim SQLDataReader As Microsoft.Data.SqlClient.SqlDataReader = LoadByEmptyBusinessReceipts_DR(shipmentId)
        dr = New DigitalPostMessageRecord(SQLDataReader)

        While dr.Read
          ' Messages are built with the New constructor here, while LoadById and LoadByDocumentId
          ' use Message.Create.
          Dim objectData As New Message(Provider)
          FillProperties(objectData, dr)
          retval.Add(objectData)
        End While

      Finally
        ' dr is Nothing only if the reader helper or the wrapper constructor threw, in which case
        ' there is nothing to close here.
        If (dr IsNot Nothing) Then dr.Close()
      End Try

      Return retval
    End Function

    ''' <summary>
    ''' Copies the 14 values this result set provides; LastError, WardContactId, DocumentPrinted and
    ''' LastEdited are not set, so they keep whatever a fresh Message starts with.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As Message, ByVal dr As DigitalPostMessageRecord)
      objectData.Id = dr.Id
      objectData.ContactId = dr.ContactId
      objectData.ShipmentId = dr.ShipmentId
      objectData.DocumentId = dr.DocumentId
      objectData.Status = dr.Status
      objectData.MessageUUID = dr.MessageUUID
      objectData.BusinessReceipt = dr.BusinessReceipt
      objectData.TechnicalReceipt = dr.TechnicalReceipt
      objectData.RetryCount = dr.RetryCount
      objectData.RecipientSubscribed = dr.RecipientSubscribed
      objectData.ContactPersonalNumber = dr.ContactPersonalNumber
      objectData.DocumentNumber = dr.DocumentNumber
      objectData.Pages = dr.Pages
      objectData.Occurance   = dr.Occurance
    End Sub

    ''' <summary>
    ''' Opens the connection before executing; on success, closing the connection becomes the
    ''' reader's job through CloseConnection, and if ExecuteReader throws the connection is closed
    ''' here before the exception is rethrown.
    ''' </summary>
    Private Function LoadByEmptyBusinessReceipts_DR(shipmentID As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim connection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New Microsoft.Data.SqlClient.SqlCommand("DigitalPostMessage_LoadByEmptyBusinessReceipts", connection)

      command.Parameters.Add("@ShipmentId", SqlDbType.Int).Value = shipmentID

      command.CommandType = CommandType.StoredProcedure
      connection.Open()
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        connection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Decides whether a business-receipt JSON should be stored as an error: true if the object has
    ''' an errorCode key, or its ReceiptStatus is "invalid" or "not_allowed" in any letter case.
    ''' </summary>
    Shared Function ErrorExistsInJson(JSON As String) as Boolean
      Try
        Dim jObj As JObject = JObject.Parse(JSON)

        ' GetValue returns Nothing when ReceiptStatus is absent, and ToString on it then throws,
        ' so a receipt without that key is reported as an error through the Catch below.
        Dim receiptStatus as String = jObj.GetValue("ReceiptStatus").ToString().ToLower()

        ' Both key lookups are case-sensitive; only the status value is lowercased, so
        ' {"ReceiptStatus":"INVALID"} gives True and {"ReceiptStatus":"ok"} gives False.
        Return jObj.ContainsKey("errorCode") _
          OrElse receiptStatus = "invalid" _
          OrElse receiptStatus = "not_allowed"
      Catch ex As Exception
        Return True 'Stop execution By pretending error exists incase of exception such as JsonReaderException
      End Try      
    End Function 

    ''' <summary>
    ''' For each receipt state: builds an audit text, resolves who to attribute it to, stores the
    ''' raw JSON with an error flag through DigitalPostMessage_UpdateBusinessReceipt and logs a
    ''' SentToDigitalMail entry; each item uses its own connection.
    ''' </summary>
    Public Overrides Sub UpdateBusinessReceipt(ByVal receiptStates As GartaNiaObjectList(Of BusinessReceiptStates))

      For Each brs As BusinessReceiptStates In receiptStates
        ' The typed copy is used only for the audit text; the database update below sends the raw
        ' FullDataJson. A DeserializeObject exception here is outside the Try, so it leaves the
        ' method and no later item is processed.
        Dim brj As BusinessReceipt = JsonConvert.DeserializeObject(Of BusinessReceipt)(brs.FullDataJson)
        ' Defaults to the provider's current user and is replaced by the shipment's creator only
        ' when both the message and its shipment are found.
        Dim createdById as Integer = DatabaseProvider.UserId
        Dim logEntryChanges As String = String.Empty

        ' When the JSON deserializes to Nothing the audit text stays empty, but the database
        ' update and log entry below still run for this item.
        If brj IsNot Nothing Then
          ' Each GetLogEntryDataString call is given the text built so far and its result replaces
          ' it, with an empty old value for every field.
          logEntryChanges = GartaNia.Fundamentals.Model.Log.LogEntry.GetLogEntryDataString(logEntryChanges, "CPR", "", brs.CPR)
          logEntryChanges = GartaNia.Fundamentals.Model.Log.LogEntry.GetLogEntryDataString(logEntryChanges, "TransmissionId", "", brj.TransmissionId)
          logEntryChanges = GartaNia.Fundamentals.Model.Log.LogEntry.GetLogEntryDataString(logEntryChanges, "MessageUUId", "", brj.MessageUUId)
          logEntryChanges = GartaNia.Fundamentals.Model.Log.LogEntry.GetLogEntryDataString(logEntryChanges, "ReceiptStatus", "", brj.ReceiptStatus)
          logEntryChanges = GartaNia.Fundamentals.Model.Log.LogEntry.GetLogEntryDataString(logEntryChanges, "TimeStamp", "", brj.TimeStamp)

          'Load Message By DocumentId then create Log entry based on MessageUUId and TableId = 5 (Message)

          Dim loadedMessage As Message = Message.LoadByDocumentId(DatabaseProvider,brs.DocumentId)

          ' No shipment id is added and the attribution stays with the current user when no
          ' message exists for this document id.
          If loadedMessage IsNot Nothing Then
            Dim shipmentId As Integer = loadedMessage.ShipmentId
            Dim loadedShipment As Shipment = Shipment.LoadById(DatabaseProvider,shipmentId)

            ' ShipmentId is added to the audit text even when the shipment itself cannot be
            ' loaded.
            logEntryChanges = GartaNia.Fundamentals.Model.Log.LogEntry.GetLogEntryDataString(logEntryChanges, "ShipmentId", "", shipmentId.ToString)

            if loadedShipment IsNot Nothing Then
              createdById = loadedShipment.CreatedBy
            End If
          End If
        End If

        ' A fresh connection per receipt means one item's failure cannot leave a connection in use
        ' by the next.
        Dim connection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New Microsoft.Data.SqlClient.SqlCommand("DigitalPostMessage_UpdateBusinessReceipt", connection)

          Try
            ' Rows are matched by the MessageUUID carried on the receipt state, not the one parsed
            ' from the JSON.
            command.Parameters.Add("@MessageUUID", SqlDbType.Text).Value = brs.MessageUUID
            command.Parameters.Add("@BusinessReceipt", SqlDbType.Text).Value = brs.FullDataJson
            ' The flag comes from ErrorExistsInJson, which answers True for unparseable JSON as
            ' well as for error receipts.
            command.Parameters.Add("@ErrorExists", SqlDbType.Bit).Value = ErrorExistsInJson(brs.FullDataJson)
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            command.ExecuteNonQuery()

            ' Written only after the update procedure has completed; it is keyed on the document
            ' id rather than the message id.
            GartaNia.Fundamentals.Model.Log.LogEntry.Log(DatabaseProvider, brs.DocumentId, TableId.Message, createdById, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.SentToDigitalMail, "", logEntryChanges, 0)

          Catch ex As Exception
            ' The exception is logged and swallowed, so a failed item is skipped and the loop goes
            ' on to the next receipt state.
            GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, ex, True)
          Finally
            connection.Close()
          End Try
      Next
    End Sub

    ''' <summary>
    ''' Loads every message of the shipment, then returns only non-guardian messages, each carrying
    ''' its guardian messages in GuardianMessages.
    ''' </summary>
    Public Overrides Function LoadAllByShipmentId(shipmentId As Integer) As GartaNiaObjectList(Of Message)
      Dim  retval As GartaNiaObjectList(Of Message) = New GartaNiaObjectList(Of Message)
      Dim dr As Message_LoadAllByShipmentId = Nothing

      Try
        ' The reader's connection is released when dr.Close runs in Finally, so grouping below
        ' works on objects already in memory.
        Dim sqlDR As Microsoft.Data.SqlClient.SqlDataReader = LoadAllByShipmentId_DR(shipmentId)
        dr = New Message_LoadAllByShipmentId(sqlDR)


        While dr.Read
          Dim objectData As  Message = New  Message(Provider)
          FillProperties(objectData, dr)
          retval.Add(objectData)
        End While
      Finally

        If (dr IsNot Nothing) Then dr.Close()

      End Try

      'Enterprise: Group into CPR bases objects
      Dim retvalByCPR As GartaNiaObjectList(Of Message) = New GartaNiaObjectList(Of Message)
      ' Example: rows A (ContactId 10, not guardian), B (guardian, WardContactId 10) and C
      ' (guardian, WardContactId 99) give the list [A] with A.GuardianMessages = [B]; C matches no
      ' ward message and is not returned.
      For Each wardMessage As Message In retval.Where(Function(m) m.IsContactGuardian = False )
        retvalByCPR.Add(wardMessage)
        ' A guardian message is attached to every ward message whose ContactId equals its
        ' WardContactId, so two ward rows for the same contact both receive it; IsContactGuardian
        ' is read again on each pass.
        wardMessage.GuardianMessages.AddRange(
          retval.Where(Function(g) g.IsContactGuardian = True AndAlso g.WardContactId = wardMessage.ContactId))
      Next

      ' Ward messages keep the reader's order, and so do the guardian messages within each ward.
      Return retvalByCPR
    End Function

    ''' <summary>
    ''' As with the other reader helpers, the connection is closed here only if ExecuteReader
    ''' throws; otherwise closing the reader closes it.
    ''' </summary>
    Private Function LoadAllByShipmentId_DR(shipmentId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim connection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New Microsoft.Data.SqlClient.SqlCommand("DigitalPostMessage_LoadAllByShipmentId", connection)

      command.Parameters.Add("@ShipmentId", SqlDbType.Int).Value = shipmentId

      command.CommandType = CommandType.StoredProcedure
      connection.Open()
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        connection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Copies all 24 columns and sets SerializeAdditionalInfo to True; LastError is not part of
    ''' this result set, so it is not set.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As Message, ByVal dr As Message_LoadAllByShipmentId)
      objectData.Id = dr.Id
      objectData.ContactId = dr.ContactId
      objectData.ShipmentId = dr.ShipmentId
      objectData.DocumentId = dr.DocumentId
      objectData.DocumentTitle = dr.DocumentTitle
      objectData.Status = dr.Status
      objectData.WardContactId = dr.WardContactId
      objectData.MessageUUID = dr.MessageUUID
      objectData.BusinessReceipt = dr.BusinessReceipt
      objectData.TechnicalReceipt = dr.TechnicalReceipt
      objectData.RetryCount = dr.RetryCount
      objectData.DocumentPrinted = dr.DocumentPrinted
      objectData.LastEdited = dr.LastEdited
      objectData.SerializeAdditionalInfo = True
      objectData.ContactDisplayName = dr.ContactDisplayName
      objectData.ContactPersonalNumber = dr.ContactPersonalNumber
      objectData.TableId = dr.TableId
      objectData.DistributionArchiveLocationId = dr.DistributionArchiveLocationId
      objectData.DistributionArchiveLocationTitle = dr.DistributionArchiveLocationTitle
      objectData.RecipientSubscribed = dr.RecipientSubscribed
      objectData.DocumentNumber = dr.DocumentNumber
      objectData.ContactOptions = dr.ContactOptions
      objectData.Pages = dr.Pages
      objectData.Occurance   = dr.Occurance
    End Sub

    ''' <summary>
    ''' Returns the first row's message, or Nothing when the procedure returns no rows; any further
    ''' rows are ignored.
    ''' </summary>
    Public Overrides Function LoadById(id As Integer) As Message
      Dim retval As Message = Nothing

      Dim dr As Message_Load = Nothing

      Try
        dr = New Message_Load(DigitalPostMessage_LoadById_DR(id))

        If dr.Read Then
          ' The Message is built only after a row exists, so no empty object is returned for a
          ' missing id.
          retval = Message.Create(DatabaseProvider)
          FillProperties(retval, dr)
        End If

      Finally

        If (dr IsNot Nothing) Then dr.Close()

      End Try

      Return retval
    End Function

    ''' <summary>
    ''' Same first-row-or-Nothing rule as LoadById, looked up by document id; UpdateBusinessReceipt
    ''' reaches it through Message.LoadByDocumentId to find the shipment.
    ''' </summary>
    Public Overrides Function LoadByDocumentId(documentId As Integer) As Message
      Dim retval As Message = Nothing

      Dim dr As Message_Load = Nothing

      Try
        dr = New Message_Load(DigitalPostMessage_LoadByDocumentId_DR(documentId))

        If dr.Read Then
          retval = Message.Create(DatabaseProvider)
          FillProperties(retval, dr)
        End If

      Finally

        If (dr IsNot Nothing) Then dr.Close()

      End Try

      Return retval
    End Function

    ''' <summary>
    ''' The connection belongs to the returned reader through CloseConnection; it is closed here
    ''' only when ExecuteReader throws.
    ''' </summary>
    Private Function DigitalPostMessage_LoadById_DR(id As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim connection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New Microsoft.Data.SqlClient.SqlCommand("DigitalPostMessage_LoadById", connection)


      command.Parameters.Add("@Id", SqlDbType.Int).Value = id

      command.CommandType = CommandType.StoredProcedure
      connection.Open()
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        connection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Same ownership rule as the other reader helpers: the caller must close the returned reader
    ''' to release the connection.
    ''' </summary>
    Private Function DigitalPostMessage_LoadByDocumentId_DR(documentId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim connection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New Microsoft.Data.SqlClient.SqlCommand("DigitalPostMessage_LoadByDocumentId", connection)


      command.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId

      command.CommandType = CommandType.StoredProcedure
      connection.Open()
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        connection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Used by both single-message loads; unlike the list overloads it copies LastError, and it
    ''' sets SerializeAdditionalInfo to True but leaves the display-name, title, table id and
    ''' contact-option fields unset.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As Message, ByVal dr As Message_Load)
      objectData.Id = dr.Id
      objectData.ContactId = dr.ContactId
      objectData.ShipmentId = dr.ShipmentId
      objectData.DocumentId = dr.DocumentId
      objectData.Status = dr.Status
      objectData.WardContactId = dr.WardContactId
      objectData.LastError = dr.LastError
      objectData.MessageUUID = dr.MessageUUID
      objectData.BusinessReceipt = dr.BusinessReceipt
      objectData.TechnicalReceipt = dr.TechnicalReceipt
      objectData.RetryCount = dr.RetryCount
      objectData.DocumentPrinted = dr.DocumentPrinted
      objectData.LastEdited = dr.LastEdited
      objectData.SerializeAdditionalInfo = True
      objectData.DistributionArchiveLocationId = dr.DistributionArchiveLocationId
      objectData.RecipientSubscribed = dr.RecipientSubscribed
      objectData.DocumentNumber = dr.DocumentNumber
      objectData.Pages = dr.Pages
      objectData.Occurance   = dr.Occurance
    End Sub
#End Region

#End Region

  End Class

End Namespace
