Imports GartaNia.Fundamentals.Model.LicenseManager.Reporting

Namespace Model.LicenseManager.Reporting
	''' <summary>
	''' Represents a report version
	''' </summary>
	Public Class ReportVersion
		Inherits GartaNiaObject

#Region "Fields"
		''' <summary>
		''' One row linking a report to a version. ReportVersionId identifies the link itself.
		''' </summary>
		Private _ReportVersionId As Integer
		Private _VersionId As Integer
		Private _ReportId As Integer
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
		Public Shared Function Create(provider As Provider) As ReportVersion
			' The constructor is Friend, so code outside the assembly obtains instances only
			' through this method.
			CheckProvider(provider, "Create")
			Return New ReportVersion(provider)
		End Function
#End Region

#Region "Get; Set; properties"

		''' <summary>
		''' The unique identifier for this object
		''' </summary>
    Public Property ReportVersionId As Integer
			Get
				Return _ReportVersionId
			End Get
			Set(value As Integer)
				_ReportVersionId = value
			End Set
		End Property

    ''' <summary>
    ''' The version id
    ''' </summary>
    Public Property VersionId As Integer
			Get
				Return _VersionId
			End Get
			Set(value As Integer)
				_VersionId = value
			End Set
		End Property
    ''' <summary>
    ''' The id of the Report
    ''' </summary>
    Public Property ReportId As Integer
			Get
				Return _ReportId
			End Get
			Set(value As Integer)
				_ReportId = value
			End Set
		End Property

#End Region

#Region "Public Shared functions"
    ''' <summary>
    ''' Load ReportVersions for the specified report id
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <param name="reportId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LoadByReportId(provider As Provider, reportId As Integer) As GartaNiaObjectList(Of ReportVersion)
			' Throws ArgumentNullException for a Nothing provider before the provider's
			' ReportVersion accessor is used.
			CheckProvider(provider, "LoadByReportId")

			Return provider.ReportVersion.LoadByReportId(reportId)
		End Function

#End Region

#Region "Internal helper functions"
    ''' <summary>
    ''' Helper method for simple provider check
    ''' </summary>
    ''' <param name="provider"></param>
    Private Shared Sub CheckProvider(provider As Provider, nameOfMethod As String)
      ' This text becomes the exception's ParamName, for example "provider is empty in Create".
      If provider Is Nothing Then Throw New ArgumentNullException("provider is empty in " + nameOfMethod)
    End Sub


#End Region

  End Class
End Namespace
