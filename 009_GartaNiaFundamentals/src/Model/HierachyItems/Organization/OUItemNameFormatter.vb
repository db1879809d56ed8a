' Builds display names for files and documents by filling a format string with field values,
' optional LEFT/RIGHT/MID slices and, for documents, the current date. OperationList scans the
' format with regexes. It swaps each recognized token for a fresh GUID in ResultFormatString and
' keeps one Operation per distinct token. The public methods then replace each GUID with
' Operation.Execute applied to the value that the token's field selects. Document names get a
' second pass, in which DateOperationList does the same for "(DATE,...)" tokens in the already
' filled text, and both lists live in shared fields rebuilt on every call.
Imports System.Text.RegularExpressions
Imports System.Collections.Generic
Imports System.Linq
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty
Imports GartaNia.Fundamentals.Model.Setting

Namespace Model.HierachyItems.Organization
    Public Class OUItemNameFormatter

#Region "Fields"

        ''' <summary>
        ''' Token matched by the document patterns; a bare token's Field is its own text, so it is
        ''' compared to this constant directly rather than to a built-in field name.
        ''' </summary>
        Private Const TEMPLATE_TITLE As String = "TEMPLATE_TITLE"

        Public Const OBJECT_TITLE As String = "OBJECT_TITLE"
        Public Const PROJECT_NUMBER As String = "PROJECT_NUMBER"
        ''' <summary>
        ''' Shared by all callers and replaced on every call; each method assigns them before
        ''' reading, so they only ever hold the lists of the most recent call.
        ''' </summary>
        Private Shared _LastOperationList As OperationList
        Private Shared _LastDateOperationList As DateOperationList
#End Region

        ''' <summary>
        ''' Selects the token set: file mode knows PROJECT_NUMBER and PROJECT_TITLE, and document
        ''' mode adds their PARENT_ forms and TEMPLATE_TITLE.
        ''' </summary>
        Private Enum FormatterType
            FileFormatter
            DocumentFormatter
        End Enum

#Region "Public Methods"

        ''' <summary>
        ''' Fills a document name format; returns an empty string when the format is empty or failed
        ''' to parse, because res stays empty and the date pass is then skipped.
        ''' </summary>
        Public Overloads Shared Function GetDefaultDocumentName(format As String, fileName As String,
                                                  fileNumber As String, parentFileName As String, parentFileNumber As String, templateName As String) As String

#Region "Create list oп fields for formula"
            _LastOperationList = New OperationList(format, FormatterType.DocumentFormatter)
            ' The list was just built from the same format and type, so this holds only when
            ' construction failed on a non-empty format and reset Format to empty; the list is
            ' then rebuilt in file mode.
            If _LastOperationList Is Nothing OrElse _LastOperationList.Format <> format OrElse _LastOperationList.FormatterType <> FormatterType.DocumentFormatter Then
                _LastOperationList = New OperationList(format, FormatterType.FileFormatter)
            End If
#End Region

#Region "Prepare file names and numbers"
            Dim res As String = String.Empty
            If Not _LastOperationList.IsEmpty Then
                res = _LastOperationList.ResultFormatString
                ' Each GUID placeholder is replaced with the sliced value of the field its token
                ' names; an operation whose field matches none of these branches leaves its GUID
                ' in the text.
                For Each op As Operation In _LastOperationList
                    Dim fieldName As String = op.Field
                    If fieldName = GartaniaBuiltInField.PARENT_FILE_NAME.ToString().ToUpper() Then
                        res = res.Replace(op.GUID.ToString(), op.Execute(parentFileName))
                    ElseIf fieldName = GartaniaBuiltInField.PARENT_FILE_NUMBER.ToString().ToUpper() Then
                        res = res.Replace(op.GUID.ToString(), op.Execute(parentFileNumber))
                    ElseIf fieldName = GartaniaBuiltInField.FILE_NAME.ToString().ToUpper() Then
                        res = res.Replace(op.GUID.ToString(), op.Execute(fileName))
                    ElseIf fieldName = GartaniaBuiltInField.FILE_NUMBER.ToString().ToUpper() Then
                        res = res.Replace(op.GUID.ToString(), op.Execute(fileNumber))
                    ElseIf fieldName = TEMPLATE_TITLE Then
                        res = res.Replace(op.GUID.ToString(), op.Execute(templateName))
                    End If
                Next
            End If
