Namespace Exceptions
''' <summary>
''' Raised when an upload is too large. The two lengths decide which message GetNiceExcptionMessage
''' builds, and zero means the length is unknown.
''' </summary>
Public Class RequestMaxLengthExceedException
	Inherits Exception

#Region "Properties"
	Private _ActualRequestLength As Long
	Public Property ActualRequestLength() As Long
		Get
			Return _ActualRequestLength
		End Get
		Set(ByVal value As Long)
			_ActualRequestLength = value
		End Set
	End Property

	Private _DocumentLength As Long = 0
	Public Property DocumentLength() As Long
		Get
			Return _DocumentLength
		End Get
		Set(ByVal value As Long)
			_DocumentLength = value
		End Set
	End Property

#End Region

	Public Sub New(ByVal message As String, ByVal actualRequestLength As Long)
		MyBase.New(message)
		Me.ActualRequestLength = actualRequestLength
	End Sub
	Public Sub New(ByVal message As String, ByVal actualRequestLength As Long, ByVal documentLength As Long)
		MyBase.New(message)
		Me.ActualRequestLength = actualRequestLength
		Me.DocumentLength = documentLength
	End Sub

	''' <summary>
	''' Får den nice exception i forhold til hvad for en slags info man har om fejlen.
	''' Der findes 3 tilstande : Jeg kender kun størrelsen på den samlede bundle der skulle uploades. Jeg
	''' kender det samlede uploadede bundle plus størrelse på dokumentet. Jeg ingenting, altså infomationer om
	''' selve exceptionen
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetNiceExcptionMessage(ByVal documentTitle As String) As String
		Dim toReturn As String
		If String.IsNullOrEmpty(documentTitle) = True Then
            ' Without a title, the untitled overload is used. Both overloads must keep the same
            ' three cases, or messages will differ with and without a title.
            toReturn = Me.GetNiceExcptionMessage()
		Else
			' The limit shown is this fixed literal, not a value from the request. It is repeated
			' in the untitled overload and must be changed in both places.
			Dim maxSize As String = Functions.String.FileSizeToString(104857600.0)
			Dim documentSize As String = String.Empty
			'Jeg kender kun densamlede bundle
			If Me.DocumentLength = 0 _
			AndAlso Me.ActualRequestLength = 0 Then
				' Neither length is known, so only the generic "cannot be created" text is given.
				toReturn = Fundamentals.Label.GetLabel("@General_DocumentXCannotBeCreated", documentTitle)
			Else
				' The document length wins over the request length when both are set. For example,
				' a 5 MB document in a 6 MB request reports 5 MB.
				If Me.DocumentLength > 0 Then
					Dim documentSize2 As String = Functions.String.FileSizeToString(Me.DocumentLength)
					toReturn = Fundamentals.Label.GetLabel("@General_DocumentXCannotBeImported", documentTitle, documentSize2, maxSize)
				Else
                    ' Only the request length is known, so the whole package size is reported
                    ' against the limit.
                    Dim packageSize As String = Functions.String.FileSizeToString(Me.ActualRequestLength)
                    toReturn = Fundamentals.Label.GetLabel("@General_PackageSize1", documentTitle, packageSize, maxSize)
                End If
			End If
		End If
		Return toReturn
	End Function

	''' <summary>
	''' Returnere en fejl uden at kende titel på dokumentet
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetNiceExcptionMessage() As String
        Dim maxSize As String = String.Empty
        maxSize = Functions.String.FileSizeToString(104857600.0)
        'Jeg kender kun de samlede dokumenter
        If Me.DocumentLength = 0 _
        AndAlso Me.ActualRequestLength = 0 Then
            Return Fundamentals.Label.GetLabel("@General_DocumentCannotBeCreated")
        Else
            ' Same order as the titled overload: document size first, then package size.
            If Me.DocumentLength > 0 Then
                Dim documentSize As String = Functions.String.FileSizeToString(Me.DocumentLength)
                Return Fundamentals.Label.GetLabel("@General_DocumentCannotBeImported", documentSize, maxSize)
            Else
                Dim packageSize As String = Functions.String.FileSizeToString(Me.ActualRequestLength)
                Return Fundamentals.Label.GetLabel("@General_ActualPackage2", packageSize, maxSize)
            End If
        End If
    End Function

End Class

End Namespace
