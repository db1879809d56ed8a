' Reads, saves, deletes and validates automatic discarding codes, and computes discarding dates,
' by calling stored procedures over SQL Server connections built from the provider's connection
' string. Every loader follows the same path: a private _DR helper opens a connection and returns
' a reader bound to it with CommandBehavior.CloseConnection. The public method wraps that reader
' in the nested AutomaticDiscardingCodeLoadAll class, copies each row into a model object through
' FillProperties and closes the wrapper in a Finally block. The write and query methods open their
' own connection and read the procedure's RETURN value through a parameter named @ReturnId.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Database
  Public Class AutomaticDiscardingCode
    Inherits Providers.AutomaticDiscardingCode

#Region "Constructor"
#Region "New"
    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub
#End Region ' New

#Region "Private Properties"
    ''' <summary>
    ''' Casts the base class's Provider to the database Provider so its ConnectionString and UserId
    ''' can be reached; CType throws InvalidCastException if the instance is some other provider
    ''' type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

#End Region ' Private Properties
#End Region ' Constructor

#Region "Functions"
#Region "Public"
#Region "LoadAll"
    ''' <summary>
    ''' Returns an empty list when the procedure yields no rows; otherwise it returns one new model
    ''' object per row, in the order the procedure returns them.
    ''' </summary>
    Public Overrides Function LoadAll(loadOnlyEnabledItems As Boolean, additionalAutomaticDiscardingCodeId As Integer, tableId As TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AutomaticDiscardingCode)
      Dim returnValue As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AutomaticDiscardingCode)()

      Dim dr As AutomaticDiscardingCodeLoadAll
      Try
        ' The _DR helper leaves its connection open and ties it to the reader through
        ' CommandBehavior.CloseConnection, so closing the wrapper in Finally is the only place
        ' that connection is released here.
        dr = New AutomaticDiscardingCodeLoadAll(AutomaticDiscardingCodeLoadAll_DR(loadOnlyEnabledItems, additionalAutomaticDiscardingCodeId, tableId))
        Do While dr.Read
          Dim item As New GartaNia.Fundamentals.Model.AutomaticDiscardingCode(DatabaseProvider)
          FillProperties(item, dr)
          returnValue.Add(item)
        Loop
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return returnValue
    End Function

    ''' <summary>
    ''' Only the first row is read; if the procedure returns no row, returnValue is never assigned
    ''' and the method returns Nothing.
    ''' </summary>
    Public Overrides Function LoadUnlimitedPredefined() As GartaNia.Fundamentals.Model.AutomaticDiscardingCode
      Dim returnValue As GartaNia.Fundamentals.Model.AutomaticDiscardingCode

      Dim dr As AutomaticDiscardingCodeLoadAll
      Try
        dr = New AutomaticDiscardingCodeLoadAll(AutomaticDiscardingCodeLoadLoadUnlimitedPredefined_DR())
        If dr.Read Then
          returnValue = New GartaNia.Fundamentals.Model.AutomaticDiscardingCode(DatabaseProvider)
          FillProperties(returnValue, dr)
        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return returnValue
    End Function
#End Region ' LoadAll

