' Loads the template archive folders for the provider's current user, one per row returned by the
' TemplateArchiveFolder_LoadFolders stored procedure. LoadFolders gets a reader from
' TemplateArchiveFolder_LoadFolders_DR, reads it through the nested wrapper class, and keys each
' folder by its folder type together with its template count.
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database

Public Class TemplateArchiveFolder
  Inherits GartaNia.Fundamentals.Model.Providers.TemplateArchiveFolder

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
  ''' Reads every row; an empty result gives an empty dictionary. The integer FolderType column
  ''' becomes a key of enum type FolderTypes. Closing the reader in Finally also closes its
  ''' connection.
  ''' </summary>
  Public Overrides Function LoadFolders() As GartaNiaDictionary(Of Model.TemplateArchiveFolder.FolderTypes, Model.TemplateArchiveFolder)
    Dim result As New GartaNiaDictionary(Of Model.TemplateArchiveFolder.FolderTypes, Model.TemplateArchiveFolder)

    Dim dr As TemplateArchiveFolder_LoadFolders = Nothing
    Try
      dr = New TemplateArchiveFolder_LoadFolders(TemplateArchiveFolder_LoadFolders_DR())

      Do While dr.Read()
        Dim templateArchive As New Model.TemplateArchiveFolder(DatabaseProvider)

        templateArchive.FolderType = dr.FolderType
        templateArchive.TemplateCount = dr.Count

        result.Add(dr.FolderType, templateArchive)
      Loop
    Finally
      If Not dr Is Nothing Then
        dr.Close()
      End If
    End Try
    Return result
  End Function

#End Region


#Region "STORED PROCEDURE TemplateArchiveFolder_LoadFolders"

  ''' <summary>
  ''' The user id is sent as NVarChar(30). Open is inside the Try, so a failed Open or ExecuteReader
  ''' disposes the connection before rethrowing; on success the returned reader closes the
  ''' connection when it is closed.
  ''' </summary>
  Private Function TemplateArchiveFolder_LoadFolders_DR() As SqlClient.SqlDataReader
    Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlClient.SqlCommand("TemplateArchiveFolder_LoadFolders", cn)

    cm.Parameters.Add("@UserId", SqlDbType.NVarChar, 30).Value = DatabaseProvider.UserId
    cm.CommandType = CommandType.StoredProcedure
    Try
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    Catch
      cn.Dispose()
      Throw
    End Try
  End Function

  Private Class TemplateArchiveFolder_LoadFolders
    Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

    ''' <summary>
    ''' Column ordinals for Count and FolderType, filled by GetOrdinal and read by the properties
    ''' below.
    ''' </summary>
    Private _Count As Int32 'Int32
    Private _FolderType As Int32 'Int32

    Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
      MyBase.New(dataReader)
    End Sub


    Protected Overrides Sub GetOrdinal()
      _Count = GartaNiaDB.SQLDataReader.GetOrdinal("Count")
      _FolderType = GartaNiaDB.SQLDataReader.GetOrdinal("FolderType")
    End Sub

    Public ReadOnly Property Count() As Int32
      Get
        Return GartaNiaDB.GetInteger(_Count)
      End Get
    End Property

    Public ReadOnly Property FolderType() As Int32
      Get
        Return GartaNiaDB.GetInteger(_FolderType)
      End Get
    End Property

  End Class
#End Region

End Class
End Namespace