#End Region
#Region "Prepare date"
            ' Date tokens are looked for only after field substitution, so a "(DATE,...)" sequence
            ' that arrives inside a field value is expanded too.
            If Not String.IsNullOrEmpty(res) Then
                _LastDateOperationList = New DateOperationList(res)
                If Not _LastDateOperationList.IsEmpty Then
                    res = _LastDateOperationList.ResultFormatString
                    For Each op As DateOperation In _LastDateOperationList
                        res = res.Replace(op.GUID.ToString(), op.Execute())
                    Next
                End If
            End If
#End Region
            Return res
        End Function
        ''' <summary>
        ''' The explicit pattern wins; with an empty or Nothing pattern the user-level
        ''' File_DisplayNameFormat setting supplies the format.
        ''' </summary>
        Public Overloads Shared Function GetFileName(name As String, number As String, displayNamePattern As String) As String
            Dim settingValue As String = String.Empty
            If Not String.IsNullOrEmpty(displayNamePattern) Then
                settingValue = GetFileNamePrivate(displayNamePattern, name, number)
            Else
                settingValue = GetFileNamePrivate(Settings.AllSettings(SettingEnum.File_DisplayNameFormat).Value(TypeSetting.UserSetting, False), name, number)
            End If
            Return settingValue
        End Function
        ''' <summary>
        ''' Same choice as the other overload, but the fallback format is passed in, so no settings
        ''' lookup happens here.
        ''' </summary>
        Public Overloads Shared Function GetFileName(name As String, number As String, displayNamePattern As String, file_DisplayNameFormatSettingValue As String) As String
            Dim settingValue As String = String.Empty
            If Not String.IsNullOrEmpty(displayNamePattern) Then
                settingValue = GetFileNamePrivate(displayNamePattern, name, number)
            Else
                settingValue = GetFileNamePrivate(file_DisplayNameFormatSettingValue, name, number)
            End If
            Return settingValue
        End Function
#End Region
#Region "Private Methods"

        ''' <summary>
        ''' Fills a file name format with name and number; returns name unchanged when the format is
        ''' empty or failed to parse.
        ''' </summary>
        Private Shared Function GetFileNamePrivate(format As String, name As String, number As String) As String
            _LastOperationList = New OperationList(format, FormatterType.FileFormatter)
            ' Rebuilds only when the first construction failed on a non-empty format, as in
            ' GetDefaultDocumentName.
            If _LastOperationList Is Nothing OrElse _LastOperationList.Format <> format OrElse _LastOperationList.FormatterType <> FormatterType.FileFormatter Then
                _LastOperationList = New OperationList(format, FormatterType.FileFormatter)
            End If
            If Not _LastOperationList.IsEmpty Then
                Dim res As String = _LastOperationList.ResultFormatString
                For Each op As Operation In _LastOperationList
                    Dim fieldName As String = op.Field
                    If fieldName = GartaniaBuiltInField.FILE_NAME.ToString().ToUpper() Then
                        res = res.Replace(op.GUID.ToString(), op.Execute(name))
                    ElseIf fieldName = GartaniaBuiltInField.FILE_NUMBER.ToString().ToUpper() Then
                        res = res.Replace(op.GUID.ToString(), op.Execute(number))
                    End If
                Next
                ' Falls back to name when substitution leaves nothing, which happens when the
                ' format held only tokens whose values were empty.
                If String.IsNullOrEmpty(res) Then res = name
                Return res
            End If
            Return name
        End Function

#End Region

        ''' <summary>
        ''' One recognized token, either a bare field name or a LEFT, RIGHT or MID call on a field,
        ''' parsed from its matched text and marked in the format by a fresh GUID.
        ''' </summary>
        Private Class Operation

