Namespace Model.MicrosoftOfficeProperty
	''' <summary>
	''' A property whose display name comes from a fixed label key per StandardPropertyType instead
	''' of a stored name.
	''' </summary>
	Public Class StandardProperty
		Inherits [Property]

		Public Sub New(provider As Provider)
			MyBase.New(provider)
			' The base class constructor takes care of checking that the 
			' provider is not nothing

			Me.Type = PropertyType.StandardProperty
		End Sub

		''' <summary>
		''' There is no cached data to clear.
		''' </summary>
		Public Overrides Sub Reload()
			' Nothing to do
		End Sub

		Private _StandardPropertyType As StandardPropertyType
		''' <summary>
		''' The type of this standard property
		''' </summary>
		Public Property StandardPropertyType As StandardPropertyType
			Get
				Return _StandardPropertyType
			End Get
			Set(value As StandardPropertyType)
				_StandardPropertyType = value
			End Set
		End Property

		''' <summary>
		''' The label used for displaying this type of standard property
		''' </summary>
		Public ReadOnly Property DisplayNameLabel() As String
			Get
				' Each case returns a label key, not display text. PropertyName resolves the key
				' for the session's language. A type not listed returns Nothing.
				Select Case _StandardPropertyType
					Case StandardPropertyType.Author
						Return "@Property_Author"
					Case StandardPropertyType.Category
						Return "@Property_Category"
					Case StandardPropertyType.Comments
						Return "@Property_Comments"
					Case StandardPropertyType.Company
						Return "@Property_Company"
					Case StandardPropertyType.Keywords
						Return "@Property_Keywords"
					Case StandardPropertyType.Manager
						Return "@Property_Manager"
					Case StandardPropertyType.Subject
						Return "@Property_Subject"
					Case StandardPropertyType.Title
						Return "@Property_Title"
					Case StandardPropertyType.Status
						Return "@Property_Status"
				End Select

			End Get
		End Property

		''' <summary>
		''' Gets the name which the standard property end-user will see, based on the current language connected to the session of the client computer
		''' </summary>
		Public Overrides ReadOnly Property PropertyName As String
			Get
				Return GartaNia.Fundamentals.Label.GetLabel(DisplayNameLabel)
			End Get
		End Property

		Public Shared Function Create(provider As Provider, propertyProfile As PropertyProfile) As StandardProperty

			If provider Is Nothing Then Throw New ArgumentNullException("provider")

			Dim standardProperty As New StandardProperty(provider)

			With standardProperty
				' Only the profile id is copied. propertyProfile is dereferenced without a check,
				' so it must not be Nothing.
				.PropertyProfileId = propertyProfile.PropertyProfileId

			End With

			Return standardProperty

		End Function

	End Class

End Namespace
