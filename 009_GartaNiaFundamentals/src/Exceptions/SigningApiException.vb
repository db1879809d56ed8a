Imports System.Text

Namespace Exceptions
''' <summary>
''' Signing API failure. ErrorType is not stored; it is worked out from ErrorCodeType and Message
''' each time it is read.
''' </summary>
Public Class SigningApiException
	Inherits Exception

#Region "Properties"
	Public ReadOnly Property ErrorType() As Model.Signing.SigningApiErrorType
		Get
			Dim errorTypeToReturn As Model.Signing.SigningApiErrorType = Model.Signing.SigningApiErrorType.UnknownError
			' Message is only parsed while ErrorCodeType is still 999, the default unless a
			' constructor sets it. Any other code gives UnknownError.
			If Me.ErrorCodeType = SigningEnums.ErrorCodeType.UnknownException _
			AndAlso String.IsNullOrEmpty(Me.Message) = False Then

				' Checks run in order and the first match wins. A message with both a socket error
				' and "(401)" counts as no connection.
				If Message.Contains("System.Net.Sockets.SocketException") = True Then
					errorTypeToReturn = Model.Signing.SigningApiErrorType.NoInternet_ConnectionFailure
				ElseIf Message.Contains("remote name could not be resolved") = True Then
					errorTypeToReturn = Model.Signing.SigningApiErrorType.NoInternet_ConnectionFailure
				ElseIf Message.Contains("(400)") Then
					errorTypeToReturn = Model.Signing.SigningApiErrorType.BadRequest_400
				ElseIf Message.Contains("(401)") Then
					errorTypeToReturn = Model.Signing.SigningApiErrorType.Unauthorized_401
				ElseIf Message.Contains("(404)") Then
					errorTypeToReturn = Model.Signing.SigningApiErrorType.NotFound_404
				ElseIf Message.Contains("(409)") Then
					errorTypeToReturn = Model.Signing.SigningApiErrorType.Conflict_409
				End If
			End If
			Return errorTypeToReturn
		End Get
	End Property

	Private _ErrorCodeType As SigningEnums.ErrorCodeType = SigningEnums.ErrorCodeType.UnknownException
	Public Property ErrorCodeType() As SigningEnums.ErrorCodeType
		Get
			Return _ErrorCodeType
		End Get
		Set(ByVal value As SigningEnums.ErrorCodeType)
			_ErrorCodeType = value
		End Set
	End Property

	Private _EnvelopeStatus As SigningEnums.EnvelopeStatus = SigningEnums.EnvelopeStatus.Unknown
	Public Property EnvelopeStatus() As SigningEnums.EnvelopeStatus
		Get
			Return _EnvelopeStatus
		End Get
		Set(ByVal value As SigningEnums.EnvelopeStatus)
			_EnvelopeStatus = value
		End Set
	End Property

	Private _EnvelopeSubStatus As SigningEnums.EnvelopeSubStatus = SigningEnums.EnvelopeSubStatus.Unknown
	Public Property EnvelopeSubStatus() As SigningEnums.EnvelopeSubStatus
		Get
			Return _EnvelopeSubStatus
		End Get
		Set(ByVal value As SigningEnums.EnvelopeSubStatus)
			_EnvelopeSubStatus = value
		End Set
	End Property

	''' <summary>Dette felt kan udvides i tilfælde af at finde nye fejltekster, der også aktiveres kalder 
	'''	flere funktioner f.eks.</summary>
	Public ReadOnly Property GetExtendedInfo() As String
		Get
			' Formatting errors are swallowed, so this always returns a string, possibly with
			' fewer lines.
			Dim toReturn As New StringBuilder
			Try
				' Each line gives name and number. A value with no enum member prints the number
				' twice, e.g. "ErrorCodeType: 999 (999)".
				toReturn.AppendLine(("ErrorType: " + String.Format("{0} ({1})", Me.ErrorType.ToString, CInt(Me.ErrorType).ToString)))
				toReturn.AppendLine(("ErrorCodeType: " + String.Format("{0} ({1})", Me.ErrorCodeType.ToString, CInt(Me.ErrorCodeType).ToString)))
				If String.IsNullOrEmpty(Me.Message) = False Then
					toReturn.AppendLine(("Message: " + String.Format("{0}", Me.Message)))
				End If
			Catch ex As Exception

			End Try
			Return toReturn.ToString
		End Get
	End Property

#End Region

	'Obsolte lavede denne fordi den indeholder kun message - resten findes kun spredt hed og der
	'så de bliver tabt!!
	'Ved at lave denne kan den igennem nice exception langs bottom måde vise alle relevante data.

	Public Sub New(ByVal message As String)
		MyBase.New(message)
		'Obsolte lavede denne fordi den indeholder kun message - resten findes kun spredt hed og der
		'så de bliver tabt!!
		'Ved at lave denne kan den igennem nice exception langs bottom måde vise alle relevante data.
	End Sub

	<System.Obsolete("This constructor is obsolete")> _
	Public Sub New(ByVal message As String, ByVal innerException As Exception)
		MyBase.New(message, innerException)
		'<Obsolete> den her skulle nok ikke længere bruges
	End Sub

	Public Sub New(ByVal message As String, ByVal innerException As Exception, ByVal errorCodeType As SigningEnums.ErrorCodeType)
		MyBase.New(message, innerException)
		Me.ErrorCodeType = errorCodeType
	End Sub

	''' <summary>
	''' Only this overload sets the envelope statuses. Every other constructor leaves them at -1.
	''' </summary>
	Public Sub New(ByVal message As String, ByVal errorCodeType As SigningEnums.ErrorCodeType, ByVal envelopeStatus As SigningEnums.EnvelopeStatus, ByVal envelopeSubStatus As SigningEnums.EnvelopeSubStatus)
		MyBase.New(message)
		Me.ErrorCodeType = errorCodeType
		Me.EnvelopeStatus = envelopeStatus
		Me.EnvelopeSubStatus = envelopeSubStatus
	End Sub

	Public Sub New(ByVal message As String, ByVal errorCodeType As SigningEnums.ErrorCodeType)
		MyBase.New(message)
		Me.ErrorCodeType = errorCodeType
	End Sub
End Class
End Namespace
