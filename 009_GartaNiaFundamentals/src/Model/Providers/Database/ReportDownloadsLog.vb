' Reads a page of download log entries for a report and customer from the
' ReportDownloadLog_LoadLog stored procedure. LoadReportDownloadsLog passes the report, customer
' and paging values to LoadReportDownloadsLog_DR and wraps the returned reader in
' ReportDownloadLog_LoadLog. It then copies every row into a Reporting.ReportDownloadsLog through
' FillProperties. The reader is opened with CommandBehavior.CloseConnection, so closing the
' wrapper in the Finally block is what frees the connection.
Namespace Model.Providers.Database

  Public Class ReportDownloadsLog
    Inherits Providers.ReportDownloadsLog

    Private ReadOnly Property DatabaseProvider() As Model.Providers.Database.Provider
      Get
        Return CType(Provider, Model.Providers.Database.Provider)
      End Get
    End Property

    Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' itemsPerPage, pageIndex and referenceRecordId are sent to the procedure unchanged. How they
    ''' select the page is decided by the procedure, not here, and a page past the end gives an
    ''' empty list.
    ''' </summary>
    Public Overrides Function LoadReportDownloadsLog(reportId As Integer, customerId As Integer, itemsPerPage As Integer, pageIndex As Integer, referenceRecordId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.ReportDownloadsLog)
      Dim returnObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.ReportDownloadsLog)
      ' Stays Nothing if the reader cannot be obtained, so the Finally block only closes a wrapper
      ' that was actually built.
      Dim dr As ReportDownloadLog_LoadLog

      Try
        dr = New ReportDownloadLog_LoadLog(LoadReportDownloadsLog_DR(reportId, customerId, itemsPerPage, pageIndex, referenceRecordId))

        While dr.Read
          Dim objectData As New GartaNia.Fundamentals.Model.LicenseManager.Reporting.ReportDownloadsLog(DatabaseProvider)
          FillProperties(objectData, dr)
          If objectData IsNot Nothing Then
            returnObjectList.Add(objectData)
          End If
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return returnObjectList
    End Function

    ''' <summary>
    ''' Must be called only after Read returned True, because every getter reads the current row.
    ''' Downloaded is copied as a Date read with GetDateTime, while the other four values are
    ''' integers.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.LicenseManager.Reporting.ReportDownloadsLog, dr As ReportDownloadLog_LoadLog)
      ObjectData.LogEntryId = dr.LogEntryId
      ObjectData.ReportId = dr.ReportId
      ObjectData.CustomerId = dr.CustomerId
      ObjectData.Downloaded = dr.Downloaded
      ObjectData.RecordsCount = dr.RecordsCount
    End Sub

    Private Function LoadReportDownloadsLog_DR(reportId As Integer, customerId As Integer, itemsPerPage As Integer, pageIndex As Integer, ByRef referenceLogEntryId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("ReportDownloadLog_LoadLog", sqlConnection)

      sqlCommand.Parameters.Add("@ReportId", SqlDbType.Int).Value = reportId
      sqlCommand.Parameters.Add("@CustomerId", SqlDbType.Int).Value = customerId
      sqlCommand.Parameters.Add("@ItemsPerPage", SqlDbType.Int).Value = itemsPerPage
      sqlCommand.Parameters.Add("@PageIndex", SqlDbType.Int).Value = pageIndex
      sqlCommand.Parameters.Add("@ReferenceRecordId", SqlDbType.Int).Value = referenceLogEntryId

      sqlCommand.CommandType = CommandType.StoredProcedure
      ' Open runs before the Try, so the Catch below covers only a failure in ExecuteReader.
      sqlConnection.Open()

      Try
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        sqlConnection.Close()
        Throw
      End Try
    End Function

    Private Class ReportDownloadLog_LoadLog
      Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Caches ordinals by column name. The result set must contain all five names, or GetOrdinal
      ''' throws IndexOutOfRangeException.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _LogEntryId = SQLDataReader.GetOrdinal("LogEntryId")
        _ReportId = SQLDataReader.GetOrdinal("ReportId")
        _CustomerId = SQLDataReader.GetOrdinal("CustomerId")
        _Downloaded = SQLDataReader.GetOrdinal("Downloaded")
        _RecordsCount = SQLDataReader.GetOrdinal("RecordsCount")
      End Sub

      Private _LogEntryId As Integer
      Private _ReportId As Integer
      Private _CustomerId As Integer
      ''' <summary>
      ''' Like its neighbours, this holds a column ordinal, hence Integer, even though the
      ''' Downloaded property returns a Date.
      ''' </summary>
      Private _Downloaded As Integer
      Private _RecordsCount As Integer

      '$GetProperties
      Public ReadOnly Property LogEntryId() As Integer
        Get
          Return GetInteger(_LogEntryId)
        End Get
      End Property
      Public ReadOnly Property ReportId() As Integer
        Get
          Return GetInteger(_ReportId)
        End Get
      End Property
      Public ReadOnly Property CustomerId() As Integer
        Get
          Return GetInteger(_CustomerId)
        End Get
      End Property
      Public ReadOnly Property Downloaded() As Date
        Get
          Return GetDateTime(_Downloaded)
        End Get
      End Property
      Public ReadOnly Property RecordsCount() As Integer
        Get
          Return GetInteger(_RecordsCount)
        End Get
      End Property
    End Class
  End Class
End Namespace
