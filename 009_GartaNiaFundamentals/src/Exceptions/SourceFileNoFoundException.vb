' Exception carrying the name of a missing source file and turning it into user text through the
' @General_DocumentXNotAvailable label. The FileName getter replaces Nothing with an empty string,
' so GetNiceExceptionMessage never hands Nothing to the label lookup.
Namespace Exceptions
Public Class SourceFileNoFoundException
	Inherits Exception


#Region "Properties"

	Private _FileName As String
	Public Property FileName() As String
		Get
			If _FileName Is Nothing Then _FileName = String.Empty
			Return _FileName
		End Get
		Set(ByVal value As String)
			_FileName = value
		End Set
	End Property

#End Region

	Public Sub New(ByVal message As String, ByVal fileName As String)
		MyBase.New(message)
		Me.FileName = fileName
	End Sub

	''' <summary>
	''' Fejlen formidles pænt
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetNiceExceptionMessage() As String
		Return Fundamentals.Label.GetLabel("@General_DocumentXNotAvailable", Me.FileName)
	End Function

End Class
End Namespace
