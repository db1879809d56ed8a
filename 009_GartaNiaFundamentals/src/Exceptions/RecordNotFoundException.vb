' Message-only exception nested in the partial General class.
Namespace Exceptions
Partial Public Class General
	Public Class RecordNotFoundException
		Inherits Exception


		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub
	End Class
End Class
End Namespace