#Region "Fields"

            ''' <summary>
            ''' Placeholder that OperationList replaces with an alternation of field names before
            ''' compiling Pattern.
            ''' </summary>
            Public Const FieldTextInPattern As String = "$FieldName$"
            Public Const SimplePattern As String = "(LEFT|RIGHT|MID)\(" & FieldTextInPattern & "(,\d{1,2}){1,2}\)"
            ''' <summary>
            ''' LEFT and RIGHT take one count and MID takes a start and a length, all unsigned
            ''' integers written without spaces.
            ''' </summary>
            Public Const Pattern As String = "((LEFT|RIGHT)\(" & FieldTextInPattern & ",\d+\))" &
                                             "|((MID)\(" & FieldTextInPattern & "(,\d+){2}\))"

            Private _IsValid As Boolean
            Private _Text As String
            Private _Name As String
            Private _Field As String
            ''' <summary>
            ''' These stay 0 for a bare field token, whose value Execute returns unchanged.
            ''' </summary>
            Private _CharCount As Integer = 0
            Private _StartPosition As Integer = 0
            Private _EndPosition As Integer = 0
            Private _GUID As Guid

#End Region

            Public Sub New(text As String)
                _Text = text
                ' Dropping the trailing ")" and splitting on "(" and "," gives the parts:
                ' "MID(PROJECT_TITLE,2,4)" becomes MID, PROJECT_TITLE, 2, 4. A bare
                ' "PROJECT_NUMBER" gives a single part, which serves as both Name and Field.
                Dim parameters As String() = text.Trim(")"c).Split("("c, ","c)
                _Name = parameters(0)
                If _Name = "LEFT" OrElse _Name = "RIGHT" Then
                    _Field = parameters(1)
                    ' The digit text converts to Integer implicitly; a count too large for Integer
                    ' throws, and OperationList catches that by emptying itself.
                    _CharCount = parameters(2)
                ElseIf _Name = "MID" Then
                    _Field = parameters(1)
                    ' Start is 1-based and raised to at least 1, so MID(...,0,3) starts at the
                    ' first character; the fourth part is a length despite the EndPosition name.
                    _StartPosition = Math.Max(CInt(parameters(2)), 1)
                    _EndPosition = parameters(3)
                Else
                    _Field = parameters(0)
                End If
                ' The GUID text is the placeholder written into the format, giving each token a
                ' marker distinct from literal format text and from other tokens.
                _GUID = Guid.NewGuid()
            End Sub

#Region "Properties"

            Public ReadOnly Property IsValid() As Boolean
                Get
                    Return _IsValid
                End Get
            End Property

            Public ReadOnly Property Text() As String
                Get
                    Return _Text
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return _Name
                End Get
            End Property

            Public ReadOnly Property Field() As String
                Get
                    Return _Field
                End Get
            End Property

            Public ReadOnly Property CharCount() As Integer
                Get
                    Return _CharCount
                End Get
            End Property

            Public ReadOnly Property StartPosition() As Integer
                Get
                    Return _StartPosition
                End Get
            End Property

            ''' <summary>
            ''' Writable because Execute shrinks it to fit the value it is given.
            ''' </summary>
            Public Property EndPosition() As Integer
                Get
                    Return _EndPosition
                End Get
                Set(value As Integer)
                    _EndPosition = value
                End Set
            End Property

            Public ReadOnly Property GUID() As Guid
                Get
                    Return _GUID
                End Get
            End Property

