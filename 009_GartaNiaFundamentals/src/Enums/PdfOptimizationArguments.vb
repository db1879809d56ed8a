' PDF optimization options: OnlyCompression 1 and WithPageNumber 2; zero has no name.
Namespace Enums
Public Enum PdfOptimizationArguments
	OnlyCompression				=	1
	WithPageNumber				=	2
End Enum
End Namespace
