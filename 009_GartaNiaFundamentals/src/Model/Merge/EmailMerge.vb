' Replaces bracketed placeholders in a text with values gathered for a document or a project file,
' and for HTML text can also load the phrase documents the merged text names. Create records the
' ids. The first read of the OfficeInteraction property builds the custom, merge, standard and
' built-in arrays and normalises them once through FixOfficeInteractionProperties. PerformMerge
' then feeds each key/value pair to FixHtmlText. Document, File and FileFolder load lazily from
' their ids and are cached, so the ids must be set before first access. RemoveTags strips leftover
' bracketed text, except the forms <!--[...]> and <![...]-->.
Option Explicit On
Imports System.Text.RegularExpressions
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty

Namespace Model.Merge
''' <summary>
''' Instances come only from the Create overloads because New is private; the Provider passed there
''' is used for every lazy load.
''' </summary>
Public Class EmailMerge : Inherits GartaNiaObject

    ''' <summary>
    ''' In FixHtmlText these only give the length of the bare "[key]" form that a match is compared
    ''' against; the regex writes its brackets itself.
    ''' </summary>
    Public Const START_TAG As String = "["
    Public Const END_TAG As String = "]"
    Private Sub New(provider As GartaNia.Fundamentals.Model.Provider)
        MyBase.New(provider)
    End Sub
    ''' <summary>
    ''' Set only by Create; a value of 0 or less means no document or file, and the matching lazy
    ''' load is skipped.
    ''' </summary>
    Private Property DocumentId As Integer
    Private Property FileId As Integer
    Public Property FileFolderId As Integer

    Private _Document As GartaNia.Fundamentals.Model.Document = Nothing
    Public ReadOnly Property Document As Document
        Get
            ' If the load yields Nothing, _Document stays Nothing and the next read tries to load
            ' again.
            If _Document Is Nothing AndAlso DocumentId > 0 Then
                _Document = GartaNia.Fundamentals.Model.Document.LoadById(Me.Provider, DocumentId, False, False, False, False, False, False, False)
            End If
            Return _Document
        End Get
    End Property
    Private _File As File = Nothing
    Public ReadOnly Property File As File
        Get
            If _File Is Nothing AndAlso FileId > 0 Then
                ' Same lazy, retry-on-Nothing rule as Document, keyed on FileId.
                _File = GartaNia.Fundamentals.Model.File.LoadById(Me.Provider, FileId, False, False, True, True, False, False)
            End If
            Return _File
        End Get
    End Property
    Private _FileFolder As FileFolder = Nothing
    Public ReadOnly Property FileFolder As FileFolder
        Get
            If _FileFolder Is Nothing AndAlso FileFolderId > 0 Then
                _FileFolder = GartaNia.Fundamentals.Model.FileFolder.LoadById(Me.Provider, FileFolderId, False)
            End If
            Return _FileFolder
        End Get
    End Property
    Private _OfficeInteraction As OfficeInteraction = Nothing
    Public ReadOnly Property OfficeInteraction As OfficeInteraction
        Get
            ' Built once per instance. DocumentId wins when both ids are set; with neither id
            ' above 0 this stays Nothing, and PerformMerge then returns the text unchanged apart
            ' from the phrase lookup.
            If _OfficeInteraction Is Nothing Then
                If DocumentId > 0 Then
                    _OfficeInteraction = New OfficeInteraction(Me.Provider, Me.Document, GartaNia.Fundamentals.Enums.TableId.Documents, -1, GartaNiaDate.GetLocalOffsetHoursSummer(), GartaNiaDate.GetLocalOffsetHoursWinter(), System.Globalization.CultureInfo.CurrentCulture.Name, CreateReportOnProjectMode, False)
                ElseIf FileId > 0 Then
                    _OfficeInteraction = New OfficeInteraction(Me.Provider, Me.File, GartaNiaDate.GetLocalOffsetHoursSummer(), GartaNiaDate.GetLocalOffsetHoursWinter(), System.Globalization.CultureInfo.CurrentCulture.Name, CreateReportOnProjectMode, False)
                End If
                If _OfficeInteraction IsNot Nothing Then
                    ' Called each time an instance builds its OfficeInteraction, ahead of the
                    ' Set*Array calls.
                    MergeFieldData.ReLoadFields(Me.Provider)
                    ' The source type follows which object actually loaded, not which id was set.
                    ' For example, if DocumentId is set but the document fails to load and no file
                    ' loads either, Unknown is used.
                    If Me.Document IsNot Nothing Then
                        _OfficeInteraction.SetMergeArray(Nothing, Enums.ActionType.Mail, OfficeInteractionBase.SourceType.Document)
                    ElseIf Me.File IsNot Nothing Then
                        _OfficeInteraction.SetMergeArray(Nothing, Enums.ActionType.Mail, OfficeInteractionBase.SourceType.File)
                    Else
                        _OfficeInteraction.SetMergeArray(Nothing, Enums.ActionType.Mail, OfficeInteractionBase.SourceType.Unknown)
                    End If
                    _OfficeInteraction.SetPropertyArray(Enums.ActionType.Mail)
                    _OfficeInteraction.SetBuiltInArray(Nothing, Enums.ActionType.Mail, GartaNia.Fundamentals.Model.Document.MergeType.StandardMerge)
                    ' Must run after the arrays are filled. It lowercases the merge keys that
                    ' PerformMerge compares against lowercased enum names.
                    FixOfficeInteractionProperties()
                End If
            End If
            Return _OfficeInteraction
        End Get
    End Property
    ''' <summary>
    ''' If CreateReportOnProjectMode is True then action type on report Is set On project level
    ''' </summary>
    Public Property CreateReportOnProjectMode As Boolean

    ''' <summary>
    ''' When fileFolderId is above 0 and the folder loads, the folder's FileId replaces the fileId
    ''' argument. For example, Create(p, 0, 5, 12, False) with folder 12 holding FileId 7 ends with
    ''' FileId 7. Reading FileFolder here also caches it.
    ''' </summary>
    Public Shared Function Create(provider As GartaNia.Fundamentals.Model.Provider, documentId As Integer, fileId As Integer, fileFolderId As Integer, createReportOnProjectMode As Boolean) As GartaNia.Fundamentals.Model.Merge.EmailMerge
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Dim doc As New GartaNia.Fundamentals.Model.Merge.EmailMerge(provider)
        With doc
            .DocumentId = documentId
            .FileId = fileId
            .FileFolderId = fileFolderId
            .CreateReportOnProjectMode = createReportOnProjectMode

            If .FileFolderId > 0 AndAlso .FileFolder IsNot Nothing Then
                .FileId = .FileFolder.FileId
            End If
        End With
        Return doc
    End Function
    ''' <summary>
    ''' Instantiates EmailMerge object for an already loaded document
    ''' </summary>
    Public Shared Function Create(provider As GartaNia.Fundamentals.Model.Provider, document As Document) As EmailMerge
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        ' document must not be Nothing, since its Id and FileId are read here. Filling _Document
        ' directly means the Document property never reloads it; FileFolderId stays 0.
        Dim doc As New GartaNia.Fundamentals.Model.Merge.EmailMerge(provider) With {._Document = document, .DocumentId = document.Id, .FileId = document.FileId, .CreateReportOnProjectMode = False}
        Return doc
    End Function

    ''' <summary>
    ''' Groups are applied in a fixed order: custom, then merge (plus the built-in field aliases),
    ''' then standard. Each step works on the already-merged text, so when the same key appears in
    ''' two groups the earlier group's value is the one inserted. PhraseDocuments and
    ''' PhraseDocumentsByMetafields are assigned only when isHtmlText is True.
    ''' </summary>
    Public Function PerformMerge(text As String, Optional isHtmlText As Boolean = False, Optional ByRef PhraseDocuments As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Document) = Nothing, Optional fillPhraseDocumentsByMetafields As Boolean = False, Optional ByRef PhraseDocumentsByMetafields As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Document) = Nothing) As String
        Dim mergedText As String = text
        If OfficeInteraction IsNot Nothing Then
            If OfficeInteraction.customProperties IsNot Nothing Then
                ' customValues and customValuesType are indexed with the same i, so they must be
                ' at least as long as customProperties.
                For i As Integer = 0 To OfficeInteraction.customProperties.Length - 1
                    Dim key As String = OfficeInteraction.customProperties(i)
                    Dim value As String = OfficeInteraction.customValues(i)
                    ' A Nothing custom value is still passed on; String.Concat treats it as empty,
                    ' so the placeholder is removed. A Nothing merge value below is skipped
                    ' instead, which leaves its placeholder in the text.
                    If OfficeInteraction.customValuesType(i) = Enums.MergeValueType.Formatted Then
                        value = FormattedText.RemoveFormatting(value)
                    End If
                    mergedText = FixHtmlText(mergedText, key, value, isHtmlText)
                Next
            End If

            If Not OfficeInteraction.mergeProperties Is Nothing Then
                For i As Integer = 0 To OfficeInteraction.mergeProperties.Length - 1
                    Dim key As String = OfficeInteraction.mergeProperties(i)
                    Dim value As String = OfficeInteraction.mergeValues(i)
                    If Not value Is Nothing Then
                        If OfficeInteraction.mergeValuesType(i) = Enums.MergeValueType.Formatted Then
                            value = FormattedText.RemoveFormatting(value)
                        End If
                        mergedText = FixHtmlText(mergedText, key, value, isHtmlText)
                    End If
                Next
                ' Walks the enum values strictly between AssignedDateTime and ArchivingType, so it
                ' depends on the declared order of GartaniaBuiltInField. Each current-object field
                ' that maps to a document field (or a project field when only a file loaded)
                ' receives the mapped field's merge value under its own lowercased name.
                For fieldEnum As GartaniaBuiltInField = GartaniaBuiltInField.AssignedDateTime + 1 To GartaniaBuiltInField.ArchivingType - 1
                    Dim gartaniaFieldEnum As GartaniaBuiltInField = 0
                    If Me.Document IsNot Nothing Then
                        gartaniaFieldEnum = Functions.Field.GetDocumentFieldFromCurrentObjectField(fieldEnum)
                    ElseIf Me.File IsNot Nothing Then
                        gartaniaFieldEnum = Functions.Field.GetProjectFieldFromCurrentObjectField(fieldEnum)
                    End If
                    ' Zero means there is no mapping, or that neither Document nor File loaded.
                    If gartaniaFieldEnum <> 0 Then
                        ' GetName returns Nothing for a value with no named member; the check on
                        ' the next line guards the ToLower results.
                        Dim fieldEnumText As String = System.Enum.GetName(GetType(GartaniaBuiltInField), fieldEnum).ToLower()
                        Dim fieldDocumentText As String = System.Enum.GetName(GetType(GartaniaBuiltInField), gartaniaFieldEnum).ToLower()
                        If Not String.IsNullOrEmpty(fieldEnumText) AndAlso Not String.IsNullOrEmpty(fieldDocumentText) Then
                            For mergeIndex As Integer = 0 To OfficeInteraction.mergeProperties.Length - 1
                                ' The comparison is case-sensitive. It matches only because
                                ' FixOfficeInteractionProperties lowercased every merge key and
                                ' fieldDocumentText is lowercased too.
                                If OfficeInteraction.mergeProperties(mergeIndex) = fieldDocumentText Then
                                    Dim value As String = OfficeInteraction.mergeValues(mergeIndex)
                                    If Not value Is Nothing Then
                                        If OfficeInteraction.mergeValuesType(mergeIndex) = Enums.MergeValueType.Formatted Then
                                            value = FormattedText.RemoveFormatting(value)
                                        End If
                                        mergedText = FixHtmlText(mergedText, fieldEnumText, value, isHtmlText)
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            End If

            If OfficeInteraction.standardProperties IsNot Nothing Then
                For i As Integer = 0 To OfficeInteraction.standardProperties.Length - 1
                    Dim key As String = OfficeInteraction.standardProperties(i)
                    Dim value As String = OfficeInteraction.standardValues(i)
                    If OfficeInteraction.standardValuesType(i) = Enums.MergeValueType.Formatted Then
                        value = FormattedText.RemoveFormatting(value)
                    End If
                    mergedText = FixHtmlText(mergedText, key, value, isHtmlText)
                Next
            End If
        End If

        ' Runs on the merged text even when OfficeInteraction is Nothing, so phrase references
        ' that came from merged values are found as well.
        If isHtmlText Then
            PhraseDocuments = GetPhraseDocuments(mergedText)
            If fillPhraseDocumentsByMetafields Then
                PhraseDocumentsByMetafields = GetPhraseDocumentsByMetafields(mergedText)
            End If
        End If

        Return mergedText
    End Function

    ''' <summary>
    ''' Collects the digits after each "phrase_" into a comma list; Substring(7) drops the seven
    ''' characters of "phrase_". For example, "phrase_42 ... phrase_7" gives "42,7". Duplicates are
    ''' kept, and an empty string is passed on when nothing matches. Any exception gives Nothing.
    ''' </summary>
    Private Function GetPhraseDocuments(text As String) As GartaNiaObjectList(Of Document)
        Try
            Dim matchPattern As String = "phrase_\d+"
            Dim myNewRegEx As Regex = New Regex(matchPattern)
            Dim matchList As MatchCollection = myNewRegEx.Matches(text)

            Dim idList As String = String.Empty
            For j As Integer = 0 To matchList.Count - 1
                Dim id As String = matchList(j).Value.Substring(7)
                If j = 0 Then
                    idList = id
                Else
                    idList = idList & "," & id
                End If
            Next

            Return Document.LoadPhrasesByIdList(Me.Provider, idList)
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    Private Function GetPhraseDocumentsByMetafields(text As String) As GartaNiaObjectList(Of Document)
        Try
            ' \w also matches digits, so this pattern catches numeric references too. The second
            ' regex filters them out.
            Dim matchPattern As String = "phrase_\w+\#*\w*"
            Dim myNewRegEx As Regex = New Regex(matchPattern)

            Dim matchPattern1 As String = "phrase_\d+"
            Dim myNewRegEx1 As Regex = New Regex(matchPattern1)

            Dim matchList As MatchCollection = myNewRegEx.Matches(text)

            Dim metaFieldList As String = String.Empty
            For j As Integer = 0 To matchList.Count - 1
                Dim name As String = matchList(j).Value
                ' IsMatch is unanchored, so any name starting with "phrase_" followed by a digit
                ' is dropped. For example, "phrase_1abc" is dropped, while "phrase_title#2"
                ' contributes "title#2".
                If Not myNewRegEx1.IsMatch(name) Then
                    Dim metafieldName As String = name.Substring(7)
                    If String.IsNullOrEmpty(metaFieldList) Then
                        metaFieldList = metafieldName
                    Else
                        metaFieldList = metaFieldList & "," & metafieldName
                    End If
                End If
            Next

            Return Document.LoadPhrasesByCustomFieldNameList(Me.Provider, metaFieldList)
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Lowercases merge keys, then normalises line endings in merge and custom values; standard
    ''' values are left as they are. LF becomes CRLF first, then the CR CRLF this makes out of an
    ''' existing CRLF collapses back. For example, "a\r\nb" becomes "a\r\r\nb" and then "a\r\nb",
    ''' and "a\nb" becomes "a\r\nb". A lone CR is untouched. The CRLF form is what FixHtmlText turns
    ''' into &lt;br/&gt;.
    ''' </summary>
    Private Sub FixOfficeInteractionProperties()
        If _OfficeInteraction IsNot Nothing Then
            Dim index As Integer
            If _OfficeInteraction.mergeProperties IsNot Nothing Then
                index = 0
                Do While index <= _OfficeInteraction.mergeProperties.Length - 1
                    If _OfficeInteraction.mergeProperties(index) IsNot Nothing Then
                        _OfficeInteraction.mergeProperties(index) = _OfficeInteraction.mergeProperties(index).ToLower
                    End If
                    index = index + 1
                Loop
            End If
            If _OfficeInteraction.mergeValues IsNot Nothing Then
                index = 0
                Do While index <= _OfficeInteraction.mergeValues.Length - 1
                    If _OfficeInteraction.mergeValues(index) IsNot Nothing Then
                        _OfficeInteraction.mergeValues(index) = _OfficeInteraction.mergeValues(index).Replace(vbLf, vbCrLf)
                        _OfficeInteraction.mergeValues(index) = _OfficeInteraction.mergeValues(index).Replace(vbCr & vbCrLf, vbCrLf)
                    End If
                    index = index + 1
                Loop
            End If

            If _OfficeInteraction.customValues IsNot Nothing Then
                index = 0
                Do While index <= _OfficeInteraction.customValues.Length - 1
                    If _OfficeInteraction.customValues(index) IsNot Nothing Then
                        _OfficeInteraction.customValues(index) = _OfficeInteraction.customValues(index).Replace(vbLf, vbCrLf)
                        _OfficeInteraction.customValues(index) = _OfficeInteraction.customValues(index).Replace(vbCr & vbCrLf, vbCrLf)
                    End If
                    index = index + 1
                Loop
            End If
        End If
    End Sub

    Friend Shared Function FixHtmlText(text As String, key As String, value As String, Optional isHtml As Boolean = False) As String
        ' Escaping and <br/> conversion apply only to non-empty values in HTML mode. A bare LF, as
        ' can remain in standard values, is not converted.
        If isHtml AndAlso Not String.IsNullOrEmpty(value) Then
            value = value.Replace("<", "&lt;")
            value = value.Replace(">", "&gt;")
            value = value.Replace(vbCrLf, "<br/>")
        End If
        ' The key is escaped before it is inserted into the pattern, so characters such as . or (
        ' in it match literally. For example, "[<span class=spelle>name</span>]" matches the key "name".
        Dim pattern As String
        ' Allows line breaks and spell-check spans between the brackets and the key
        pattern = "\[(.)?(\n)?(<span(.|\n){0,5}class=spelle>)?(\n)?" & Regex.Escape(key) & "(\n)?(</span>)?(\n)?\]"
        Try
            Dim myNewRegEx As Regex = New Regex(pattern, RegexOptions.IgnoreCase)
            Dim matchList As MatchCollection = myNewRegEx.Matches(text)
            ' With no match the text is returned as is. A regex or substring exception is
            ' swallowed, and the text replaced so far is returned.
            If matchList Is Nothing OrElse matchList.Count = 0 Then
                Return text
            Else
                Dim index As Integer
                For Each m As Match In matchList
                    If m.Length >= String.Concat(START_TAG, key, END_TAG).Length Then
                        ' The match is located by a case-insensitive IndexOf in the current text
                        ' instead of by m.Index, because earlier replacements shift positions. For
                        ' example, "[Name] and [name]" with key "name" and value "Ann" becomes
                        ' "Ann and [name]", then "Ann and Ann".
                        index = text.ToLower.IndexOf(m.Value.ToLower)
                        text = String.Concat(text.Substring(0, index), value, text.Substring(index + m.Value.Length))
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        Return text
    End Function

    Public Shared Function RemoveTags(text As String) As String
        Try
            ' Matches a bracket pair holding at least one character and no nested brackets, so
            ' "[]" and the outer pair of "[[a]]" are not matched.
            Dim matchPattern As String = "\[[^][]+]"
            Dim myNewRegEx As Regex = New Regex(matchPattern)
            Dim matchList As MatchCollection = myNewRegEx.Matches(text)
            Dim index As Integer
            For Each m As Match In matchList
                ' Uses the same IndexOf-on-current-text approach as FixHtmlText, so each removal
                ' finds the first remaining case-insensitive copy of the match.
                index = text.ToLower.IndexOf(m.Value.ToLower)
                ' Keeps "<!--[...]>" and "<![...]-->" so that conditional comment markers survive.
                ' For example, "Hi [x]" becomes "Hi ", while "<!--[if mso]>" is kept.
                If Not (index >= 4 AndAlso text.Substring(index - 4, 4) = "<!--" AndAlso text.Length > index + m.Value.Length + 1 AndAlso text.Substring(index + m.Value.Length, 1) = ">") Then
                    If Not (index >= 2 AndAlso text.Substring(index - 2, 2) = "<!" AndAlso text.Length >= index + m.Value.Length + 3 AndAlso text.Substring(index + m.Value.Length, 3) = "-->") Then
                        text = String.Concat(text.Substring(0, index), String.Empty, text.Substring(index + m.Value.Length))
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
        Return text
    End Function


    ''' <summary>
    ''' Reload data derived from class properties 
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub

End Class
End Namespace
