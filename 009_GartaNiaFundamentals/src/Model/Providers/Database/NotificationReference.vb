' Loads, saves and deletes notification references, which link a notification to a record in
' another table, through SQL Server stored procedures. Each load method gets a reader from its own
' _DR function and wraps it in a matching nested class that looks up column positions by name. It
' picks a concrete reference subclass from the row's TableId and copies the columns in with the
' FillProperties overload for that wrapper. Documents, companies, persons and files each map to
' their own subclass. LoadById and LoadByParent throw on any other table, while LoadByNotification
' skips such rows. Save returns the procedure's return value, Delete returns nothing, and every
' call opens its own connection.
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNiaDB

Namespace Model.Providers.Database
  Public Class NotificationReference
    Inherits Model.Providers.NotificationReference

    '- - - - - - - - - - - - - - - - - - - - - - - - - - 
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
#Region "Private properties"
    ''' <summary>
    ''' Casts the base class's Provider to the database Provider so ConnectionString is available;
    ''' it throws InvalidCastException for any other provider type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property
#End Region

    ''' <summary>
    ''' Returns Nothing when no row matches the id; only the first row is read.
    ''' </summary>
    Public Overrides Function LoadById(ByVal notificationReferenceId As Integer) As Model.Notification.NotificationReference
      Dim reference As Model.Notification.NotificationReference = Nothing
      Dim dr As NotificationReferenceLoadById = Nothing
      Try
        dr = New NotificationReferenceLoadById(NotificationReferenceLoadById_DR(notificationReferenceId))
        If dr.Read() Then
          ' dr.TableId is an Integer compared with the enum members' numeric values; for example,
          ' a row whose TableId equals Enums.TableId.Files produces a FileReference.
          Select Case dr.TableId
            Case Enums.TableId.Documents
              reference = New Model.Notification.DocumentReference(DatabaseProvider)
            Case Enums.TableId.Companies
              reference = New Model.Notification.CompanyReference(DatabaseProvider)
            Case Enums.TableId.Persons
              reference = New Model.Notification.PersonReference(DatabaseProvider)
            Case Enums.TableId.Files
              reference = New Model.Notification.FileReference(DatabaseProvider)
          End Select

          If reference Is Nothing Then
            ' Thrown inside the Try, so the Finally block still closes the reader and its
            ' connection before the exception leaves this method.
            Throw New Exception("Unknown type")
          End If

          ' FillProperties sets TableId again from the same column, so the chosen subclass and its
          ' TableId property always agree.
          FillProperties(reference, dr)
        End If
      Finally
        If Not (dr Is Nothing) Then
          dr.Close()
        End If
      End Try
      Return reference
    End Function

    ''' <summary>
    ''' Returns the save procedure's RETURN status through the ReturnValue parameter, which is read
    ''' after ExecuteNonQuery; the Finally block closes the connection even when the call throws.
    ''' </summary>
    Public Overrides Function Save(ByVal notificationReference As Model.Notification.NotificationReference) As Integer
      Dim sqlConnect As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("NotificationReference_Save", sqlConnect)
      Dim returnValue As Integer
      Try
        sqlCommand.Parameters.Add("@NotificationReferenceId", SqlDbType.Int).Value = notificationReference.NotificationReferenceId
        sqlCommand.Parameters.Add("@NotificationId", SqlDbType.Int).Value = notificationReference.NotificationId
        ' The enum value is passed straight in as the Int parameter's value.
        sqlCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = notificationReference.TableId
        sqlCommand.Parameters.Add("@RecordId", SqlDbType.Int).Value = notificationReference.RecordId
        sqlCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlConnect.Open()
        sqlCommand.ExecuteNonQuery()
        returnValue = CType(sqlCommand.Parameters("@ReturnId").Value, Integer)
      Finally
        sqlConnect.Close()
      End Try
      Return returnValue
    End Function

    ''' <summary>
    ''' The affected-row count from ExecuteNonQuery is discarded, so this method itself reports
    ''' nothing about whether a row was removed.
    ''' </summary>
    Public Overrides Sub Delete(ByVal notificationReferenceId As Integer)
      Dim sqlConnect As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("NotificationReference_Delete", sqlConnect)
      Try
        sqlCommand.Parameters.Add("@NotificationReferenceId", SqlDbType.Int).Value = notificationReferenceId
        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlConnect.Open()
        sqlCommand.ExecuteNonQuery()
      Finally
        sqlConnect.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Returns an empty list when there are no rows; rows for tables other than the four known ones
    ''' are left out quietly rather than causing an exception.
    ''' </summary>
    Public Overrides Function LoadByNotification(ByVal notificationId As Integer) As GartaNiaObjectList(Of Model.Notification.NotificationReference)
      Dim ObjectList As New GartaNiaObjectList(Of Model.Notification.NotificationReference)
      Dim dr As NotificationReferenceLoadByNotification = Nothing
      Dim reference As Model.Notification.NotificationReference = Nothing
      Try
        dr = New NotificationReferenceLoadByNotification(NotificationReferenceLoadByNotification_DR(notificationId))
        While dr.Read()
          ' Reset on each pass so that an unmatched row cannot reuse the previous row's object,
          ' which would otherwise be filled again and added to the list a second time.
          reference = Nothing
          Select Case dr.TableId
            Case Enums.TableId.Documents
              reference = New Model.Notification.DocumentReference(DatabaseProvider)
            Case Enums.TableId.Companies
              reference = New Model.Notification.CompanyReference(DatabaseProvider)
            Case Enums.TableId.Persons
              reference = New Model.Notification.PersonReference(DatabaseProvider)
            Case Enums.TableId.Files
              reference = New Model.Notification.FileReference(DatabaseProvider)
          End Select

          If Not reference Is Nothing Then
            FillProperties(reference, dr)
            ObjectList.Add(reference)
          End If
        End While
      Finally
        If Not (dr Is Nothing) Then
          dr.Close()
        End If
      End Try
      Return ObjectList
    End Function

    ''' <summary>
    ''' Lists the references that point at one parent record, given by table and record id; an
    ''' unknown TableId in any row throws, and the references built up to that point are discarded
    ''' with the list.
    ''' </summary>
    Public Overrides Function LoadByParent(ByVal tableId As Enums.TableId, ByVal recordId As Integer) As GartaNiaObjectList(Of Model.Notification.NotificationReference)
      Dim ObjectList As New GartaNiaObjectList(Of Model.Notification.NotificationReference)
      Dim dr As NotificationReferenceLoadByParent = Nothing
      Dim reference As Model.Notification.NotificationReference = Nothing
      Try
        dr = New NotificationReferenceLoadByParent(NotificationReferenceLoadByParent_DR(tableId, recordId))
        While dr.Read()
          reference = Nothing
          Select Case dr.TableId
            Case Enums.TableId.Documents
              reference = New Model.Notification.DocumentReference(DatabaseProvider)
            Case Enums.TableId.Companies
              reference = New Model.Notification.CompanyReference(DatabaseProvider)
            Case Enums.TableId.Persons
              reference = New Model.Notification.PersonReference(DatabaseProvider)
            Case Enums.TableId.Files
              reference = New Model.Notification.FileReference(DatabaseProvider)
          End Select

          If reference Is Nothing Then
            ' Raised inside the Try, so the reader and its connection are still closed by the
            ' Finally block.
            Throw New Exception("Unknown type")
          End If

          FillProperties(reference, dr)
          ObjectList.Add(reference)
        End While
      Finally
        If Not (dr Is Nothing) Then
          dr.Close()
        End If
      End Try
      Return ObjectList
    End Function

#Region "Private functions"
    '- - - - - - - - - - - - - - - - - - - - - - - - - - 
#Region "Load - Save - Delete"
    ''' <summary>
    ''' The three overloads have identical bodies because each wrapper is a separate class; the
    ''' compiler picks one from the wrapper's declared type at the call site.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.Notification.NotificationReference, ByVal dr As NotificationReferenceLoadById)
      ObjectData.NotificationId = dr.NotificationId
      ObjectData.NotificationReferenceId = dr.NotificationReferenceId
      ObjectData.RecordId = dr.RecordId
      ' CType from Integer to the enum does no range check, so an undefined number is kept as is.
      ObjectData.TableId = CType(dr.TableId, Enums.TableId)
    End Sub
    Private Sub FillProperties(ByVal ObjectData As Model.Notification.NotificationReference, ByVal dr As NotificationReferenceLoadByParent)
      ObjectData.NotificationId = dr.NotificationId
      ObjectData.NotificationReferenceId = dr.NotificationReferenceId
      ObjectData.RecordId = dr.RecordId
      ObjectData.TableId = CType(dr.TableId, Enums.TableId)
    End Sub
    Private Sub FillProperties(ByVal ObjectData As Model.Notification.NotificationReference, ByVal dr As NotificationReferenceLoadByNotification)
      ObjectData.NotificationId = dr.NotificationId
      ObjectData.NotificationReferenceId = dr.NotificationReferenceId
      ObjectData.RecordId = dr.RecordId
      ObjectData.TableId = CType(dr.TableId, Enums.TableId)
    End Sub