#Region "Save"
    ''' <summary>
    ''' Sends every editable field and returns the procedure's RETURN value as an Integer.
    ''' IsPredefined, FileStatusName and the Created/LastEdited audit fields are not sent; they come
    ''' back only through the loaders.
    ''' </summary>
    Public Overrides Function Save(automaticDiscardingCode As GartaNia.Fundamentals.Model.AutomaticDiscardingCode) As Integer
      Dim returnId As Integer

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("AutomaticDiscardingCode_Save", cn)
      Try
        With cmd.Parameters
          .Add("@AutomaticDiscardingCodeId", SqlDbType.Int).Value = automaticDiscardingCode.AutomaticDiscardingCodeId
          .Add("@Name", SqlDbType.NVarChar, 100).Value = automaticDiscardingCode.Name
          ' Period and DiscardTrigger are enums passed as TinyInt, so their numeric values must
          ' fit in 0 to 255 for the parameter to accept them.
          .Add("@PeriodType", SqlDbType.TinyInt).Value = CInt(automaticDiscardingCode.Period)
          .Add("@PeriodNumber", SqlDbType.Int).Value = automaticDiscardingCode.PeriodNumber
          .Add("@Enabled", SqlDbType.Bit).Value = automaticDiscardingCode.Enabled
          .Add("@Position", SqlDbType.SmallInt).Value = automaticDiscardingCode.Position
          .Add("@DiscardTrigger", SqlDbType.TinyInt).Value = CInt(automaticDiscardingCode.DiscardTrigger)
          .Add("@FileStatusId", SqlDbType.Int).Value = automaticDiscardingCode.FileStatusId
          .Add("@RemoveEmptyFolderStructure", SqlDbType.Bit).Value = automaticDiscardingCode.RemoveEmptyFolderStructure
          .Add("@DatePickerId", SqlDbType.Int).Value = automaticDiscardingCode.DatePickerId

          ' The acting user comes from the provider rather than from the saved object, so the
          ' procedure is told who made the change on every save.
          .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

          ' A ReturnValue-direction parameter receives the procedure's RETURN status; its value is
          ' only filled in after ExecuteNonQuery completes.
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        cmd.CommandType = CommandType.StoredProcedure
        cn.Open()

        cmd.ExecuteNonQuery()

        returnId = CType(cmd.Parameters("@ReturnId").Value, Integer)
      Catch ex As Exception
        ' Any failure is rethrown as a plain Exception that keeps the original message and carries
        ' the original exception as InnerException, so callers that catch SqlException by type
        ' will not match it.
        Throw New Exception(ex.Message, ex)
      Finally
        If cn IsNot Nothing Then
          cn.Close()
        End If
      End Try

      Return returnId
    End Function
#End Region ' Save

#Region "Delete"
    ''' <summary>
    ''' Returns the procedure's RETURN value unchanged; its meaning (id, count or status) is set by
    ''' the procedure, not by this code.
    ''' </summary>
    Public Overrides Function Delete(automaticDiscardingCodeId As Integer) As Integer
      Dim returnId As Integer

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("AutomaticDiscardingCode_Delete", cn)
      Try
        With cmd.Parameters
          .Add("@AutomaticDiscardingCodeId", SqlDbType.Int).Value = automaticDiscardingCodeId

          .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        cmd.CommandType = CommandType.StoredProcedure
        cn.Open()

        cmd.ExecuteNonQuery()

        returnId = CType(cmd.Parameters("@ReturnId").Value, Integer)
      Catch ex As Exception
        Throw New Exception(ex.Message, ex)
      Finally
        If cn IsNot Nothing Then
          cn.Close()
        End If
      End Try

      Return returnId
    End Function
#End Region ' Delete

#Region "CheckName"
    ''' <summary>
    ''' The procedure's integer RETURN value becomes the result through CType to Boolean, so 0 gives
    ''' False and any other value gives True.
    ''' </summary>
    Public Overrides Function CheckName(name As String, automaticDiscardingCodeId As Integer) As Boolean
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("AutomaticDiscardingCode_CheckName", cn)

      cmd.Parameters.Add("@Name", SqlDbType.NVarChar, 100).Value = name
      cmd.Parameters.Add("@AutomaticDiscardingCodeId", SqlDbType.Int).Value = automaticDiscardingCodeId

      cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()

      cmd.ExecuteNonQuery()

      cn.Close()

      ' The return parameter can still be read after cn.Close because its value was copied into
      ' the parameter when ExecuteNonQuery finished.
      Dim returnValue As Boolean = CType(cmd.Parameters("@ReturnId").Value, Boolean)
      cn.Dispose()

      Return returnValue
    End Function
#End Region ' CheckName

#Region "GetDiscardingDate"
    ''' <summary>
    ''' Unset optional ids go to the procedure as their sentinels: -1 for the discarding code and
    ''' file status, 0 for the parent record and TableId.nil for the parent table. Unset dates are
    ''' handled in the branches below.
    ''' </summary>
    Public Overrides Function GetDiscardingDate(tableId As TableId, recordId As Integer, useParentStructure As Boolean, Optional optionalAutomaticDiscardingCodeId As Integer = -1,
                                                Optional optionalDate As DateTime = CType(Nothing, DateTime), Optional optionalParentTableId As TableId = Enums.TableId.nil,
                                                Optional optionalParentRecordId As Integer = 0, Optional optionalFileStatusId As Integer = -1,
                                                Optional optionalDocumentDate As DateTime = CType(Nothing, DateTime)) As DateTime
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("AutomaticDiscarding_GetDiscardingDate", cn)

      cmd.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(tableId)
      cmd.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
      cmd.Parameters.Add("@UseParentStructure", SqlDbType.Bit).Value = useParentStructure
      cmd.Parameters.Add("@OptionalDiscardingCodeId", SqlDbType.Int).Value = optionalAutomaticDiscardingCodeId

      ' A DateTime left at its default (Nothing) has year 1, which SQL DateTime cannot hold, so it
      ' is sent as DBNull.
      If optionalDate.Year = 1 Then
        cmd.Parameters.Add("@OptionalDate", SqlDbType.DateTime).Value = System.DBNull.Value
      ElseIf optionalDate.Year = 9999 Then
        cmd.Parameters.Add("@OptionalDate", SqlDbType.DateTime).Value = DateTime.MaxValue.Date
      Else
        cmd.Parameters.Add("@OptionalDate", SqlDbType.DateTime).Value = optionalDate
      End If

      cmd.Parameters.Add("@OptionalParentTableId", SqlDbType.Int).Value = CInt(optionalParentTableId)
      cmd.Parameters.Add("@OptionalParentRecordId", SqlDbType.Int).Value = optionalParentRecordId
      cmd.Parameters.Add("@OptionalFileStatusId", SqlDbType.Int).Value = optionalFileStatusId

      If optionalDocumentDate.Year = 1 Then
        cmd.Parameters.Add("@OptionalDocumentDate", SqlDbType.DateTime).Value = System.DBNull.Value
      ElseIf optionalDocumentDate.Year = 9999 Then
        cmd.Parameters.Add("@OptionalDocumentDate", SqlDbType.DateTime).Value = DateTime.MaxValue.Date
      Else
        cmd.Parameters.Add("@OptionalDocumentDate", SqlDbType.DateTime).Value = optionalDocumentDate
      End If

      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()

      ' A DBNull scalar makes System.Convert.ToDateTime throw InvalidCastException, so the procedure must
      ' return a date for every call.
      Dim localTimeDateTime = System.Convert.ToDateTime(cmd.ExecuteScalar())
      ' Uses the offset in effect now, not the offset on the returned date. With the zone at +60
      ' minutes, a returned 10:00 becomes 11:00 marked Local, and ToUniversalTime then subtracts
      ' that date's own offset. The result is 10:00 UTC when both offsets match, and it moves by
      ' the difference when daylight saving differs.
      Dim currentUtcOffset As Double = TimeZoneInfo.Local.GetUtcOffset(DateTime.UtcNow).TotalMinutes

      Dim returnValue = DateTime.SpecifyKind(localTimeDateTime.AddMinutes(currentUtcOffset), DateTimeKind.Local)

      cn.Close()
      cn.Dispose()

      ' The caller gets a UTC-kind DateTime whose clock value, apart from any offset difference,
      ' equals the value the procedure returned.
      Return returnValue.ToUniversalTime()
    End Function
