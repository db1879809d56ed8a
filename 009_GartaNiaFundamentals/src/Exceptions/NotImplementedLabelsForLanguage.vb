' Nested in the partial Label class, this exception stores a language as an integer and appends
' its readable name to Message: text "Missing" with undefined language 7 reads "Missing - Unknown
' (7)", and with no text the name stands alone.
Namespace Exceptions
Partial Public Class Label
	Public Class NotImplementedLabelsForLanguage
		Inherits Exception

#Region "Properties"
		Public Overrides ReadOnly Property Message As String
			Get
				Dim toReturn As String
				If String.IsNullOrEmpty(MyBase.Message) = False Then
					toReturn = MyBase.Message + " - " + LanguageName
				Else
					toReturn = LanguageName
				End If
				Return toReturn
			End Get
		End Property


		Private _LanguageInt As Integer = -1
		Public ReadOnly Property LanguageInt() As Integer
			Get
				Return _LanguageInt
			End Get
		End Property

		''' <summary>
		''' A defined Enums.Languages value prints its enum name; otherwise -1, the field default,
		''' reads Not initialized and any other n reads Unknown (n).
		''' </summary>
		Private ReadOnly Property LanguageName() As String
			Get
				Dim toReturn As String
				If [Enum].IsDefined(GetType(Enums.Languages), LanguageInt) = True Then
					toReturn = CType(LanguageInt, Enums.Languages).ToString
				Else
					If LanguageInt = -1 Then
						toReturn = "Not initialized"
					ElseIf LanguageInt = 0 Then
						toReturn = "Unknown (0)"
					Else
						toReturn = "Unknown (" + LanguageInt.ToString() + ")"
					End If
				End If
				Return toReturn
			End Get
		End Property


#End Region

		Public Sub New(ByVal message As String, ByVal languageInt As Integer)
			MyBase.New(message)
			_LanguageInt = languageInt
		End Sub


	End Class
End Class
End Namespace
