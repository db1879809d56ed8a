' Search result views: DetailedView 0, ListView 1, CustomView 2.
Namespace Model
Public Enum SearchResultViewType
	DetailedView
	ListView
	CustomView
End Enum
End Namespace
