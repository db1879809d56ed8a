' Runs the dtSearch_IndexPrioritize stored procedure for one record, identified by its record id
' and table id; IndexPrioritize only forwards to IndexPrioritize_DR.
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database

Public Class dtSearchHelper
  Inherits GartaNia.Fundamentals.Model.Providers.dtSearchHelper

  Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.Database.Provider)
    MyBase.New(provider)
  End Sub

  Private ReadOnly Property DatabaseProvider As GartaNia.Fundamentals.Model.Providers.Database.Provider
    Get
      Return Provider
    End Get
  End Property

#Region "PUBLIC METHODS"

  Public Overrides Sub IndexPrioritize(ByVal recordId As Integer, ByVal tableId As Enums.TableId)
    IndexPrioritize_DR(recordId, tableId)
  End Sub

#End Region

#Region "STORED PROCEDURE dtSearchHelper_IndexPrioritize"

  ''' <summary>
  ''' Opens a new connection, runs the procedure without reading any result, and closes the
  ''' connection in Finally even on failure. The enum tableId is assigned as the parameter value
  ''' directly.
  ''' </summary>
  Private Sub IndexPrioritize_DR(ByVal recordId As Integer, ByVal tableId As Enums.TableId)
    Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Try
      Dim cm As New SqlClient.SqlCommand("dtSearch_IndexPrioritize", cn)
      cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
      cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()

      cm.ExecuteNonQuery()
    Finally
      cn.Close()
    End Try
  End Sub

#End Region

End Class
End Namespace
