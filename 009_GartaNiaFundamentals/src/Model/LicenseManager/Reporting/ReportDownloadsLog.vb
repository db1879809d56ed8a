Imports GartaNia.Fundamentals.Model.LicenseManager
Imports GartaNia.Fundamentals.Model.LicenseManager.CustomerModule
Imports GartaNia.Fundamentals.Model.LicenseManager.Reporting
Imports GartaNia.Fundamentals.PseudoTuples

Namespace Model.LicenseManager.Reporting
	''' <summary>
	''' Represents a report download log entry
	''' </summary>
	Public Class ReportDownloadsLog
		Inherits GartaNiaObject

#Region "Constants"
		''' <summary>
		''' The three -1 constants are sentinels that switch off filtering by report, by customer or
		''' by page size.
		''' </summary>
		Public Const FILTER_ALL_REPORTS As Integer = -1
		Public Const FILTER_ALL_CUSTOMERS As Integer = -1
		Public Const FILTER_NOFILTER_BY_PAGESIZE As Integer = -1
    Public Const DEFAULT_ITEMSPERPAGE As Integer = 50
#End Region

#Region "Fields"
		Private _ReportId As Integer
		Private _CustomerId As Integer
		''' <summary>
		''' Stays DateTime.MinValue until assigned.
		''' </summary>
		Private _Downloaded As DateTime
		Private _LogEntryId As Integer
		Private _RecordsCount As Integer
#End Region

#Region "Constructors"
		''' <summary>
		''' Creates a new empty instance
		''' </summary>
		''' <param name="provider"></param>
		''' <remarks></remarks>
		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Dummy implementation
		''' </summary>
		''' <remarks></remarks>
		Public Overrides Sub Reload()
		End Sub

		''' <summary>
		''' Creates a new instance of this class
		''' </summary>
		''' <param name="provider"></param>
		''' <remarks></remarks>
		Public Shared Function Create(provider As Provider) As ReportDownloadsLog
			CheckProvider(provider, "Create")
			Return New ReportDownloadsLog(provider)
		End Function
#End Region

#Region "Get; Set; properties"
		''' <summary>
		''' The report id
		''' </summary>
		Public Property ReportId As Integer
			Get
				Return _ReportId
			End Get
			Set(value As Integer)
				_ReportId = value
			End Set
		End Property

    ''' <summary>
    ''' The customer id
    ''' </summary>
    Public Property CustomerId As Integer
			Get
				Return _CustomerId
			End Get
			Set(value As Integer)
				_CustomerId = value
			End Set
		End Property

    ''' <summary>
    ''' The datetime of downloading the report
    ''' </summary>
    Public Property Downloaded As DateTime
			Get
				Return _Downloaded
			End Get
			Set(value As DateTime)
				_Downloaded = value
			End Set
		End Property

    ''' <summary>
    ''' The ID of the entry
    ''' </summary>
    Public Property LogEntryId As Integer
			Get
				Return _LogEntryId
			End Get
			Set(value As Integer)
				_LogEntryId = value
			End Set
		End Property

    ''' <summary>
    ''' The number of records that the report has downloaded
    ''' </summary>
    Public Property RecordsCount As Integer
			Get
				Return _RecordsCount
			End Get
			Set(value As Integer)
				_RecordsCount = value
			End Set
		End Property
    
    ''' <summary>
    ''' The name of the report
    ''' </summary>
    Public Property ReportName As String
      Get
        ' Read from the report cache on every access, based on ReportId. An id not in the cache
        ' gives an empty string, not Nothing. The setter does nothing.
        Dim theReport As Report = Report.ReportInCacheByReportId(Provider, ReportId)
        If theReport IsNot Nothing Then
          Return theReport.ReportName
        Else
          Return String.Empty
        End If
      End Get
      Set(value As String)
      End Set
    End Property

    ''' <summary>
    ''' The description of the report
    ''' </summary>
    Public Property ReportDescription As String
      Get
        ' Same lookup as ReportName. It gives an empty string for an unknown ReportId.
        Dim theReport As Report = Report.ReportInCacheByReportId(Provider, ReportId)
        If theReport IsNot Nothing Then
          Return theReport.Description
        Else
          Return String.Empty
        End If
      End Get
      Set(value As String)
      End Set
    End Property
    ''' <summary>
    ''' The name of the customer
    ''' </summary>
    Public Property CustomerName As String
      Get
        ' Read from the customer cache using CustomerId. An unknown id gives an empty string.
        Dim theCustomer As Customer = Customer.CustomerInCacheByCustomerId(Provider, CustomerId)
        If theCustomer IsNot Nothing Then
          Return theCustomer.Name
        Else
          Return String.Empty
        End If
      End Get
      Set(value As String)
      End Set
    End Property
    ''' <summary>
    ''' Unlike ReportName, this returns Nothing when the report is not in the cache.
    ''' </summary>
    Public ReadOnly Property Report As Report
      Get
        Return Report.ReportInCacheByReportId(Provider, ReportId)
      End Get
    End Property
#End Region

#Region "Public Shared functions"
    ''' <summary>
    ''' Loads the log entries
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <param name="reportId">reportId of selected report; IntegerConstants.ReportDownloadsLog.FILTER_ALL_REPORTS or ALL_REPORTS if no filter should be applied by report id</param>
    ''' <param name="customerId">customerId of selected customer; IntegerConstants.ReportDownloadsLog.FILTER_ALL_CUSTOMERS or ALL_CUSTOMERS if no filter should be applied by customer id</param>
    ''' <param name="itemsPerPage">How many items are downloaded per page; FILTER_NOFILTER_BY_PAGESIZE or NO_FILTER_BY_PAGESIZE if no paging should be used</param>
    ''' <param name="pageIndex">If paging is used this needs to be the index of the page that is downloaded; 0 based</param>
    ''' <param name="referenceRecordId">Needed for the function that handles the paging with SQL Server 2005; in subsequent calls to the server is is the last logentryid of the previous page call</param>
    ''' <returns>List of ReportDownloadsLog</returns>
    ''' <remarks></remarks>
    Public Shared Function LoadReportDownloadsLog(provider As Provider, reportId As Integer, customerId As Integer, itemsPerPage As Integer, pageIndex As Integer, referenceRecordId As Integer) As GartaNiaObjectList(Of ReportDownloadsLog)
      ' Fails fast with ArgumentNullException before any filter value is used.
      CheckProvider(provider, "LoadReportDownloadsLog")

      ' No range checks are made here. The -1 sentinels, pageIndex and referenceRecordId reach the
      ' provider exactly as given.
      Return provider.ReportDownloadsLog.LoadReportDownloadsLog(reportId, customerId, itemsPerPage, pageIndex, referenceRecordId)
    End Function
#End Region

#Region "Internal helper functions"

    ''' <summary>
    ''' Helper method for simple provider check
    ''' </summary>
    ''' <param name="provider"></param>
    Private Shared Sub CheckProvider(provider As Provider, nameOfMethod As String)
      ' This text becomes the exception's ParamName, for example "provider is empty in
      ' LoadReportDownloadsLog".
      If provider Is Nothing Then Throw New ArgumentNullException("provider is empty in " + nameOfMethod)
    End Sub

#End Region

  End Class
End Namespace