#End Region
            Public Overrides Function ToString() As String
                Return Name & ": " & Field & " " & CharCount & " " & _StartPosition & " " & EndPosition
            End Function
            ''' <summary>
            ''' Applies the slice to value, and Nothing or empty gives an empty string. For
            ''' "ABCDEF", LEFT 3 gives "ABC" and RIGHT 3 gives "DEF". RIGHT 10 gives the whole
            ''' string because the start is clamped to 0.
            ''' </summary>
            Public Function Execute(value As String) As String
                Dim result As String
                If Not String.IsNullOrEmpty(value) Then
                    Select Case Name
                        Case "LEFT"
                            result = value.Substring(0, Math.Min(CharCount, value.Length))
                        Case "RIGHT"
                            result = value.Substring(Math.Max(value.Length - CharCount, 0))
                        Case "MID"
                            If StartPosition > value.Length Then
                                result = String.Empty
                            Else
                                ' Clamps the length to what remains: "ABCDEF" with start 5 and
                                ' length 4 gives 5-1+4=8 > 6, so the length becomes 6-5+1=2 and
                                ' the result is "EF". The clamp is stored, so later calls on this
                                ' operation use the shorter length.
                                If StartPosition - 1 + EndPosition > value.Length Then EndPosition = value.Length - StartPosition + 1
                                result = value.Substring(StartPosition - 1, EndPosition)
                            End If
                        Case Else
                            result = value
                    End Select
                Else
                    result = String.Empty
                End If
                Return result
            End Function

        End Class

        ''' <summary>
        ''' Parses a format into Operations for one formatter type and keeps the format with each
        ''' token replaced by its operation's GUID.
        ''' </summary>
        Private Class OperationList
            Inherits GartaNiaObjectList(Of Operation)

            ''' <summary>
            ''' Bare field tokens for file names; the document patterns add the PARENT_ forms and
            ''' TEMPLATE_TITLE.
            ''' </summary>
            Private Const CONST_FIELD_LIST_PATTERN = "(PROJECT_NUMBER|PROJECT_TITLE)"
            Private Const PARENT_FILE_PATTERN = "(PARENT_PROJECT_NUMBER|PARENT_PROJECT_TITLE)"
            Private Const DOCUMENT_LIST_PATTERN = "(PROJECT_NUMBER|PROJECT_TITLE|TEMPLATE_TITLE)"

            Private _Format As String
            Private _ResultFormatString As String
            Private _FormatterType As FormatterType

            Public Sub New(format As String, Optional formatterKind As FormatterType = FormatterType.FileFormatter)
                Try
                    _Format = format
                    Me.FormatterType = formatterKind
                    _ResultFormatString = format
                    ' Calls are matched before bare names, so the field inside
                    ' "LEFT(PROJECT_NUMBER,3)" is already behind a GUID when the bare pass runs.
                    ' Otherwise that pass would replace just the field name and leave the call
                    ' text around it.
                    If formatterKind = FormatterType.FileFormatter Then ' file name/file number
                        FixResultFormatString(Operation.Pattern.Replace(Operation.FieldTextInPattern, CONST_FIELD_LIST_PATTERN))
                        FixResultFormatString(CONST_FIELD_LIST_PATTERN)
                    Else
                        ' Parent patterns run before document patterns because
                        ' "PARENT_PROJECT_NUMBER" contains "PROJECT_NUMBER", and the bare document
                        ' pass would otherwise take that inner part.
                        FixResultFormatString(Operation.Pattern.Replace(Operation.FieldTextInPattern, PARENT_FILE_PATTERN))
                        FixResultFormatString(Operation.Pattern.Replace(Operation.FieldTextInPattern, DOCUMENT_LIST_PATTERN))
                        FixResultFormatString(PARENT_FILE_PATTERN)
                        FixResultFormatString(DOCUMENT_LIST_PATTERN)
                    End If
                Catch ex As Exception
                    MyBase.Clear()
                    _Format = String.Empty
                    _ResultFormatString = String.Empty
                End Try
            End Sub

            ''' <summary>
            ''' Each pass matches against the text left by the previous passes, so tokens already
            ''' turned into GUIDs are invisible to it.
            ''' </summary>
            Private Sub FixResultFormatString(rexExpFormula As String)

                Dim rexExp As New Regex(rexExpFormula)

                Dim matches As MatchCollection = rexExp.Matches(_ResultFormatString)

                For Each match As Match In matches

                    ' Skips a token already seen; String.Replace below swaps every occurrence at
                    ' once, so repeated tokens share one operation and one GUID.
                    If Not Contains(match.Value) Then

                        Dim op As New Operation(match.Value)

                        MyBase.Add(op)

                        _ResultFormatString = _ResultFormatString.Replace(op.Text, op.GUID.ToString())

                    End If

                Next

            End Sub

            Public ReadOnly Property Format() As String
                Get
                    Return _Format
                End Get
            End Property

            Public ReadOnly Property ResultFormatString() As String
                Get
                    Return _ResultFormatString
                End Get
            End Property

            ''' <summary>
            ''' True for an empty or Nothing format and after a failed construction.
            ''' </summary>
            Public ReadOnly Property IsEmpty As Boolean
                Get
                    Return String.IsNullOrEmpty(_Format) OrElse String.IsNullOrEmpty(_ResultFormatString)
                End Get
            End Property

            Public Property FormatterType As FormatterType
                Get
                    Return _FormatterType
                End Get
                Set(value As FormatterType)
                    _FormatterType = value
                End Set
            End Property

            ''' <summary>
            ''' Compares against the token's full matched text, not its field.
            ''' </summary>
            Public Function Contains(format As String) As Boolean

                For Each op As Operation In Me

                    If op.Text = format Then

                        Return True

                    End If

                Next

                Return False

            End Function

        End Class

        ''' <summary>
        ''' One "(DATE,...)" token, replaced by its letter pattern filled with today's day, month
        ''' and year.
        ''' </summary>
        Private Class DateOperation
#Region "Fields"

            Private Const DAY As String = "dd"
            Private Const MONTH As String = "mm"
            Private Const YEAR_FULL As String = "yyyy"
            Private Const YEAR_SHORT As String = "yy"

            Private _Text As String
            Private _GUID As Guid

#End Region

            Public Sub New(text As String)
                _Text = text
                _GUID = Guid.NewGuid()
            End Sub

#Region "Properties"

            Public ReadOnly Property Text() As String
                Get
                    Return _Text
                End Get
            End Property

            Public ReadOnly Property GUID() As Guid
                Get
                    Return _GUID
                End Get
            End Property

#End Region
            ''' <summary>
            ''' For "(DATE,dd.mm.yyyy)" the brackets are trimmed, Substring(5) drops "DATE," and the
            ''' pattern letters are replaced; day and month are padded to two digits, so day 7
            ''' becomes "07".
            ''' </summary>
            Public Function Execute() As String
                Dim strDay As String = Date.Now.Day.ToString("0#")
                Dim strMonth As String = Date.Now.Month.ToString("0#")
                Dim strYearFull As String = Date.Now.Year.ToString()
                ' Substring(2) keeps the last two digits of a four-digit year.
                Dim strYearShort As String = strYearFull.Substring(2)

                If Not String.IsNullOrEmpty(Text) Then
                    ' Execute overwrites Text, so it must run once per operation and only after
                    ' the list has used the original Text for Contains and Replace.
                    _Text = Text.TrimStart("("c).TrimEnd(")"c)
                    _Text = Text.Substring(5)
                    ' The four-letter year goes first so the two-letter replacement cannot consume
                    ' half of "yyyy".
                    _Text = Text.Replace(YEAR_FULL, strYearFull)
                    _Text = Text.Replace(YEAR_SHORT, strYearShort)
                    _Text = Text.Replace(DAY, strDay)
                    _Text = Text.Replace(MONTH, strMonth)
                End If
                Return Text
            End Function

        End Class

        ''' <summary>
        ''' Finds the "(DATE,...)" tokens in a text and keeps that text with each token replaced by
        ''' its operation's GUID.
        ''' </summary>
        Private Class DateOperationList
            Inherits GartaNiaObjectList(Of DateOperation)

            ''' <summary>
            ''' Lazy: the match runs from '(DATE,' to the nearest ')', so two date tokens on one
            ''' line form separate matches.
            ''' </summary>
            Private Const DATE_PATTERN As String = "\(DATE,.*?\)"

            Private _Format As String
            Private _ResultFormatString As String

            ''' <summary>
            ''' Runs on text that already holds the field values; each date match ends at the
            ''' first ')' after '(DATE,'.
            ''' </summary>
            Public Sub New(format As String)
                ' Matches are taken from the unchanged _Format while replacements go into
                ' _ResultFormatString; repeated tokens share one operation as in OperationList.
                Try
                    _Format = format
                    _ResultFormatString = format
                    Dim pattern As String = DATE_PATTERN
                    Dim rexExp As New Regex(pattern)
                    Dim matches As MatchCollection = rexExp.Matches(_Format)
                    For Each match As Match In matches
                        If Not Contains(match.Value) Then
                            Dim op As New DateOperation(match.Value)
                            MyBase.Add(op)
                            _ResultFormatString = _ResultFormatString.Replace(op.Text, op.GUID.ToString())
                        End If
                    Next
                Catch ex As Exception
                    MyBase.Clear()
                    _Format = String.Empty
                    _ResultFormatString = String.Empty
                End Try
            End Sub

            Public ReadOnly Property Format() As String
                Get
                    Return _Format
                End Get
            End Property

            Public ReadOnly Property ResultFormatString() As String
                Get
                    Return _ResultFormatString
                End Get
            End Property

            Public ReadOnly Property IsEmpty As Boolean
                Get
                    Return String.IsNullOrEmpty(_Format) OrElse String.IsNullOrEmpty(_ResultFormatString)
                End Get
            End Property

            Public Function Contains(format As String) As Boolean

                For Each op As DateOperation In Me

                    If op.Text = format Then

                        Return True

                    End If

                Next

                Return False

            End Function

        End Class

    End Class
End Namespace
