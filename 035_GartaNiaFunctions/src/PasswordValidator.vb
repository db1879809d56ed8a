''' <summary>
''' Checks a password against configurable rules: minimum length, mixed case, digits, symbols, and
''' no fragments of the user's name, account or email. The constructor and each setter store one
''' input and rerun InstancesExist, which replaces MessageInformation and ValidationResult with
''' fresh objects and records the first missing input. ValidatedBy is the entry point: it reruns
''' that check, then evaluates one rule or, for All, each rule in turn. Restrictions supplies the
''' switches and the length limit, UserCredentials supplies the name-conflict data, and MessageInfo
''' and Validation carry the outcome back.
''' </summary>
Public Class PasswordValidator
	Dim Password As String
	Dim PwdRestrictions As Restrictions
	Dim UserCredentialsInstance As UserCredentials

	Public InfoMessage As String = ""
	Public MessageInformation As New MessageInfo
	Public ValidationResult As Validation

	Public Sub New(pwdRestrictions As Restrictions, userCredentialsInstance As UserCredentials, password As String)
		Me.PwdRestrictions = pwdRestrictions
		Me.UserCredentialsInstance = userCredentialsInstance
		Me.Password = password

		InstancesExist()
	End Sub

	''' <summary>
	''' The checks run in the order restrictions, credentials, password, so only the first missing
	''' input is reported. Because each call creates new result objects, read MessageInformation and
	''' ValidationResult right after the call of interest.
	''' </summary>
	Private Function InstancesExist() As Boolean
		MessageInformation = New MessageInfo
		ValidationResult = New Validation

		If PwdRestrictions Is Nothing Then
			MessageInformation.Message = "Password restrictions is null"
			MessageInformation.Type = MessageInfo.InfoType.RestrictionsIsNull
			Return False
		ElseIf UserCredentialsInstance Is Nothing Then
			MessageInformation.Message = "User credentials is null"
			MessageInformation.Type = MessageInfo.InfoType.UserCredentialsIsNull
			Return False
		ElseIf String.IsNullOrEmpty(Password) Then
			MessageInformation.Message = "Password is null or empty"
			MessageInformation.Type = MessageInfo.InfoType.PasswordIsNull
			Return False
		End If

		Return True
	End Function

	Public Sub SetRestrictions(pwdRestrictions As Restrictions)
		Me.PwdRestrictions = pwdRestrictions
		InstancesExist()
	End Sub

	Public Sub SetUserCredentials(userCredentials As UserCredentials)
		Me.UserCredentialsInstance = userCredentials
		InstancesExist()
	End Sub

	Public Sub SetPassword(password As String)
		Me.Password = password
		InstancesExist()
	End Sub

	''' <summary>
	''' Returns False when an input is missing. When a rule's switch in Restrictions is off, the
	''' method records a message and falls through to the final Return True, so a disabled rule
	''' counts as passed.
	''' </summary>
	Public Function ValidatedBy(restrictionType As RestrictionType) As Boolean
		If Not InstancesExist() Then Return False

		Select Case restrictionType
			Case RestrictionType.All
				Dim resultFialed As Boolean = True
				' Enum.GetValues yields ascending values, so the rules run as length, mixed case,
				' numbers, symbols, name conflict. AndAlso stops after the first failure: 'abc'
				' with the default minimum of 8 fails on length, and the other rules are never
				' evaluated.
				For Each item As RestrictionType In System.Enum.GetValues(GetType(RestrictionType))
					If item = RestrictionType.All Then Continue For

					resultFialed = resultFialed AndAlso Me.ValidatedBy(item)
				Next
				Return resultFialed
			Case RestrictionType.ContainsNumbers
				If Me.PwdRestrictions.CheckForContainsNumbers Then
					' Char.IsNumber also accepts Unicode numeric characters beyond 0-9, such as
					' superscript digits.
					ValidationResult.NumbersExist = Password.Any(Function(x As Char) Char.IsNumber(x))
					Return ValidationResult.NumbersExist
				Else
					MessageInformation.Message = "Checking for 'Contains Numbers' not set"
					MessageInformation.Type = MessageInfo.InfoType.NoChekForNumbers
				End If
			Case RestrictionType.ContainsSimbols
				If Me.PwdRestrictions.CheckForContainsSimbols Then
					Dim list As String() = {"(", ")", "`", "~", "!", "@", "#", "$", "%", "^", "&", "*", "-", "+", "=", "|", "\", "{", "}", "[", "]", ":", ";", """", "'", "<", ">", ",", ".", "?", "/"}
					ValidationResult.SimbolsExist = False
					' The loop stops at the first listed symbol found. Characters outside this
					' list, such as underscore, do not count.
					For Each simbol In list
						ValidationResult.SimbolsExist = Password.Any(Function(c) c = simbol)
						If ValidationResult.SimbolsExist Then Exit For
					Next

					Return ValidationResult.SimbolsExist
				Else
					MessageInformation.Message = "Checking for 'Contains Simbols' not set"
					MessageInformation.Type = MessageInfo.InfoType.NoCheckForSimbols
				End If
			Case RestrictionType.MinimumLength
				' This rule has no on/off switch. A limit of 0 or less passes any password,
				' because InstancesExist already rejects an empty one.
				ValidationResult.HasMinLength = (Password.Length >= PwdRestrictions.CheckForMinimumLength)
				Return ValidationResult.HasMinLength
			Case RestrictionType.MixedUppercaseAndLowercaseCharacters
				If PwdRestrictions.CheckForIsMixedUppercaseAndLowercaseCharacters Then
					' The password needs at least one lowercase and one uppercase letter; digits
					' and symbols count as neither.
					ValidationResult.LowerUperMixExist = Password.Any(Function(c) Char.IsLower(c)) AndAlso Password.Any(Function(c) Char.IsUpper(c))
					Return ValidationResult.LowerUperMixExist
				Else
					MessageInformation.Message = "Checking for 'Contains mixed upper and lowercase' not set"
					MessageInformation.Type = MessageInfo.InfoType.NoCheckForMixed
				End If
			Case RestrictionType.NameConflictWithUserCredentials
				If PwdRestrictions.CheckNameConflictWithUserCredentials Then
					' The rule passes only when no credential fragment of three or more characters
					' occurs in the password.
					ValidationResult.AccountNameNotExist = Not (UserCredentialsInstance.ContainsData(Password.ToLower))
					Return ValidationResult.AccountNameNotExist
				Else
					MessageInformation.Message = "Checking for 'User Credentials' not set"
					MessageInformation.Type = MessageInfo.InfoType.NoCheckForCredentials
				End If
		End Select

		Return True
	End Function

	Public Class UserCredentials
		Public Account As String = ""
		Private _Name As String
		Public Property Name As String
			Get
				Return _Name
			End Get
			Set(value As String)
				' Nothing becomes empty, the value is trimmed and runs of spaces collapse, e.g. '
				' Ann   Lee ' becomes 'Ann Lee'.
				If String.IsNullOrEmpty(value) Then value = ""
				_Name = value.Trim
				While _Name.Contains("  ")
					_Name = _Name.Replace("  ", " ")
				End While
			End Set
		End Property

		Private EmailAccount As String
		Private EmailDomain As String
		Public Sub AddEmail(email As String)
			If email.Contains("@") AndAlso email.Contains(".") Then
				EmailAccount = (EmailAccount & "," & CType(email.Split("@"c)(0), String).ToLower)
				EmailDomain = (EmailDomain & "," & CType(email.Split("@"c)(1), String).Split("."c)(0).ToLower)
			End If
			' Appending to Nothing leaves a leading comma, as in ',john.doe', and trimming commas
			' removes it.
			If Not EmailAccount Is Nothing Then
				EmailAccount = EmailAccount.Trim.Trim(","c)
			End If
			If Not EmailDomain Is Nothing Then
				EmailDomain = EmailDomain.Trim.Trim(","c)
			End If
		End Sub

		Public Function ReplaceDelimitersByComma(text As String) As String
			' Space, hyphen, underscore, dot, pound sign and '@' all become commas, so one Split
			' on ',' yields the word tokens.
			Return text.Replace(" ", ",").Replace("-", ",").Replace("_", ",").Replace(" ", ",").Replace(".", ",").Replace("£", ",").Replace("@", ",")
		End Function

		Public Function ContainsData(password As String) As Boolean
			password = password.ToLower
			' Tokens shorter than this never count as a conflict.
			Dim minLength As Integer = 3

			Dim dataOk As Boolean = False
			If Not String.IsNullOrEmpty(Name) Then
				For Each item In ReplaceDelimitersByComma(Name).Split(","c)
					If item.Length >= minLength AndAlso password.Contains(item.ToLower) Then
						dataOk = True
						Exit For
					End If
				Next
			End If

			Dim emailOk As Boolean = False
			If Not String.IsNullOrEmpty(EmailAccount) AndAlso Not String.IsNullOrEmpty(EmailAccount) Then
				For Each item In ReplaceDelimitersByComma(EmailAccount).Split(","c)
					If item.Length >= minLength AndAlso password.ToLower.Contains(item.ToLower) Then
						emailOk = True
						Exit For
					End If
				Next
			End If

			If Not String.IsNullOrEmpty(Account) Then
				For Each item In ReplaceDelimitersByComma(Account).Split(","c)
					If item.Length >= minLength AndAlso password.ToLower.Contains(item.ToLower) Then
						emailOk = True
						Exit For
					End If
				Next
			End If

			' The domain is searched only when no account token has matched yet.
			If Not emailOk AndAlso Not String.IsNullOrEmpty(EmailDomain) Then
				For Each item In ReplaceDelimitersByComma(EmailDomain).Split(","c)
					If item.Length >= minLength AndAlso password.ToLower.Contains(item.ToLower) Then
						emailOk = True
						Exit For
					End If
				Next
			End If

			' The result equals emailOk Or dataOk, e.g. Name 'Ann Lee' with password 'xlee99'
			' matches on 'lee' and returns True.
			Return If(emailOk, True, dataOk)
		End Function
	End Class

	Public Class Restrictions
		Public CheckForMinimumLength As Integer = 8
		Public CheckForIsMixedUppercaseAndLowercaseCharacters As Boolean = True
		Public CheckForContainsNumbers As Boolean = True
		Public CheckForContainsSimbols As Boolean = True
		Public CheckNameConflictWithUserCredentials As Boolean = True
	End Class


	Public Class MessageInfo
		Public Message As String = ""
		Public Type As InfoType = InfoType.None

		Public Enum InfoType
			None = 0
			PasswordIsNull = 10
			RestrictionsIsNull = 20
			UserCredentialsIsNull = 30
			NoChekForNumbers = 40
			NoCheckForSimbols = 50
			NoCheckForMixed = 60
			NoCheckForCredentials = 70
		End Enum
	End Class

	Public Class Validation
		''' <summary>
		''' Every field starts True, so a rule not evaluated since the last reset reads as passed.
		''' </summary>
		Public NumbersExist As Boolean = True
		Public SimbolsExist As Boolean = True
		Public LowerUperMixExist As Boolean = True
		Public AccountNameNotExist As Boolean = True
		Public HasMinLength As Boolean = True
		Public PasswordIsNotUsed As Boolean = True
	End Class

	Public Enum RestrictionType
		All = 1
		MinimumLength = 2
		MixedUppercaseAndLowercaseCharacters = 3
		ContainsNumbers = 4
		ContainsSimbols = 5
		NameConflictWithUserCredentials = 6
	End Enum

End Class
