' Holds one language's labels keyed by alias and turns aliases into display text. FromXml and
' ToXml load and save the language attribute plus one child element per Label. The default indexer
' does the lookups: it lower-cases the alias and returns a fresh Label when none is stored, so
' every GetLabel overload has an object to format. Arguments prefixed with @ are resolved through
' GetLabelIfIsLabel, and the /#empty#/ marker becomes an empty string.
Imports System.Text
Imports GartaNia.Fundamentals.Enums

Namespace Objects
''' <summary>
''' Contains Label objects
''' </summary>
Partial Public Class LabelHashTable
	Inherits DictionaryBase(Of String, Label)
	Implements ILabel

	Private _DebugGuidAndTimeCreate As String = String.Empty
	Private _Language As Languages

	''' <summary>
	''' Built lazily on first read from a new GUID plus the local time. Once it is set, including
	''' the Exception fallback, it is never rebuilt, so it identifies this instance in debug output.
	''' </summary>
	Private ReadOnly Property DebugGuidAndTimeCreate() As String
		Get
			Try
				If String.IsNullOrEmpty(_DebugGuidAndTimeCreate) Then
					Dim guidPart As String = Guid.NewGuid().ToString()
					Dim timePart As String = Date.Now.ToString("yyyyMMdd-HHmmss")
					_DebugGuidAndTimeCreate = String.Format("{0} - {1}", guidPart, timePart)
				End If
			Catch ex As Exception
				_DebugGuidAndTimeCreate = "Exception"
			End Try

			Return _DebugGuidAndTimeCreate
		End Get
	End Property

#Region "ILabel implementation"

	Public Property Language() As Languages
		Get
			Return _Language
		End Get
		Set(value As Languages)
			_Language = value
		End Set
	End Property

#End Region

	''' <summary>
	''' Used only by the XML constructor, which leaves Language at its default until FromXml reads
	''' the attribute.
	''' </summary>
	Private Sub New()
	End Sub

	Public Sub New(language As Languages)
		Me.Language = language
	End Sub

	Public Sub New(currentElement As System.Xml.XmlElement)
		Me.New()
		FromXml(currentElement)
	End Sub

	Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
		MyBase.FromXml(currentElement)

		' Language
		_Language = GetAttributeValueInteger(currentElement, "language")

		' Labels
		If currentElement.HasChildNodes Then
			' Every child node must be an element, since the loop variable's type forces a cast.
			' Each label is stored under its LabelAlias as given, without lower-casing.
			For Each labelElement As System.Xml.XmlElement In currentElement.ChildNodes
				Dim newLabel = New Label(labelElement)
				MyBase.Add(newLabel.LabelAlias, newLabel)
			Next
		End If
	End Sub

	Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
		Dim newElement = MyBase.ToXml(parentElement)

		' Language
		SetAttributeValue(newElement, "language", _Language)

		' Labels
		For Each currentLabel In Values
			currentLabel.ToXml(newElement)
		Next

		Return newElement
	End Function

	Default Public Overloads Property Item(LabelAlias As String) As Label
		Get
			' A * prefix bypasses the table: "*Hello" yields a new Label built from "Hello".
			' Otherwise the key is lower-cased, so "@General_Normal" finds "@general_normal". A
			' miss yields a new Label built from the alias.
			If LabelAlias.StartsWith("*") Then
				Return New Label(LabelAlias.Substring(1))
			ElseIf ContainsKey(LabelAlias.ToLower()) Then
				Return MyBase.Item(LabelAlias.ToLower())
			Else
				Return New Label(LabelAlias)
			End If
		End Get
		Set(value As Label)
			MyBase.Item(LabelAlias.ToLower()) = value
		End Set
	End Property

	Public Sub Add(ByRef LabelAlias As String, ByRef LabelText As String)
		' Validate
		If ContainsKey(LabelAlias) Then
			MyBase.Item(LabelAlias).Text = LabelText
		Else
			MyBase.Add(LabelAlias, New Label(LabelAlias, LabelText))
		End If
	End Sub

	''' <summary>
	''' Return label string for required Alias. Do not forget pass parameters to string (see Label.ToString method). By default parseParams is true. 
	''' </summary>
	''' <param name="Alias">Label alias</param>
	''' <param name="parseParams">If True returns parameters parsed in. Set False because labels for email are send to email server not parsed in.</param>
	''' <param name="args">List of parameter values</param>
	''' <returns></returns>
	Public Function GetLabel([Alias] As String, parseParams As Boolean, ParamArray args() As String) As String Implements ILabel.GetLabel
		' When parseParams is False, the args are formatted in as given, without @ resolution or
		' the /#empty#/ mapping. When it is True, the call goes to the two-argument overload.
		If Not parseParams Then
			Dim getLabelResult = Me([Alias])

			If Not getLabelResult Is Nothing Then
				If Not args Is Nothing AndAlso args.Length() > 0 Then
					Return getLabelResult.ToString(args)
				Else
					Return getLabelResult.ToString()
				End If
			End If

			Return [Alias]
		Else
			Return GetLabel([Alias], args)
		End If
	End Function

	Public Function GetLabel([Alias] As String, ParamArray args As String()) As String Implements ILabel.GetLabel
		' recursion - if args contain alias
		If Not args Is Nothing AndAlso args.Length() > 0 Then
			' Resolves each argument in place, so the caller's array changes too. For example, an
			' argument "@DNWE_Bold" is replaced by its label text before formatting.
			For index As Integer = 0 To args.Length() - 1
				args(index) = GetLabelIfIsLabel(args(index))
			Next
		End If

		Dim getLabelResult = Me([Alias])

		If Not getLabelResult Is Nothing Then
			If Not args Is Nothing AndAlso args.Length() > 0 Then
				Return GetLabelValidateResult(getLabelResult.ToString(args))
			Else
				Return GetLabelValidateResult(getLabelResult.ToString())
			End If
		End If

		Return [Alias]
	End Function

	Public Function GetLabel([Alias] As String) As String Implements ILabel.GetLabel
		Dim getLabelResult = Me([Alias])

		If (Not getLabelResult Is Nothing) Then
			Return GetLabelValidateResult(getLabelResult.ToString())
		End If

		Return [Alias]
	End Function

	Public Function GetLabelIfIsLabel([Alias] As String) As String Implements ILabel.GetLabelIfIsLabel
		If String.IsNullOrEmpty([Alias]) Then
			Return String.Empty
		ElseIf [Alias].StartsWith("@") Then
			Return GetLabel([Alias])
		Else
			' Text after the &NO_ALIAS_ marker passes through, so "&NO_ALIAS_Total" becomes
			' "Total". Any other string is returned unchanged.
			If Not [Alias].StartsWith("&NO_ALIAS_") Then
				Return [Alias]
			Else
				Return [Alias].Substring("&NO_ALIAS_".Length())
			End If
		End If
	End Function

	Public ReadOnly Property DebugGetString() As String
		Get
			Dim htmlSb As New System.Text.StringBuilder()
			' Any failure ends the report silently and returns the lines gathered so far.
			Try
				htmlSb.AppendLine(String.Format("Language: {0} ({1})", Language.ToString(), CInt(Language).ToString()))

				If (Not String.IsNullOrEmpty(DebugGuidAndTimeCreate)) Then
					htmlSb.AppendLine(String.Format("DebugGuidAndTimeCreate: {0}", DebugGuidAndTimeCreate))
				End If

				htmlSb.AppendLine(String.Format("Count items: {0}", Count.ToString()))

				htmlSb.AppendLine("Examples of text:")

				Dim labelAlias As String = "@General_HiddenSetting"
				Dim labelText = GetLabel(labelAlias)
				If (Not String.IsNullOrEmpty(labelAlias) AndAlso Not String.IsNullOrEmpty(labelText)) Then
					htmlSb.AppendLine(vbTab & String.Format("Alias: {0}; text: {1}", labelAlias, labelText))
				End If

				labelAlias = "@{afile}f"
				labelText = GetLabel(labelAlias)
				If (Not String.IsNullOrEmpty(labelAlias) AndAlso Not String.IsNullOrEmpty(labelText)) Then
					htmlSb.AppendLine(vbTab & String.Format("Alias: {0}; text: {1}", labelAlias, labelText))
				End If
			Catch ex As Exception
			End Try

			Return htmlSb.ToString()
		End Get
	End Property

	Public ReadOnly Property TextByAlias(labelAlias As String) As String
		Get
			' Lower-cases the alias like the indexer does, but has no * handling and returns an
			' empty string instead of the alias on a miss.
			If ContainsKey(labelAlias.ToLower()) Then
				Return MyBase.Item(labelAlias.ToLower()).Text
			End If

			Return String.Empty
		End Get
	End Property

	Private Shared Function GetLabelValidateResult(getLabelResult As String) As String
		If String.IsNullOrEmpty(getLabelResult) Then
			Return getLabelResult
		ElseIf Not String.IsNullOrEmpty(getLabelResult) AndAlso getLabelResult.ToLower() = "/#empty#/" Then
			Return String.Empty
		Else
			Return getLabelResult
		End If
	End Function
End Class
End Namespace
