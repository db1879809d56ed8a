' Loads the whole list of exclusion entries through the OutlookExclusion_LoadAll stored procedure.
' LoadAll gets a connection-owning reader from OutlookExclusionLoadAll_DR and wraps it in the
' nested OutlookExclusionLoad_All class. It turns each row into a model object via FillProperties
' and closes the wrapper in Finally.
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database
Public Class OutlookExclusion
  Inherits GartaNia.Fundamentals.Model.Providers.OutlookExclusion

  Public Sub New(provider As Provider)
    MyBase.New(provider)
  End Sub

  Private ReadOnly Property DatabaseProvider() As Provider
    Get
      Return CType(Me.Provider, Provider)
    End Get
  End Property

  ''' <summary>
  ''' Returns an empty list, not Nothing, when the procedure yields no rows; otherwise it returns
  ''' one item per row in the order the reader gives them.
  ''' </summary>
  Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Outlook.OutlookExclusion)
    Dim result As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Outlook.OutlookExclusion)
    Dim sqlDataReader As OutlookExclusionLoad_All = Nothing

    Try
      sqlDataReader = New OutlookExclusionLoad_All(OutlookExclusionLoadAll_DR())
      While sqlDataReader.Read
        Dim item As GartaNia.Fundamentals.Model.Outlook.OutlookExclusion = GartaNia.Fundamentals.Model.Outlook.OutlookExclusion.Create(DatabaseProvider)
        FillProperties(item, sqlDataReader)
        result.Add(item)
      End While
    Finally
      If sqlDataReader IsNot Nothing Then
        sqlDataReader.Close()
      End If
    End Try

    Return result
  End Function

  Private Sub FillProperties(objectData As GartaNia.Fundamentals.Model.Outlook.OutlookExclusion, dr As OutlookExclusionLoad_All)
    objectData.OutlookExclusionId = dr.OutlookExclusionId
    objectData.Pattern = dr.Pattern
  End Sub

  ''' <summary>
  ''' Open sits inside the Try, so a failed open or a failed execute both dispose the connection
  ''' before rethrowing; on success the reader owns the connection through
  ''' CommandBehavior.CloseConnection.
  ''' </summary>
  Private Function OutlookExclusionLoadAll_DR() As SqlClient.SqlDataReader
    Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlClient.SqlCommand("OutlookExclusion_LoadAll", cn)
    cm.CommandType = CommandType.StoredProcedure

    Try
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    Catch
      cn.Dispose()
      Throw
    End Try
  End Function

  Private Class OutlookExclusionLoad_All
    Inherits Provider.StoredProcedureWrapperBase

    Public Sub New(dataReader As SqlClient.SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    Private _OutlookExclusionId As Integer
    ''' <summary>
    ''' Holds the Pattern column's ordinal, so it is Integer while the Pattern property returns
    ''' text.
    ''' </summary>
    Private _Pattern As Integer


    ''' <summary>
    ''' Stores both ordinals so the getters read by index; a missing column name makes GetOrdinal
    ''' throw.
    ''' </summary>
    Protected Overrides Sub GetOrdinal()
      _OutlookExclusionId = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookExclusionId")
      _Pattern = GartaNiaDB.SQLDataReader.GetOrdinal("Pattern")
    End Sub

    Public ReadOnly Property OutlookExclusionId As Integer
      Get
        Return GartaNiaDB.GetInteger(_OutlookExclusionId)
      End Get
    End Property

    Public ReadOnly Property Pattern As String
      Get
        Return GartaNiaDB.GetString(_Pattern)
      End Get
    End Property

  End Class

End Class
End Namespace