#End Region ' GetDiscardingDate

#Region "InUse"
    ''' <summary>
    ''' Converts the procedure's RETURN value to Boolean, so any non-zero value means the code is
    ''' reported as in use.
    ''' </summary>
    Public Overrides Function InUse(automaticDiscardingCodeId As Integer) As Boolean
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("AutomaticDiscardingCode_InUse", cn)

      cmd.Parameters.Add("@AutomaticDiscardingCodeId", SqlDbType.Int).Value = automaticDiscardingCodeId

      cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()

      cmd.ExecuteNonQuery()

      cn.Close()

      Dim returnValue As Boolean = CType(cmd.Parameters("@ReturnId").Value, Boolean)
      cn.Dispose()

      Return returnValue
    End Function
#End Region ' InUse
#End Region ' Public

#Region "Private"
#Region "LoadAll"
    ''' <summary>
    ''' The three arguments are passed straight to the procedure; it decides how the enabled filter,
    ''' the extra id and the table id shape the result set.
    ''' </summary>
    Private Function AutomaticDiscardingCodeLoadAll_DR(loadOnlyEnabledItems As Boolean, additionalAutomaticDiscardingCodeId As Integer, tableId As TableId) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("AutomaticDiscardingCode_LoadAll", cn)

      cmd.Parameters.Add("@LoadOnlyEnabledItems", SqlDbType.Bit).Value = loadOnlyEnabledItems
      cmd.Parameters.Add("@AdditionalAutomaticDiscardingCodeId", SqlDbType.Int).Value = additionalAutomaticDiscardingCodeId
      cmd.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(tableId)

      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()

      ' The connection is not closed here on purpose: CommandBehavior.CloseConnection hands its
      ' lifetime to the returned reader, so the caller must close the reader.
      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Takes no parameters; the procedure alone decides which row or rows are returned.
    ''' </summary>
    Private Function AutomaticDiscardingCodeLoadLoadUnlimitedPredefined_DR() As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("AutomaticDiscardingCode_LoadUnlimitedPredefined", cn)

      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()

      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    Private Function AutomaticDiscardingCodeLoadById_DR(automaticDiscardingCodeId As Integer) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("AutomaticDiscardingCode_LoadById", cn)

      cmd.Parameters.Add("@AutomaticDiscardingCodeId", SqlDbType.Int).Value = automaticDiscardingCodeId

      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()

      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Looks a code up by document id rather than by code id; the caller uses the same column
    ''' layout and reads only the first row.
    ''' </summary>
    Private Function AutomaticDiscardingCodeLoadDocumentDateCode_DR(documentId As Integer) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("AutomaticDiscardingCode_LoadDocumentDateCode", cn)

      cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId

      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()

      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Copies one reader row into the model object. It also makes two UserInformation.LoadById
    ''' calls per row to resolve creator and editor display names, so loading N rows costs up to 2N
    ''' extra lookups.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.AutomaticDiscardingCode, dr As AutomaticDiscardingCodeLoadAll)
      objectData.AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
      objectData.Name = dr.Name
      objectData.Period = dr.PeriodType
      objectData.PeriodNumber = dr.PeriodNumber
      objectData.Enabled = dr.Enabled
      objectData.IsPredefined = dr.IsPredefined
      objectData.Position = dr.Position
      objectData.DiscardTrigger = dr.DiscardTrigger
      objectData.FileStatusId = dr.FileStatusId
      objectData.RemoveEmptyFolderStructure = dr.RemoveEmptyFolderStructure
      objectData.FileStatusName = dr.FileStatusName
      objectData.DatePickerId = dr.DatePickerId
      objectData.Created = dr.Created
      objectData.CreatedBy = dr.CreatedBy
      objectData.CreatedBy_Name = dr.CreatedBy_Name
      ' Passes both the user id and the stored user name; DisplayName is taken from whatever
      ' object LoadById returns.
      objectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
      objectData.LastEdited = dr.LastEdited
      objectData.LastEditedBy = dr.LastEditedBy
      objectData.LastEditedBy_Name = dr.LastEditedBy_Name
      objectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
    End Sub

    ''' <summary>
    ''' Gives typed, named access to the columns shared by every result set in this class; all
    ''' loaders depend on each procedure returning these columns under these names.
    ''' </summary>
    Private Class AutomaticDiscardingCodeLoadAll
      Inherits Provider.StoredProcedureWrapperBase

#Region "Inner Classes"
#Region "New"
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub
#End Region ' New

#Region "Protected Methods"
#Region "GetOrdinal"
      ''' <summary>
      ''' Looks up each column's ordinal by name once and keeps it in the matching field; a column
      ''' missing from the result set makes GetOrdinal throw IndexOutOfRangeException.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _AutomaticDiscardingCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _PeriodType = GartaNiaDB.SQLDataReader.GetOrdinal("PeriodType")
        _PeriodNumber = GartaNiaDB.SQLDataReader.GetOrdinal("PeriodNumber")
        _Enabled = GartaNiaDB.SQLDataReader.GetOrdinal("Enabled")
        _IsPredefined = GartaNiaDB.SQLDataReader.GetOrdinal("IsPredefined")
        _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
        _DiscardTrigger = GartaNiaDB.SQLDataReader.GetOrdinal("DiscardTrigger")
        _FileStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusId")
        _RemoveEmptyFolderStructure = GartaNiaDB.SQLDataReader.GetOrdinal("RemoveEmptyFolderStructure")
        _FileStatusName = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusName")
        _DatePickerId = GartaNiaDB.SQLDataReader.GetOrdinal("DatePickerId")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
      End Sub
