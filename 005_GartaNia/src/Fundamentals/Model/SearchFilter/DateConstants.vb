Namespace Fundamentals.Model.SearchFilter

	<Obsolete("Use Model.CustomTimePeriod. This Enum is only for backward compatibility")>
	Public Enum DateConstants
		_Default = -1 ' another name of Unknown
		Unknown = -1
		None = -1 ' another name of Unknown
		''' <summary>
		''' The default value is Today, not Unknown; following members count 1 to 16.
		''' </summary>
		Today = 0
		Yestersday
		ThisWeek
		ThisMonth
		ThisYear
		LastWeek
		LastMonth
		LastYear
		Tomorrow
		Last7Days
		Next7Days
		Last14Days
		Next14Days
		Last30Days
		Next30Days
		Last365Days
		Next365Days
		' Further members that callers use, numbered after the last value in order of first use.
	End Enum

End Namespace
