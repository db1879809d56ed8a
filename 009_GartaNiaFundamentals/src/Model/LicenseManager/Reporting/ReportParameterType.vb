' Parameter kinds run from User 0 to ExternalDataSource 9. Simple value types run from None 0 to
' String 5.
Namespace Model.LicenseManager.Reporting
Public Enum ReportParameterType
	User = 0
	Contact = 1
	Group = 2
	Location = 3
	SimpleType = 4
	DataSource = 5
	ObjectId = 6
	CurrentUserId = 7
	CurrentUserName = 8
	ExternalDataSource = 9
End Enum

Public Enum SimpleReportParameterType
	None = 0
	[Boolean] = 1
	[DateTime] = 2
	[Integer] = 3
	Float = 4
	[String] = 5
End Enum
End Namespace