#End Region ' GetOrdinal
#End Region ' Protected Methods

      ''' <summary>
      ''' Each underscore field holds a column ordinal, not a value; the property beside it reads
      ''' the current row at that ordinal through GartaNiaDB.
      ''' </summary>
      Private _AutomaticDiscardingCodeId As Integer
      Public ReadOnly Property AutomaticDiscardingCodeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_AutomaticDiscardingCodeId)
        End Get
      End Property

      Private _Name As Integer
      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Private _PeriodType As Integer
      Public ReadOnly Property PeriodType() As GartaNia.Fundamentals.Model.AutomaticDiscardingCode.PeriodType
        Get
          ' The stored integer is cast to the enum without a range check, so an unknown database
          ' value becomes an enum value with no named member.
          Return CType(GartaNiaDB.GetInteger(_PeriodType), GartaNia.Fundamentals.Model.AutomaticDiscardingCode.PeriodType)
        End Get
      End Property

      Private _PeriodNumber As Integer
      Public ReadOnly Property PeriodNumber() As Integer
        Get
          Return GartaNiaDB.GetInteger(_PeriodNumber)
        End Get
      End Property

      Private _Enabled As Integer
      Public ReadOnly Property Enabled() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Enabled)
        End Get
      End Property

      Private _IsPredefined As Integer
      Public ReadOnly Property IsPredefined() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsPredefined)
        End Get
      End Property

      Private _Position As Integer
      Public ReadOnly Property Position() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Position)
        End Get
      End Property

      Private _DiscardTrigger As Integer
      Public ReadOnly Property DiscardTrigger() As GartaNia.Fundamentals.Model.AutomaticDiscardingCode.DiscardTriggerType
        Get
          Return CType(GartaNiaDB.GetInteger(_DiscardTrigger), GartaNia.Fundamentals.Model.AutomaticDiscardingCode.DiscardTriggerType)
        End Get
      End Property

      Private _FileStatusId As Integer
      Public ReadOnly Property FileStatusId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileStatusId)
        End Get
      End Property

      Private _RemoveEmptyFolderStructure As Integer
      Public ReadOnly Property RemoveEmptyFolderStructure() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_RemoveEmptyFolderStructure)
        End Get
      End Property

      Private _FileStatusName As Integer
      Public ReadOnly Property FileStatusName() As String
        Get
          Return GartaNiaDB.GetString(_FileStatusName)
        End Get
      End Property

      Private _DatePickerId As Integer
      Public ReadOnly Property DatePickerId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DatePickerId)
        End Get
      End Property

      ''' <summary>
      ''' Created and LastEdited are passed through as the reader supplies them, with none of the
      ''' UTC adjustment that GetDiscardingDate applies.
      ''' </summary>
      Private _Created As Integer
      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Private _CreatedBy As Integer
      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Private _CreatedBy_Name As Integer
      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Private _LastEdited As Integer
      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Private _LastEditedBy As Integer
      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Private _LastEditedBy_Name As Integer
      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property
