' Loads the notification folders for the provider's current user from the stored procedure
' NotificationFolder_LoadFolders, with each folder's notification count, count of active
' notifications and overdue flag. LoadFolders calls the reader function that takes no arguments
' and builds a dictionary keyed by folder type. LoadByType calls the overload that also passes a
' folder type and keeps only the first row. Both wrap the reader in the nested
' NotificationFolder_LoadFolders class, which looks up column positions by name. Both close it in
' a Finally block, and that also closes the connection.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNiaDB

Namespace Model.Providers.Database

  Public Class NotificationFolder
    Inherits Model.Providers.NotificationFolder

    '- - - - - - - - - - - - - - - - - - - - - - - - - - 
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
#Region "Private properties"
    ''' <summary>
    ''' Casts the base class's Provider to the database Provider for ConnectionString and UserId; it
    ''' throws InvalidCastException if the base holds another provider type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property
#End Region

    ''' <summary>
    ''' Returns an empty dictionary, not Nothing, when the procedure yields no rows.
    ''' </summary>
    Public Overrides Function LoadFolders() As GartaNiaDictionary(Of Model.Notification.NotificationFolder.FolderTypes, Model.Notification.NotificationFolder)
      Dim notificationFolderDic As New GartaNiaDictionary(Of Model.Notification.NotificationFolder.FolderTypes, Model.Notification.NotificationFolder)
      Dim dr As NotificationFolder_LoadFolders = Nothing
      Try
        dr = New NotificationFolder_LoadFolders(NotificationFolder_LoadFolders_DR())
        While dr.Read()
          Dim folder As New Model.Notification.NotificationFolder(DatabaseProvider)
          folder.FolderType = CType(dr.FolderType, Model.Notification.NotificationFolder.FolderTypes)
          folder.NotificationCount = dr.Count
          folder.OverDue = dr.Overdue
          folder.NotificationCountOfActive = dr.CountOfActive
          ' The key is cast from the same column as folder.FolderType, so each entry's key matches
          ' its folder's type.
          notificationFolderDic.Add(CType(dr.FolderType, Model.Notification.NotificationFolder.FolderTypes), folder)
        End While
      Finally
        If Not (dr Is Nothing) Then
          dr.Close()
        End If
      End Try
      Return notificationFolderDic
    End Function

    ''' <summary>
    ''' Collects every returned row but returns only the first one, or Nothing when the procedure
    ''' returns none.
    ''' </summary>
    Public Overrides Function LoadByType(notificationFoderType As Model.Notification.NotificationFolder.FolderTypes) As Model.Notification.NotificationFolder
      Dim ObjectList As New GartaNiaObjectList(Of Model.Notification.NotificationFolder)
      Dim dr As NotificationFolder_LoadFolders = Nothing
      Try
        ' dr is assigned only if the reader opened, which is why the Finally block checks it for
        ' Nothing before closing it.
        dr = New NotificationFolder_LoadFolders(NotificationFolder_LoadFolders_DR(notificationFoderType))
        While dr.Read()
          Dim folder As New Model.Notification.NotificationFolder(DatabaseProvider)
          folder.FolderType = CType(dr.FolderType, Model.Notification.NotificationFolder.FolderTypes)
          folder.NotificationCount = dr.Count
          folder.OverDue = dr.Overdue
          folder.NotificationCountOfActive = dr.CountOfActive
          ObjectList.Add(folder)
        End While
      Finally
        If Not (dr Is Nothing) Then
          dr.Close()
        End If
      End Try

      If ObjectList.Count > 0 Then
        Return ObjectList.Item(0)
      Else
        Return Nothing
      End If
    End Function
#Region "Private functions"
    '- - - - - - - - - - - - - - - - - - - - - - - - - - 
#Region "Database Select functions"
    Private Function NotificationFolder_LoadFolders_DR(notificationFoderType As Model.Notification.NotificationFolder.FolderTypes) As SqlDataReader
      Dim sqlConnect As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New SqlCommand("NotificationFolder_LoadFolders", sqlConnect)
      sqlCommand.Parameters.Add("@NotificationFoderType", SqlDbType.Int).Value = CInt(notificationFoderType)
      ' The user filter comes from the provider this instance was built with, not from the caller,
      ' and is sent as NVarChar with size 30.
      sqlCommand.Parameters.Add("@UserId", SqlDbType.NVarChar, 30).Value = DatabaseProvider.UserId
      sqlCommand.CommandType = CommandType.StoredProcedure
      sqlConnect.Open()
      Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    Private Function NotificationFolder_LoadFolders_DR() As SqlDataReader
      Dim sqlConnect As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New SqlCommand("NotificationFolder_LoadFolders", sqlConnect)
      sqlCommand.Parameters.Add("@UserId", SqlDbType.NVarChar, 30).Value = DatabaseProvider.UserId
      sqlCommand.CommandType = CommandType.StoredProcedure
      sqlConnect.Open()
      Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function
    '- - - - - - - - - - - - - - - - - - - - - - - - - - 
    Private Class NotificationFolder_LoadFolders
      Inherits Provider.StoredProcedureWrapperBase
      '- - - - - - - - - - - - - - - - - - - - - - - - - - 
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub
      '- - - - - - - - - - - - - - - - - - - - - - - - - - 
      Protected Overrides Sub GetOrdinal()
        ' Looks up each column's position once by name for the getters below; GetOrdinal throws if
        ' the procedure's result lacks one of these four columns.
        _Count = SQLDataReader.GetOrdinal("Count")
        _FolderType = SQLDataReader.GetOrdinal("FolderType")
        _OverDue = SQLDataReader.GetOrdinal("Overdue")
        _CountOfActive = SQLDataReader.GetOrdinal("CountOfActive")
      End Sub
      '- - - - - - - - - - - - - - - - - - - - - - - - - - 
      Public ReadOnly Property Count As Integer
        Get
          Return GetInteger(_Count)
        End Get
      End Property
      Private _Count As Integer
      '- - - - - - - - - - - - - - - - - - - - - - - - - - 
      Public ReadOnly Property FolderType As Integer
        Get
          Return GetInteger(_FolderType)
        End Get
      End Property
      Private _FolderType As Integer
      '- - - - - - - - - - - - - - - - - - - - - - - - - - 
      Public ReadOnly Property Overdue As Boolean
        Get
          Return GetBoolean(_OverDue)
        End Get
      End Property
      ''' <summary>
      ''' Holds the ordinal of the Overdue column, so it is Integer even though Overdue is read as
      ''' Boolean.
      ''' </summary>
      Private _OverDue As Integer
      '- - - - - - - - - - - - - - - - - - - - - - - - - - 
      Public ReadOnly Property CountOfActive As Integer
        Get
          Return GetInteger(_CountOfActive)
        End Get
      End Property
      Private _CountOfActive As Integer
    End Class
#End Region
#End Region
  End Class

End Namespace
