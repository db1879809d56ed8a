' Message-only exception nested in the partial Sequence class.
Namespace Exceptions
Partial Public Class Sequence
	Public Class SequenceRelationNotSet
		Inherits Exception

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub
	End Class
End Class
End Namespace