#End Region
#Region "Database Select functions"
    ''' <summary>
    ''' Returns an open reader that the caller must close; if ExecuteReader throws, the Catch closes
    ''' the connection and the bare Throw rethrows the original exception with its stack trace.
    ''' </summary>
    Private Function NotificationReferenceLoadById_DR(ByVal notificationReferenceId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim sqlConnect As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("NotificationReference_SelectById", sqlConnect)
      sqlCommand.Parameters.Add("@NotificationReferenceId", SqlDbType.Int).Value = notificationReferenceId

      sqlCommand.CommandType = CommandType.StoredProcedure
      sqlConnect.Open()
      Try
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        sqlConnect.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Same open-reader contract and close-on-failure handling as the by-id function, filtered by
    ''' the parent's table and record.
    ''' </summary>
    Private Function NotificationReferenceLoadByParent_DR(ByVal tableId As Enums.TableId, ByVal recordId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim sqlConnect As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("NotificationReference_SelectByParent", sqlConnect)
      sqlCommand.Parameters.Add("@tableId", SqlDbType.Int).Value = tableId
      sqlCommand.Parameters.Add("@recordId", SqlDbType.Int).Value = recordId

      sqlCommand.CommandType = CommandType.StoredProcedure
      sqlConnect.Open()
      Try
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        sqlConnect.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Same open-reader contract and close-on-failure handling, filtered by the owning
    ''' notification.
    ''' </summary>
    Private Function NotificationReferenceLoadByNotification_DR(ByVal notificationId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim sqlConnect As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("NotificationReference_SelectByNotification", sqlConnect)
      sqlCommand.Parameters.Add("@notificationId", SqlDbType.Int).Value = notificationId

      sqlCommand.CommandType = CommandType.StoredProcedure
      sqlConnect.Open()
      Try
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        sqlConnect.Close()
        Throw
      End Try
    End Function
    '- - - - - - - - - - - - - - - - - - - - - - - - - - 
    Private Class NotificationReferenceLoadById
      Inherits Provider.StoredProcedureWrapperBase

      '- - - - - - - - - - - - - - - - - - - - - - - - - - 
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub
      '- - - - - - - - - - - - - - - - - - - - - - - - - - 
      Protected Overrides Sub GetOrdinal()
        ' Looks up the positions of the four columns once by name; SqlDataReader.GetOrdinal throws
        ' IndexOutOfRangeException if the by-id procedure does not return one of them.
        _NotificationReferenceId = SQLDataReader.GetOrdinal("NotificationReferenceId")
        _NotificationId = SQLDataReader.GetOrdinal("NotificationId")
        _TableId = SQLDataReader.GetOrdinal("TableId")
        _RecordId = SQLDataReader.GetOrdinal("RecordId")
      End Sub

      Public ReadOnly Property NotificationReferenceId As Integer
        Get
          Return GetInteger(_NotificationReferenceId)
        End Get
      End Property
      ''' <summary>
      ''' Holds a column ordinal, not an id value; the other private Integer fields in these
      ''' wrappers do the same.
      ''' </summary>
      Private _NotificationReferenceId As Integer

      Public ReadOnly Property NotificationId As Integer
        Get
          Return GetInteger(_NotificationId)
        End Get
      End Property
      Private _NotificationId As Integer

      Public ReadOnly Property TableId As Integer
        Get
          Return GetInteger(_TableId)
        End Get
      End Property
      Private _TableId As Integer

      Public ReadOnly Property RecordId As Integer
        Get
          Return GetInteger(_RecordId)
        End Get
      End Property
      Private _RecordId As Integer
    End Class
    '- - - - - - - - - - - - - - - - - - - - - - - - - - 
    Private Class NotificationReferenceLoadByParent
      Inherits Provider.StoredProcedureWrapperBase

      '- - - - - - - - - - - - - - - - - - - - - - - - - - 
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub
      '- - - - - - - - - - - - - - - - - - - - - - - - - - 
      Protected Overrides Sub GetOrdinal()
        ' The by-parent procedure must return the same four column names as the by-id one, or this
        ' lookup throws.
        _NotificationReferenceId = SQLDataReader.GetOrdinal("NotificationReferenceId")
        _NotificationId = SQLDataReader.GetOrdinal("NotificationId")
        _TableId = SQLDataReader.GetOrdinal("TableId")
        _RecordId = SQLDataReader.GetOrdinal("RecordId")
      End Sub

      Public ReadOnly Property NotificationReferenceId As Integer
        Get
          Return GetInteger(_NotificationReferenceId)
        End Get
      End Property
      Private _NotificationReferenceId As Integer

      Public ReadOnly Property NotificationId As Integer
        Get
          Return GetInteger(_NotificationId)
        End Get
      End Property
      Private _NotificationId As Integer

      Public ReadOnly Property TableId As Integer
        Get
          Return GetInteger(_TableId)
        End Get
      End Property
      Private _TableId As Integer

      Public ReadOnly Property RecordId As Integer
        Get
          Return GetInteger(_RecordId)
        End Get
      End Property
      Private _RecordId As Integer
    End Class
    '- - - - - - - - - - - - - - - - - - - - - - - - - - 
    Private Class NotificationReferenceLoadByNotification
      Inherits Provider.StoredProcedureWrapperBase

      '- - - - - - - - - - - - - - - - - - - - - - - - - - 
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub
      '- - - - - - - - - - - - - - - - - - - - - - - - - - 
      Protected Overrides Sub GetOrdinal()
        ' The by-notification procedure must also return all four columns for this lookup to
        ' succeed.
        _NotificationReferenceId = SQLDataReader.GetOrdinal("NotificationReferenceId")
        _NotificationId = SQLDataReader.GetOrdinal("NotificationId")
        _TableId = SQLDataReader.GetOrdinal("TableId")
        _RecordId = SQLDataReader.GetOrdinal("RecordId")
      End Sub

      Public ReadOnly Property NotificationReferenceId As Integer
        Get
          Return GetInteger(_NotificationReferenceId)
        End Get
      End Property
      Private _NotificationReferenceId As Integer

      Public ReadOnly Property NotificationId As Integer
        Get
          Return GetInteger(_NotificationId)
        End Get
      End Property
      Private _NotificationId As Integer

      Public ReadOnly Property TableId As Integer
        Get
          Return GetInteger(_TableId)
        End Get
      End Property
      Private _TableId As Integer

      Public ReadOnly Property RecordId As Integer
        Get
          Return GetInteger(_RecordId)
        End Get
      End Property
      Private _RecordId As Integer
    End Class
#End Region
#End Region
  End Class

End Namespace