#End Region ' Inner Classes
    End Class
#End Region ' Private
#End Region ' LoadAll

#Region "LoadById"
    ''' <summary>
    ''' Returns Nothing when no row matches the id; if several rows come back, only the first is
    ''' used.
    ''' </summary>
    Public Overrides Function LoadById(automaticDiscardingCodeId As Integer) As GartaNia.Fundamentals.Model.AutomaticDiscardingCode
      Dim returnValue As GartaNia.Fundamentals.Model.AutomaticDiscardingCode

      Dim dr As AutomaticDiscardingCodeLoadAll
      Try
        dr = New AutomaticDiscardingCodeLoadAll(AutomaticDiscardingCodeLoadById_DR(automaticDiscardingCodeId))
        If dr.Read Then
          returnValue = New GartaNia.Fundamentals.Model.AutomaticDiscardingCode(DatabaseProvider)
          FillProperties(returnValue, dr)
        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return returnValue
    End Function
#End Region ' LoadById

#Region "LoadDocumentDateCode"
    ''' <summary>
    ''' Returns Nothing when the document has no matching code row.
    ''' </summary>
    Public Overrides Function LoadDocumentDateCode(documentId As Integer) As GartaNia.Fundamentals.Model.AutomaticDiscardingCode
      Dim returnValue As GartaNia.Fundamentals.Model.AutomaticDiscardingCode

      Dim dr As AutomaticDiscardingCodeLoadAll
      Try
        dr = New AutomaticDiscardingCodeLoadAll(AutomaticDiscardingCodeLoadDocumentDateCode_DR(documentId))
        If dr.Read Then
          returnValue = New GartaNia.Fundamentals.Model.AutomaticDiscardingCode(DatabaseProvider)
          FillProperties(returnValue, dr)
        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return returnValue
    End Function
#End Region ' LoadDocumentDateCode

#Region "CalculateItemsForDeletingFromDiscardingRecycleBin"
    ''' <summary>
    ''' Returns the procedure's integer RETURN value computed from removeAfterDays; how that value
    ''' is counted is set by the procedure.
    ''' </summary>
    Public Overrides Function CalculateItemsForDeletingFromDiscardingRecycleBin(removeAfterDays As Integer) As Integer
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("AutomaticDiscardingCode_CalculateItemsForDeletingFromDiscardingRecycleBin", cn)

      cmd.Parameters.Add("@RemoveAfterDays", SqlDbType.Int).Value = removeAfterDays

      cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()

      cmd.ExecuteNonQuery()

      cn.Close()

      Dim returnValue As Integer = CType(cmd.Parameters("@ReturnId").Value, Integer)
      cn.Dispose()

      Return returnValue
    End Function
#End Region ' CalculateItemsForDeletingFromDiscardingRecycleBin
#End Region ' Functions
  End Class
End Namespace
