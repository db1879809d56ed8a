' Reads and writes the type relations of a report through stored procedures. LoadByReportId opens
' a reader from ReportTypeRelation_LoadByReportId through LoadByReportId_DR, wraps it in
' LoadByReportIdDR and maps each row with FillProperties. The reader closes its own connection
' when the wrapper is closed. Save sends a report's whole set of type ids to
' ReportTypeRelation_Save in one call, as a single semicolon-joined string together with the table
' id.
Imports GartaNia.Fundamentals.Model.Providers.Database.SQLWrapper


Namespace Model.Providers.Database
  Public Class ReportTypeRelation
    Inherits Providers.ReportTypeRelation

    Private ReadOnly Property DatabaseProvider() As Model.Providers.Database.Provider
      Get
        Return CType(Provider, Model.Providers.Database.Provider)
      End Get
    End Property

    Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Sub Delete(reportTypeRelationId As Integer)

    End Sub

    Public Overrides Function LoadByReportId(reportId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.ReportTypeRelation)
      Dim returnObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.ReportTypeRelation)
      ' Stays Nothing if LoadByReportId_DR throws, so the Finally block then has nothing to close.
      Dim dr As LoadByReportIdDR

      Try
        dr = New LoadByReportIdDR(LoadByReportId_DR(reportId))

        While dr.Read
          Dim objectData As New GartaNia.Fundamentals.Model.LicenseManager.Reporting.ReportTypeRelation(DatabaseProvider)
          FillProperties(objectData, dr)
          returnObjectList.Add(objectData)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return returnObjectList
    End Function

    ''' <summary>
    ''' Makes one call for the whole list rather than one per relation. How existing rows for the
    ''' report are treated is left to ReportTypeRelation_Save.
    ''' </summary>
    Public Overrides Sub Save(reportId As Integer, tableId As Enums.TableId, reportTypeRelations As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.ReportTypeRelation))
      Dim typeIdList As New List(Of String)

      ' For example, TypeIds 3, 7 and 12 become the parameter value 3;7;12. An empty list sends a
      ' string with no ids in it.
      For Each relation In reportTypeRelations
        typeIdList.Add(relation.TypeId.ToString)
      Next

      Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("ReportTypeRelation_Save", sqlConnection)

      Try
        sqlCommand.Parameters.Add("@ReportId", SqlDbType.Int).Value = reportId
        ' NVarChar without a size lets SqlClient size the parameter from the joined string, so a
        ' long list is not cut to a fixed width here.
        sqlCommand.Parameters.Add("@TypeIds", SqlDbType.NVarChar).Value = String.Join(";", typeIdList.ToArray)
        sqlCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlConnection.Open()
        sqlCommand.ExecuteNonQuery()
      Finally
        ' Closing in Finally frees the connection whether Open or ExecuteNonQuery succeeded or
        ' failed. A failure still propagates to the caller.
        sqlConnection.Close()
      End Try
    End Sub

    Private Sub FillProperties(ByVal objectData As Model.LicenseManager.Reporting.ReportTypeRelation, dr As LoadByReportIdDR)
      objectData.ReportId = dr.ReportId
      objectData.TypeId = dr.TypeId
      ' CType to the enum does not check the value. A TableId that the enum does not define
      ' becomes an unnamed Enums.TableId value instead of raising an error.
      objectData.TableId = CType(dr.TableId, Enums.TableId)
    End Sub

    Private Function LoadByReportId_DR(reportId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("ReportTypeRelation_LoadByReportId", sqlConnection)

      sqlCommand.Parameters.Add("@ReportId", SqlDbType.Int).Value = reportId
      sqlCommand.CommandType = CommandType.StoredProcedure
      sqlConnection.Open()

      Try
        ' CloseConnection hands the connection to the reader, so closing the LoadByReportIdDR
        ' wrapper in LoadByReportId is what releases it.
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        sqlConnection.Close()
        Throw
      End Try
    End Function

    Private Class LoadByReportIdDR
      Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Caches each column's ordinal by name. ReportId, TypeId and TableId must all be present in
      ''' the result, or GetOrdinal throws IndexOutOfRangeException.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _ReportId = SQLDataReader.GetOrdinal("ReportId")
        _TypeId = SQLDataReader.GetOrdinal("TypeId")
        _TableId = SQLDataReader.GetOrdinal("TableId")
      End Sub

      Private _ReportId As Integer
      Private _TypeId As Integer
      Private _TableId As Integer
      '$GetProperties
      Public ReadOnly Property ReportId() As Integer
        Get
          Return GetInteger(_ReportId)
        End Get
      End Property
      Public ReadOnly Property TypeId() As Integer
        Get
          Return GetInteger(_TypeId)
        End Get
      End Property
      Public ReadOnly Property TableId() As Integer
        Get
          Return GetInteger(_TableId)
        End Get
      End Property

    End Class
  End Class
End Namespace
