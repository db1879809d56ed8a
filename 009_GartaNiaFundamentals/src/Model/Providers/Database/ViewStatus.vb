' Stores which statuses belong to a view, one row per (view, status) pair, through SQL Server
' stored procedures. Save and Delete each add or remove one pair; SaveListByView compares the
' view's stored pairs with a new list, saving every entry of the new list and deleting stored
' pairs whose status id is not in it. LoadByView reads the pairs of one view and builds a file
' status or document status object for each, depending on the view's table.
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database

Public Class ViewStatus
  Inherits GartaNia.Fundamentals.Model.Providers.ViewStatus

  Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.Database.Provider)
    MyBase.New(provider)
  End Sub

  Private ReadOnly Property DatabaseProvider As GartaNia.Fundamentals.Model.Providers.Database.Provider
    Get
      Return Provider
    End Get
  End Property

#Region "PUBLIC METHODS"

  ''' <summary>
  ''' Removes one pair by running ViewStatus_Delete; the connection is closed even when the call
  ''' fails.
  ''' </summary>
  Public Overrides Sub Delete(ByVal viewId As Integer, ByVal documentStatusId As Integer)
    Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlClient.SqlCommand("ViewStatus_Delete", cn)
    Try
      cm.Parameters.Add("@viewId", SqlDbType.Int).Value = viewId
      cm.Parameters.Add("@StatusId", SqlDbType.Int).Value = documentStatusId
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      cm.ExecuteNonQuery()
    Finally
      cn.Close()
    End Try
  End Sub

  ''' <summary>
  ''' Adds one pair through ViewStatus_Save, closing the connection in Finally.
  ''' </summary>
  Public Overrides Sub Save(ByVal viewId As Integer, ByVal documentStatusId As Integer)
    Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlClient.SqlCommand("ViewStatus_Save", cn)
    Try
      cm.Parameters.Add("@ViewId", SqlDbType.Int).Value = viewId
      cm.Parameters.Add("@StatusId", SqlDbType.Int).Value = documentStatusId
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      cm.ExecuteNonQuery()
    Finally
      cn.Close()
    End Try
  End Sub

  ''' <summary>
  ''' Example: stored status ids {1, 2, 3} and a new list with ids {2, 4} give Save calls for 2 and
  ''' 4 and Delete calls for 1 and 3. If no view with viewId exists, statusList stays empty, so no
  ''' deletions happen, but the saves still run.
  ''' </summary>
  Public Overrides Sub SaveListByView(ByVal viewId As Integer, ByVal viewStatusList As GartaNiaObjectList(Of Model.ViewStatus))
    Model.DocumentStatus.LoadAll(DatabaseProvider)

    Dim view As Model.View = DatabaseProvider.View.LoadById(viewId)

    Dim statusList As New GartaNiaObjectList(Of Model.ViewStatus)
    If Not view Is Nothing Then
      statusList = DatabaseProvider.ViewStatus.LoadByView(view)
    End If

    For Each viewStatus As Model.ViewStatus In viewStatusList '- Добавление отсутствующих
      ' Each entry is saved under its own ViewId, not the viewId argument.
      DatabaseProvider.ViewStatus.Save(viewStatus.ViewId, viewStatus.StatusId)
    Next

    For Each viewStatus As Model.ViewStatus In statusList '- Удаление лишних
      Dim documentStatusId As Integer = viewStatus.StatusId
      If Not ExistsViewStatus(viewStatusList, documentStatusId) Then
        ' Deletes use the viewId argument.
        DatabaseProvider.ViewStatus.Delete(viewId, documentStatusId)
      End If
    Next
  End Sub

  ''' <summary>
  ''' Linear search of the list by StatusId; a Nothing or empty list gives False.
  ''' </summary>
  Private Function ExistsViewStatus(ByVal viewStatusList As GartaNiaObjectList(Of Model.ViewStatus), ByVal documentStatusId As Integer) As Boolean
    If viewStatusList Is Nothing OrElse viewStatusList.Count = 0 Then
      Return False
    End If

    For Each viewStatus As GartaNia.Fundamentals.Model.ViewStatus In viewStatusList
      If viewStatus.StatusId = documentStatusId Then Return True
    Next
    Return False
  End Function

  ''' <summary>
  ''' Reads .View.TableId, so View must be assigned before the call, as LoadByView does. A file
  ''' table gives a FileStatus, a document table a DocumentStatus; for any other table
  ''' documentStatus stays Nothing and Status is set to Nothing.
  ''' </summary>
  Private Sub FillProperties(ByVal ObjectData As Model.ViewStatus, ByVal dr As ViewStatusLoadByView)
    With ObjectData
      Dim documentStatus As GartaNiaObject
      If .View.TableId = Enums.TableId.tbFile Then
        documentStatus = New Model.FileStatus(DatabaseProvider)
        DirectCast(documentStatus, Model.FileStatus).FileStatusId = dr.StatusId
        DirectCast(documentStatus, Model.FileStatus).Status = dr.Status
        DirectCast(documentStatus, Model.FileStatus).Sort = dr.Sort
      ElseIf .View.TableId = Enums.TableId.tbDocument Then
        documentStatus = New Model.DocumentStatus(DatabaseProvider)
        DirectCast(documentStatus, Model.DocumentStatus).DocumentStatusId = dr.StatusId
        DirectCast(documentStatus, Model.DocumentStatus).Status = dr.Status
        DirectCast(documentStatus, Model.DocumentStatus).Sort = dr.Sort
      End If

      .StatusId = dr.StatusId
      .Status = documentStatus
    End With
  End Sub

  ''' <summary>
  ''' view must not be Nothing, because its ViewId is read at once. Each row gets the same View
  ''' reference before FillProperties builds its status object, and closing the wrapper closes the
  ''' connection.
  ''' </summary>
  Public Overrides Function LoadByView(ByVal view As Model.View) As GartaNiaObjectList(Of Model.ViewStatus)
    Dim result As New GartaNiaObjectList(Of Model.ViewStatus)
    Dim dr As ViewStatusLoadByView = Nothing
    Try
      dr = New ViewStatusLoadByView(ViewStatusLoadByView_DR(view.ViewId))

      Do While dr.Read()
        Dim viewStatus As New Model.ViewStatus(DatabaseProvider)
        viewStatus.View = view
        viewStatus.ViewId = view.ViewId
        FillProperties(viewStatus, dr)
        result.Add(viewStatus)
      Loop
    Finally
      If Not dr Is Nothing Then
        dr.Close()
      End If
    End Try
    Return result
  End Function

#End Region

#Region "STORED PROCEDURE ViewStatusLoadByView"

  ''' <summary>
  ''' The reader is returned with CommandBehavior.CloseConnection, so closing it also closes the
  ''' connection.
  ''' </summary>
  Private Function ViewStatusLoadByView_DR(ByVal viewId As Int32) As SqlClient.SqlDataReader
    Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlClient.SqlCommand("ViewStatus_LoadByView", cn)

    cm.Parameters.Add("@ViewId", SqlDbType.Int).Value = viewId
    cm.CommandType = CommandType.StoredProcedure
    cn.Open()
    Return cm.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

  Private Class ViewStatusLoadByView
    Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

    Private _StatusId As Int32 'Int32
    Private _Status As Int32 'String
    Private _Sort As Int32 'Int32

    Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
      MyBase.New(dataReader)
    End Sub


    Protected Overrides Sub GetOrdinal()
      _StatusId = GartaNiaDB.SQLDataReader.GetOrdinal("StatusId")
      _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
      _Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
    End Sub

    Public ReadOnly Property StatusId() As Int32
      Get
        Return GartaNiaDB.GetInteger(_StatusId)
      End Get
    End Property

    Public ReadOnly Property Status() As String
      Get
        Return GartaNiaDB.GetString(_Status)
      End Get
    End Property

    Public ReadOnly Property Sort() As Int32
      Get
        Return GartaNiaDB.GetInteger(_Sort)
      End Get
    End Property

  End Class
#End Region

End Class
End Namespace
